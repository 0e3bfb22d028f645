Imports System.Xml
Imports WeldaLor.My

<TestFixture>
Public Class MasterDataTests

    <SetUp>
    Public Sub SetUp()
        Harness.Reset()
    End Sub

    <Test>
    Public Sub SavingValidMasterDataWritesTheFileAndEnablesOrderSelection()
        Dim main = MyProject.Forms.Form1
        ' SaveMasterData queues a step that fills the dialog and presses Save when it opens
        ' modally, then clicks Master Data; the click returns only after the Harness timer has run
        ' that step.
        Harness.SaveMasterData()

        Assert.IsFalse(MyProject.Forms.MasterData.Visible)
        Assert.IsTrue(main.ButtonFolder.Enabled)
        Dim xml As New XmlDocument
        xml.Load(Harness.Here & "MasterData.xml")
        Assert.AreEqual("85", xml.SelectSingleNode("/Order/UserInfo/SystemLicenseNumber").InnerText)
        ' The country is chosen as "Germany - DE" but stored as the code after the dash.
        Assert.AreEqual("DE", xml.SelectSingleNode("/Order/UserInfo/UserCountryCode").InnerText)
        Assert.AreEqual("DentalLab", xml.SelectSingleNode("/Order/Delivery/@type").Value)
        ' With the transfer box checked, the delivery block holds the lab's own company name and
        ' city.
        Assert.AreEqual("Lab One", xml.SelectSingleNode("/Order/Delivery/Name").InnerText)
        Assert.AreEqual("Zurich", xml.SelectSingleNode("/Order/Delivery/City").InnerText)
        Assert.AreEqual("True", xml.SelectSingleNode("/Order/Settings/TransferAddress").InnerText)
        Assert.IsNotNull(xml.SelectSingleNode("/Order/Settings/OrderDirectoryParent"))
        StringAssert.Contains("Saving master data", File.ReadAllText(Harness.Here & Settings.LogFileName))
    End Sub

    <Test>
    Public Sub ControlNumberAddsDigitPairsAndPadsTheShorterNumber()
        Dim dialog = MyProject.Forms.MasterData
        ' Swapping the two numbers must give the same result, as the two "588" cases show.
        Assert.AreEqual("65", dialog.CalculateSAPControlCode("85", "78"))
        Assert.AreEqual("588", dialog.CalculateSAPControlCode("12", "345"))
        Assert.AreEqual("588", dialog.CalculateSAPControlCode("345", "12"))
        ' Any character that is not a digit gives an empty string, even a leading space or plus
        ' sign that a number parser would accept.
        Assert.AreEqual("", dialog.CalculateSAPControlCode("8a", "78"))
        Assert.AreEqual("", dialog.CalculateSAPControlCode(" 85", "+78"))
    End Sub

    <Test>
    Public Sub ChecksNameTheFirstErrorAndMarkTheFailingLabelsRed()
        Dim dialog = MyProject.Forms.MasterData
        ' Harness takes queued steps in order, one for each modal window: this fill-and-save step
        ' for the dialog, then OK for the error message box, then the close step for the dialog
        ' again.
        Harness.WhenShown("MasterData", Sub(f)
                                            Harness.FillMasterData(dialog)
                                            dialog.InputGeneralUserCompany.Text = ""
                                            ' Two faults at once, an empty company and a
                                            ' non-numeric SAP number, still raise only one message
                                            ' box, because Seen must hold exactly one entry.
                                            dialog.InputGeneralSAPCustomerNumber.Text = "7x"
                                            dialog.ButtonSave.PerformClick()
                                        End Sub)
        Harness.Answer("OK")
        ' A failed save leaves the dialog open, so a second step has to close it. Otherwise the
        ' Harness would answer the dialog with its last button.
        Harness.WhenShown("MasterData", Sub(f) f.Close())
        MyProject.Forms.Form1.ButtonMasterData.PerformClick()

        StringAssert.Contains("Master Data not complete!", Harness.Seen.Single())
        Assert.IsFalse(File.Exists(Harness.Here & "MasterData.xml"))
        Assert.AreEqual(Color.Red, dialog.LabelGeneralUserCompany.ForeColor)
        Assert.AreEqual(Color.Red, dialog.LabelGeneralSAPCustomerNumber.ForeColor)
        ' The control number label turns red as well, even though its own text was left valid.
        Assert.AreEqual(Color.Red, dialog.LabelGeneralControllNumber.ForeColor)
        Assert.AreNotEqual(Color.Red, dialog.LabelGeneralSystemLicenseNumber.ForeColor)

        ' These are the key names CheckMasterData reads. "66" is not the control number of 85 and
        ' 78, which is 65.
        Dim values = New Hashtable From {{"GeneralUserCompany", "Lab"}, {"GeneralSystemLicenseNumber", "85"}, {"GeneralSAPCustomerNumber", "78"},
            {"GeneralControllNumber", "66"}, {"DeliveryName", "Lab"}, {"DeliveryStreet", "S"}, {"DeliveryZipcode", "1"}, {"DeliveryCity", "C"}, {"DeliveryCountryCode", "DE"}}
        Dim errors As ArrayList = dialog.CheckMasterData(values)
        Assert.AreEqual(1, errors.Count)
        StringAssert.StartsWith("Controll Number is not valid.", errors(0))
        ' Each check resets the labels it passed to the default colour, so the company label,
        ' which was red from the dialog's run above, is no longer red.
        Assert.AreEqual(Control.DefaultForeColor, dialog.LabelGeneralUserCompany.ForeColor)
        Assert.AreEqual(Color.Red, dialog.LabelGeneralControllNumber.ForeColor)

        ' A space inside the System ID fails the numeric check, and that message comes first.
        values("GeneralSystemLicenseNumber") = "8 5"
        StringAssert.StartsWith("User ID, SAP Customer Number and Controll Number have to be numeric.", dialog.CheckMasterData(values)(0))
        Assert.AreEqual(Color.Red, dialog.LabelGeneralSystemLicenseNumber.ForeColor)

        ' An empty table is treated as a first start.
        StringAssert.StartsWith("First start", dialog.CheckMasterData(New Hashtable)(0))
    End Sub

    <Test>
    Public Sub DialogMarksMandatoryFieldsSortsCountriesAndTransfersTheAddress()
        Dim dialog = MyProject.Forms.MasterData
        ' Mandatory fields end their label with " *". The street is not mandatory.
        Assert.AreEqual("Name: *", dialog.LabelDeliveryName.Text)
        Assert.AreEqual("Street:", dialog.LabelGeneralUserStreet.Text)
        Dim countries = dialog.InputDeliveryCountryCode.Items.Cast(Of String).ToList()
        CollectionAssert.IsOrdered(countries)
        CollectionAssert.AreEqual(countries, dialog.InputGeneralUserCountryCode.Items)
        CollectionAssert.Contains(countries, "China - CN")
        ' With transfer checked, the delivery fields copy the user's fields and are disabled.
        ' Edits made later, such as Basel and Austria below, are copied too.
        Harness.FillMasterData(dialog, "China - CN")
        Assert.AreEqual("Lab One", dialog.InputDeliveryName.Text)
        Assert.AreEqual("Main Street", dialog.InputDeliveryStreet.Text)
        Assert.AreEqual("China - CN", dialog.InputDeliveryCountryCode.Text)
        Assert.IsFalse(dialog.InputDeliveryCity.Enabled)
        dialog.InputGeneralUserCity.Text = "Basel"
        dialog.InputGeneralUserCountryCode.SelectedItem = "Austria - AT"
        Assert.AreEqual("Basel", dialog.InputDeliveryCity.Text)
        Assert.AreEqual("Austria - AT", dialog.InputDeliveryCountryCode.Text)
        ' Unchecking transfer enables the delivery fields again.
        dialog.InputDeliveryTransfer.Checked = False
        Assert.IsTrue(dialog.InputDeliveryCity.Enabled)
        Assert.IsTrue(dialog.InputDeliveryCountryCode.Enabled)
    End Sub

    <Test>
    Public Sub SavedDataIsReadBackAfterARestart()
        Harness.SaveMasterData("China - CN")
        ' keepFiles keeps MasterData.xml, so the new main window loads it and enables order
        ' selection without going through the dialog.
        Harness.Reset(keepFiles:=True)

        Assert.IsTrue(MyProject.Forms.Form1.ButtonFolder.Enabled)
        Dim dialog = MyProject.Forms.MasterData
        ' ReadXML returns the stored country code "CN", while the combo box shows the full entry
        ' "China - CN".
        Dim values As Hashtable = dialog.ReadXML()
        Assert.AreEqual("65", values("GeneralControllNumber"))
        Assert.AreEqual("CN", values("DeliveryCountryCode"))
        Assert.AreEqual("65", dialog.InputGeneralControllNumber.Text)
        Assert.AreEqual("China - CN", dialog.InputDeliveryCountryCode.Text)
        Assert.IsTrue(dialog.InputDeliveryTransfer.Checked)
    End Sub

    <Test>
    Public Sub OrderDirectoryParentIsRememberedOnlyWhileItExists()
        Dim dialog = MyProject.Forms.MasterData
        ' Before anything is saved, no parent folder is remembered.
        Assert.AreEqual("", dialog.GetOrderDirectoryParent())
        Harness.SaveMasterData()
        dialog.SetOrderDirectoryParent(Path.GetTempPath())
        Assert.AreEqual(Path.GetTempPath(), dialog.GetOrderDirectoryParent())
        ' A folder that does not exist, so that reading it back shows what a missing folder gives.
        dialog.SetOrderDirectoryParent(Path.Combine(Path.GetTempPath(), "gone-" & Guid.NewGuid().ToString()))
        ' A remembered folder that no longer exists is read back as this fixed shell name instead.
        Assert.AreEqual("::{20D04FE0-3AEA-1069-A2D8-08002B30309D}", dialog.GetOrderDirectoryParent())
    End Sub

End Class
