Imports WeldaLor.My

' Drives the program's own default instances (My.Forms) on the test thread and answers its
' modal message boxes and dialogs.
Public Module Harness

    Public ReadOnly Property Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private Answers As New Queue(Of String)
    Public Seen As New List(Of String)
    Private WithEvents Clicker As New Timer With {.Interval = 50}

    ' Closes both forms without their closing handlers and removes what the program wrote.
    Public Sub Reset()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        MyProject.Forms.Form1 = Nothing
        MyProject.Forms.MasterData = Nothing
        File.Delete(Here & "MasterData.xml")
        File.Delete(Here & WeldaLor.My.Settings.LogFileName)
        Answers.Clear()
        Seen.Clear()
    End Sub

    ' Queues the buttons to press, in order, on the next modal windows (message boxes, dialogs).
    Public Sub Answer(ParamArray buttons As String())
        For Each b In buttons
            Answers.Enqueue(b)
        Next
        Clicker.Start()
    End Sub

    Private Sub Clicker_Tick(sender As Object, e As EventArgs) Handles Clicker.Tick
        Dim main = {"Form1", "MasterData"}
        Dim modal = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) Not main.Contains(f.Name) AndAlso f.Visible)
        If modal Is Nothing OrElse Answers.Count = 0 Then Return
        Dim button = Buttons(modal).FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answers.Peek())
        If button Is Nothing Then Return
        Answers.Dequeue()
        Seen.Add(modal.Text & ": " & MessageOf(modal))
        button.PerformClick()
    End Sub

    Private Function Buttons(c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf Buttons))
    End Function

    Private Function MessageOf(f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ' The newest order overview that the program wrote.
    Public Function Overview() As String
        Dim files = Directory.GetDirectories(Path.GetTempPath(), "torvetec-*").Select(Function(d) Path.Combine(d, "overview.html")).Where(AddressOf File.Exists)
        Return File.ReadAllText(files.OrderBy(AddressOf File.GetLastWriteTimeUtc).Last())
    End Function

End Module
