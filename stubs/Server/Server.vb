' Stand-in for the vendor's servers, on this machine: it serves the version file and the updater
' download as files of its root folder, answers the upload servers' test call and stores the
' orders that are posted to it in the uploads folder of its root.
' Usage: mono Server.exe [--port 18080] [--root folder]
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Main serves one request at a time: Answer sends a POST to Upload, returns 200 or 400 for the
''' test action depending on whether systemid is present, and otherwise returns the file under root
''' or 404. An exception becomes a 500, and each request is logged to the console. Upload splits the
''' multipart body as code page 28591, so every byte maps to one character and back. It stores the
''' file only if its MD5 matches the md5 field.
''' </summary>
Module Server

    Sub Main(args As String())
        Dim port = "18080"
        Dim root = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "root")
        For i = 0 To args.Length - 2
            If args(i) = "--port" Then port = args(i + 1)
            If args(i) = "--root" Then root = Path.GetFullPath(args(i + 1))
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Console.WriteLine("Listening on port " & port & ", serving " & root)
        Do
            Dim context = listener.GetContext()
            Dim outcome As String
            Try
                outcome = Answer(context, root)
            Catch ex As Exception
                context.Response.StatusCode = 500
                outcome = "500 " & ex.Message
            End Try
            Console.WriteLine(context.Request.HttpMethod & " " & context.Request.Url.PathAndQuery & " " & outcome)
            context.Response.Close()
        Loop
    End Sub

    Private Function Answer(context As HttpListenerContext, root As String) As String
        Dim request = context.Request
        Dim response = context.Response
        If request.HttpMethod = "POST" Then Return Upload(request, response, root)
        If request.QueryString("action") = "test" Then
            response.StatusCode = If(String.IsNullOrEmpty(request.QueryString("systemid")), 400, 200)
            Return response.StatusCode.ToString()
        End If
        Dim file = Path.Combine(root, Uri.UnescapeDataString(request.Url.AbsolutePath).TrimStart("/"c))
        If Not System.IO.File.Exists(file) Then
            response.StatusCode = 404
            Return "404"
        End If
        Dim bytes = System.IO.File.ReadAllBytes(file)
        response.OutputStream.Write(bytes, 0, bytes.Length)
        Return "200 " & bytes.Length & " bytes"
    End Function

    ' Stores a multipart upload (fields action, filename, md5, file) when its md5 fits the file.
    Private Function Upload(request As HttpListenerRequest, response As HttpListenerResponse, root As String) As String
        Dim body As New MemoryStream
        request.InputStream.CopyTo(body)
        Dim boundary = "--" & request.ContentType.Substring(request.ContentType.IndexOf("boundary=") + 9)
        Dim fields As New Dictionary(Of String, Byte())
        Dim data = body.ToArray()
        Dim text = Encoding.GetEncoding(28591).GetString(data)
        Dim start = text.IndexOf(boundary, StringComparison.Ordinal)
        Do While start >= 0
            Dim partStart = start + boundary.Length
            Dim nextStart = text.IndexOf(boundary, partStart, StringComparison.Ordinal)
            If nextStart < 0 Then Exit Do
            Dim part = text.Substring(partStart, nextStart - partStart)
            ' A blank line ends the part's headers; lines may end in CR LF or in LF alone.
            Dim crlf = part.IndexOf(vbCrLf & vbCrLf, StringComparison.Ordinal)
            Dim lf = part.IndexOf(vbLf & vbLf, StringComparison.Ordinal)
            Dim headerEnd = If(lf >= 0 AndAlso (crlf < 0 OrElse lf < crlf), lf, crlf)
            Dim headerLength = If(headerEnd = lf, 2, 4)
            Dim name = Between(part.Substring(0, headerEnd), "name=""", """")
            Dim value = part.Substring(headerEnd + headerLength)
            value = value.Substring(0, value.Length - If(value.EndsWith(vbCrLf, StringComparison.Ordinal), 2, If(value.EndsWith(vbLf, StringComparison.Ordinal), 1, 0)))
            fields(name) = Encoding.GetEncoding(28591).GetBytes(value)
            start = nextStart
        Loop
        Dim field = Function(key As String) If(fields.ContainsKey(key), Encoding.UTF8.GetString(fields(key)).Trim(), "")
        Dim fileName = Path.GetFileName(field("filename"))
        If field("action") <> "upload_exocad" OrElse fileName = "" OrElse Not fields.ContainsKey("file") OrElse
           HashOf(fields("file")) <> field("md5").ToLower() Then
            response.StatusCode = 400
            Return "400 refused"
        End If
        Directory.CreateDirectory(Path.Combine(root, "uploads"))
        File.WriteAllBytes(Path.Combine(root, "uploads", fileName), fields("file"))
        Return "200 stored " & fileName & " (" & fields("file").Length & " bytes)"
    End Function

    Private Function Between(text As String, before As String, after As String) As String
        Dim start = text.IndexOf(before, StringComparison.Ordinal) + before.Length
        Return text.Substring(start, text.IndexOf(after, start, StringComparison.Ordinal) - start)
    End Function

    Private Function HashOf(bytes As Byte()) As String
        Using hasher = MD5.Create()
            Return BitConverter.ToString(hasher.ComputeHash(bytes)).Replace("-", "").ToLower()
        End Using
    End Function

End Module
