Imports WeldaLor.My

<TestFixture>
Public Class CloseAndLinkTests

    <SetUp>
    Public Sub SetUp()
        ' Reset disposes every open form, clears the My.Forms default instances and deletes
        ' MasterData.xml and the log, so each test opens a fresh main window with no saved master
        ' data.
        Harness.Reset()
    End Sub

    <Test>
    Public Sub ClosingLogsRemovesTheTempFoldersAndExits()
        ' The child process runs the tests' own Program.Main, which opens Form1 and closes it. The
        ' closing path ends with Environment.Exit, so it cannot run inside this test process; an
        ' exit code of 0 is expected.
        Assert.AreEqual(0, Program.RunSeparately())
        StringAssert.Contains("### Uploader terminated ###", File.ReadAllText(Harness.Here & Settings.LogFileName))
        ' No temp folder matching torvetec-* may be left behind after closing.
        CollectionAssert.IsEmpty(Directory.GetDirectories(Path.GetTempPath(), "torvetec-*"))
    End Sub

    <Test>
    Public Sub LinksHandTheirAddressToTheBrowser()
        Dim bin = Path.Combine(Path.GetTempPath(), "browser-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(bin)
        ' A shell script named xdg-open, the usual Linux desktop opener, that appends its first
        ' argument as one line to a file named opened beside it. Putting its folder first on PATH
        ' makes it the opener found before the real one.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & bin & "/opened""" & vbLf)
        Process.Start("chmod", "+x " & bin & "/xdg-open").WaitForExit()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
        Try
            ' OnLinkClicked is protected, so it is invoked through reflection with each label's
            ' first link, which raises LinkClicked just as a user click would.
            Dim click = GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            For Each link In {MyProject.Forms.Form1.LinkLabelCustomerService, MyProject.Forms.Form1.LinkLabelTerms, MyProject.Forms.MasterData.LabelHeader3}
                click.Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
            Next
            Dim waited = Stopwatch.StartNew()
            ' The opener runs in separate processes, so the test polls every 50 ms, for up to 10
            ' s, until all three addresses have been written.
            Do Until File.Exists(bin & "/opened") AndAlso File.ReadAllLines(bin & "/opened").Length = 3 OrElse waited.ElapsedMilliseconds > 10000
                Threading.Thread.Sleep(50)
            Loop
            CollectionAssert.AreEquivalent({"https://www.vendor.example/connectivity.html", "https://www.vendor.example/en/dental-professionals/legal-notice.html",
                                       "https://www.dental-service.example/contact-us.html"}, File.ReadAllLines(bin & "/opened"))
        Finally
            ' PATH is restored in Finally so that a failed assertion does not leave the fake
            ' opener in place for later tests.
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Sub

End Class
