Imports ICSharpCode.SharpZipLib.Zip
Imports WeldaLor.My

<TestFixture>
Public Class UpdateTests

    Private Root As String
    Private Server As Process

    <SetUp>
    Public Sub SetUp()
        Harness.Reset()
        Root = Path.Combine(Path.GetTempPath(), "server-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Root)
        Server = Harness.StartServer(Root, New List(Of String))
    End Sub

    <TearDown>
    Public Sub TearDown()
        Server.Kill()
    End Sub

    ' Offers an updater of the given version (by default newer than any local one), in an
    ' Updater.zip that holds the stand-in Updater.exe (version 1.0.0.0), and writes the version
    ' file with the given MD5 (Nothing: the right one).
    Private Sub OfferUpdater(Optional md5 As String = Nothing, Optional programVersion As String = "0.0", Optional updaterVersion As String = "99.0")
        ' ZipFile.Create writes Updater.zip in the server root; the added file only goes into it
        ' at CommitUpdate.
        Using zip = ZipFile.Create(Path.Combine(Root, "Updater.zip"))
            zip.BeginUpdate()
            zip.Add(Harness.Here & "Updater.exe", "Updater.exe")
            zip.CommitUpdate()
        End Using
        ' The default MD5 is taken from the finished zip, so it matches what the server offers.
        md5 = If(md5, WeldaLor.Form1.GetMd5FromFile(Path.Combine(Root, "Updater.zip")))
        ' The program's own entry carries the given version, "0.0" by default, so only the updater
        ' entry is offered as newer.
        File.WriteAllText(Path.Combine(Root, "version.xml"), "<Versions><ExocadUpdater MD5=""" & md5 & """>" & updaterVersion & "</ExocadUpdater>" &
                          "<ExocadUploader MD5=""c0ffee"">" & programVersion & "</ExocadUploader></Versions>")
    End Sub

    <Test>
    Public Sub NewerUpdaterIsDownloadedCheckedAndExtracted()
        OfferUpdater()
        ' With the local updater gone, it can only exist afterwards if it was downloaded and
        ' extracted.
        File.Delete(Harness.Here & "Updater.exe")
        ' Showing the form is what runs the update check against the server.
        MyProject.Forms.Form1.Show()

        Assert.IsTrue(File.Exists(Harness.Here & "Updater.exe"))
        StringAssert.Contains("Unzip ", File.ReadAllText(Harness.Here & Settings.LogFileName))
    End Sub

    <Test>
    Public Sub AnOlderLocalUpdaterIsReplacedComparingVersionsByNumber()
        OfferUpdater(updaterVersion:="10.0")
        ' A local updater of version 3.14.0.0, which is older than 10.0 but sorts after it as text.
        File.Copy(Harness.Here & "nunit.framework.dll", Harness.Here & "Updater.exe", True)
        MyProject.Forms.Form1.Show()

        Assert.AreEqual("1.0.0.0", FileVersionInfo.GetVersionInfo(Harness.Here & "Updater.exe").FileVersion)
    End Sub

    <Test>
    Public Sub UnreadableVersionFileIsLoggedAndTheProgramGoesOn()
        ' HTML in place of the expected XML makes the version file unreadable.
        File.WriteAllText(Path.Combine(Root, "version.xml"), "<html><body>Proxy error")
        MyProject.Forms.Form1.Show()

        StringAssert.Contains("Could not check for updates.", File.ReadAllText(Harness.Here & Settings.LogFileName))
        Assert.IsFalse(MyProject.Forms.Form1.ButtonFolder.Enabled)
    End Sub

    <Test>
    Public Sub UpdaterWithTheWrongMd5EndsTheProgramWithExitCode1()
        ' A 32-hex-digit MD5 that differs from the zip's real hash.
        OfferUpdater("0123456789abcdef0123456789abcdef")
        ' RunSeparately returns the exit code, with "OK" queued as the dialog answer.
        Assert.AreEqual(1, Program.RunSeparately("OK"))
        StringAssert.Contains("MD5 different from expected", File.ReadAllText(Harness.Here & Settings.LogFileName))
    End Sub

End Class
