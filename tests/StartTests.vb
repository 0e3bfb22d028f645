Imports WeldaLor.My

<TestFixture>
Public Class StartTests

    <SetUp>
    Public Sub SetUp()
        Harness.Reset()
    End Sub

    <Test>
    Public Sub StartsWithProcedureAndNoOrderSelectionWithoutMasterData()
        ' No master data is saved after Reset, so choosing an order must stay disabled.
        Dim main = MyProject.Forms.Form1
        StringAssert.StartsWith("WeldaLor - v", main.Text)
        Assert.IsTrue(main.Visible)
        Assert.IsFalse(main.ButtonFolder.Enabled)
        Assert.IsTrue(main.ButtonMasterData.Enabled)
        StringAssert.Contains("<h1>Operating procedure</h1>", Harness.Overview())
        ' This fixture starts no server, so the update check is expected to fail and be logged.
        StringAssert.Contains("Could not check for updates", File.ReadAllText(Harness.Here & Settings.LogFileName))
    End Sub

End Class
