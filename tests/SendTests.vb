Imports ICSharpCode.SharpZipLib.Zip
Imports WeldaLor.My

<TestFixture>
Public Class SendTests

    Private Root As String
    Private Server As Process
    Private ServerOutput As List(Of String)

    <SetUp>
    Public Sub SetUp()
        Harness.Reset()
        ' Each test gets its own empty server folder under the temp path; the "N" format gives the
        ' GUID as 32 hex digits with no hyphens, so the name holds no separators.
        Root = Path.Combine(Path.GetTempPath(), "server-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Root)
        ServerOutput = New List(Of String)
        ' The list is handed to the harness, and ServerLogged reads it later to check what the
        ' server printed.
        Server = Harness.StartServer(Root, ServerOutput)
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' SetUp starts a new server for every test, so each one is killed here.
        Server.Kill()
    End Sub

    ' The server prints its line as it answers: wait a little for it to arrive.
    Private Function ServerLogged(start As String) As Boolean
        ' Polls every 50 ms until more than 5000 ms have passed, so one last check may run a
        ' little after 5 seconds; a prefix match returns at once.
        Dim waited = Stopwatch.StartNew()
        Do Until waited.ElapsedMilliseconds > 5000
            ' The list is locked while it is scanned, which only guards it if whatever appends the
            ' server's lines locks the same list object.
            SyncLock ServerOutput
                If ServerOutput.Any(Function(line) line.StartsWith(start)) Then Return True
            End SyncLock
            Threading.Thread.Sleep(50)
        Loop
        Return False
    End Function

    Private Function Send(country As String, Optional answers As String() = Nothing) As String
        Harness.SaveMasterData(country)
        Dim order = Harness.MakeOrder(Harness.ValidOrder, "crowncad.stl")
        ' Writes 8,000,000 bytes of varying values; 7919L makes the product a Long, because i *
        ' 7919 reaches about 6.3e10, beyond Integer range.
        File.WriteAllBytes(Path.Combine(order, "scan.stl"), Enumerable.Range(0, 8000000).Select(Function(i) CByte((i * 7919L) Mod 251)).ToArray())
        Harness.SelectOrder(order)
        Dim main = MyProject.Forms.Form1
        main.CheckBoxTerms.Checked = True
        Assert.IsTrue(main.ButtonSend.Enabled)
        ' The queued answers reply to the dialogs in order; without any, one "OK" is given.
        Harness.Answer(If(answers, {"OK"}))
        main.ButtonSend.PerformClick()
        Return order
    End Function

    <Test>
    Public Sub SendingZipsTheOrderUploadsItAndFlagsTheFolder()
        Dim order = Send("Germany - DE")

        ' Only the text after the first ": " of the last message is compared; with no ": ",
        ' IndexOf gives -1 and the comparison starts at index 1.
        StringAssert.StartsWith("Upload to Torvetec successful.", Harness.Seen.Last().Substring(Harness.Seen.Last().IndexOf(": ") + 2))
        Dim stored = Directory.GetFiles(Path.Combine(Root, "uploads")).Single()
        ' Single fails the test unless the server stored exactly one file.
        StringAssert.EndsWith("-85-" & WeldaLor.Form1.GetMd5FromString("order") & ".zip", stored)
        Using zip As New ZipFile(stored)
            ' AreEquivalent ignores entry order but still needs the same five names, with no
            ' extras or duplicates.
            CollectionAssert.AreEquivalent({"order.dentalProject", "order.constructionInfo", "crowncad.stl", "scan.stl", "stmn-upload-info.xml"},
                                           zip.Cast(Of ZipEntry).Select(Function(entry) entry.Name))
            Assert.IsTrue(zip.Cast(Of ZipEntry).All(Function(entry) entry.IsCrypted))
        End Using
        ' The server's log line may arrive after the click returns, so it is polled for.
        Assert.IsTrue(ServerLogged("POST /upload/ 200"))
        Assert.IsTrue(File.Exists(Path.Combine(order, Settings.AlreadySentFlag)))
        Dim main = MyProject.Forms.Form1
        Assert.IsFalse(main.ButtonSend.Enabled)
        Assert.IsFalse(main.CheckBoxTerms.Checked)
        Assert.IsTrue(main.ButtonFolder.Enabled)
        StringAssert.Contains("Upload successful", File.ReadAllText(Harness.Here & Settings.LogFileName))
    End Sub

    <Test>
    Public Sub CancelAsksThenStopsTheSend()
        Dim main = MyProject.Forms.Form1
        Dim asked = False
        ' The asked flag makes the handler act only on the first progress report, clicking Cancel
        ' mid-send; the {"Yes"} answer then confirms the cancel question.
        AddHandler main.BackgroundWorker1.ProgressChanged, Sub()
                                                                If asked Then Return
                                                                asked = True
                                                                main.ButtonCancel.PerformClick()
                                                            End Sub
        Send("Germany - DE", {"Yes"})

        StringAssert.Contains("Do you really want to cancel the upload?", Harness.Seen.Last())
        StringAssert.Contains("### Upload canceled ###", File.ReadAllText(Harness.Here & Settings.LogFileName))
        ' No uploads folder means the server stored nothing.
        Assert.IsFalse(Directory.Exists(Path.Combine(Root, "uploads")))
        Assert.IsTrue(main.ButtonFolder.Enabled)
    End Sub

    <Test>
    Public Sub RefusedUploadSaysSoAndLeavesTheOrderUnflagged()
        ' A plain file takes the name uploads in the server root, and the test expects the upload
        ' to fail with a 500 that is logged.
        File.WriteAllText(Path.Combine(Root, "uploads"), "not a folder")
        Dim order = Send("Germany - DE")

        StringAssert.Contains("Error while uploading!", Harness.Seen.Last())
        Assert.IsFalse(File.Exists(Path.Combine(order, Settings.AlreadySentFlag)))
        StringAssert.Contains("(500)", File.ReadAllText(Harness.Here & Settings.LogFileName))
        ' After the failure, Send stays enabled so the order can be sent again.
        Assert.IsTrue(MyProject.Forms.Form1.ButtonSend.Enabled)
    End Sub

    <Test>
    Public Sub DeliveryToChinaUploadsToTheChinaServers()
        Send("China - CN")
        ' The same fixture server is expected to log the China upload path instead of /upload/.
        Assert.IsTrue(ServerLogged("POST /upload-china/ 200"))
    End Sub

End Class
