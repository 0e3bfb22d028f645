' Edits, checks and stores the program's master data (user address and account numbers, a delivery
' address and two settings) in one XML file in the application folder. Each text box name is the
' "Input" prefix, a section name and an XML element name, so controls, Hashtable keys and elements
' map onto each other by name. The constructor collects the text boxes, marks mandatory labels and
' fills the country lists. ReadXML then loads saved values into the controls and returns them as a
' Hashtable. On save, WriteXML builds the same keys from the form and runs CheckMasterData, which
' colours labels and verifies the control number with CalculateSAPControlCode. Only if that passes
' does it rewrite the file and close the form.
Imports System.IO
Imports System.Xml

Public Class MasterData

    ''' <summary>
    ''' Untyped field holding the base directory. It must stay declared before XMLFile because field
    ''' initializers run in declaration order.
    ''' </summary>
    Private WorkingPath = System.AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Built by plain concatenation, so the file sits directly in the base folder. Every read and
    ''' write in this class uses this one path.
    ''' </summary>
    Private XMLFile As String = WorkingPath & "MasterData.xml"
    ''' <summary>
    ''' Filled once in the constructor. WriteXML and the transfer checkbox both walk this list.
    ''' </summary>
    Private TextBoxList As New List(Of TextBox)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is TextBox Then
                TextBoxList.Add(ctrl)
            End If
        Next

        ' Both calls look up designer-created controls, so they must follow InitializeComponent.
        MarkMandatory()
        FillCountryCombo()
    End Sub

    ''' <summary>
    ''' Returns an empty Hashtable when the file is absent. Otherwise keys are section plus element
    ''' name, such as "GeneralUserCity", "DeliveryCity" or "SettingsTransferAddress".
    ''' </summary>
    Public Function ReadXML()

        Dim SavedMasterData As New Hashtable

        If IO.File.Exists(XMLFile) Then

            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(XMLFile)

            Dim xmlSections As XmlNodeList = xmlDoc.GetElementsByTagName("UserInfo")

            For Each xmlUserInfo As XmlNode In xmlSections
                For Each xmlChild In xmlUserInfo.ChildNodes
                    ' The element name picks the control: a UserCity element fills
                    ' InputGeneralUserCity. An element with no matching control leaves the lookup
                    ' empty and setting Text throws. A repeated element name makes Hashtable.Add
                    ' throw.
                    Me.Controls("InputGeneral" & xmlChild.Name).Text = xmlChild.InnerText
                    SavedMasterData.Add("General" & xmlChild.Name, xmlChild.InnerText)
                Next
            Next

            xmlSections = xmlDoc.GetElementsByTagName("Delivery")

            For Each xmlDelivery As XmlNode In xmlSections
                For Each xmlChild In xmlDelivery.ChildNodes
                    Me.Controls("InputDelivery" & xmlChild.Name).Text = xmlChild.InnerText
                    SavedMasterData.Add("Delivery" & xmlChild.Name, xmlChild.InnerText)
                Next
            Next

            ' Combo items are full entries ending in the two-character code, while the file holds
            ' only the code. A saved "DE" selects the item whose last two characters are "DE".
            ' Both country keys must be in the table at this point.
            For Each item In InputGeneralUserCountryCode.Items
                If Strings.Right(item.ToString, 2) = SavedMasterData("GeneralUserCountryCode").ToString Then
                    InputGeneralUserCountryCode.Text = item.ToString
                End If
                If Strings.Right(item.ToString, 2) = SavedMasterData("DeliveryCountryCode").ToString Then
                    InputDeliveryCountryCode.Text = item.ToString
                End If
            Next

            xmlSections = xmlDoc.GetElementsByTagName("Settings")

            For Each xmlSettings As XmlNode In xmlSections
                For Each xmlChild In xmlSettings.ChildNodes
                    SavedMasterData.Add("Settings" & xmlChild.Name, xmlChild.InnerText)
                Next
            Next

            ' The value is the text "True" or "False" written by WriteXML, and the comparison
            ' converts it. Checking the box fires InputDeliveryTransfer_CheckedChanged, which
            ' overwrites the delivery fields with the general ones just loaded and disables them.
            If SavedMasterData.Contains("SettingsTransferAddress") Then
                If SavedMasterData("SettingsTransferAddress") = True Then
                    InputDeliveryTransfer.Checked = True
                End If
            End If



        End If

        Return SavedMasterData

    End Function

    Private Sub WriteXML()

        ' Read before the writer opens the file, because XmlTextWriter truncates it and the stored
        ' setting would otherwise be lost. This can be the fallback value from
        ' GetOrderDirectoryParent.
        Dim OrderDirectoryParent = GetOrderDirectoryParent()

        Try

            Dim MasterData As New Hashtable

            'Save all values into Hashtable

            For Each TextBoxControl As TextBox In TextBoxList
                ' The key is the control name without "Input", so InputDeliveryCity becomes
                ' "DeliveryCity", the same key ReadXML builds.
                MasterData.Add(Replace(TextBoxControl.Name, "Input", ""), TextBoxControl.Text)
            Next

            'Add Country Code

            MasterData.Add("GeneralUserCountryCode", Strings.Right(InputGeneralUserCountryCode.Text, 2))
            ' Only the last two characters of the combo text are stored, matching the suffix test
            ' in ReadXML.
            MasterData.Add("DeliveryCountryCode", Strings.Right(InputDeliveryCountryCode.Text, 2))

            Dim MasterDataErrors As ArrayList = CheckMasterData(MasterData)
            ' Only the first message is shown, but CheckMasterData has already coloured every
            ' failing label red.
            If MasterDataErrors.Count > 0 Then
                MsgBox(MasterDataErrors(0), MsgBoxStyle.Critical)
            Else


                Form1.Log("Saving master data")

                'Write xml

                Dim XmlWriter As New XmlTextWriter(XMLFile, System.Text.Encoding.UTF8)
                XmlWriter.WriteStartDocument(True)
                XmlWriter.Formatting = Formatting.Indented
                XmlWriter.Indentation = 4
                XmlWriter.WriteStartElement("Order")
                ' These are only namespace declarations on the root element. No element written
                ' below uses either prefix.
                XmlWriter.WriteAttributeString("xmlns", "ns2", Nothing, "http://www.dental-wings.com/DWOS")
                XmlWriter.WriteAttributeString("xmlns", "ns3", Nothing, "http://www.torvetec.com/CARES")

                XmlWriter.WriteStartElement("UserInfo")
                'Create UserInfo
                For Each Entry In MasterData.Keys
                    If InStr(Entry, "General") > 0 Then
                        XmlWriter.WriteElementString(Replace(Entry, "General", ""), Trim(MasterData.Item(Entry)))
                    End If
                Next
                XmlWriter.WriteEndElement()

                'Create Delivery
                XmlWriter.WriteStartElement("Delivery")
                XmlWriter.WriteAttributeString("type", "DentalLab")
                For Each Entry In MasterData.Keys
                    If InStr(Entry, "Delivery") > 0 Then
                        XmlWriter.WriteElementString(Replace(Entry, "Delivery", ""), Trim(MasterData.Item(Entry)))
                    End If
                Next
                XmlWriter.WriteEndElement()

                'Create Settings

                XmlWriter.WriteStartElement("Settings")
                ' The Boolean is written as "True" or "False", which ReadXML compares back to
                ' True.
                XmlWriter.WriteElementString("TransferAddress", InputDeliveryTransfer.Checked)
                XmlWriter.WriteElementString("OrderDirectoryParent", OrderDirectoryParent)
                XmlWriter.WriteEndElement()
                'Close Order

                XmlWriter.WriteEndElement()
                XmlWriter.WriteEndDocument()
                XmlWriter.Close()

                ' Closing fires MasterData_FormClosing, so the main form reloads the file just
                ' written.
                Me.Close()
                Form1.ButtonFolder.Enabled = True

            End If

        Catch ex As Exception
            ' Any failure in building, checking or writing is logged and shown, and then the whole
            ' process ends with exit code 1.
            Form1.Log("Error while writing master data! Please try again and contact Torvetec customer service if problem continues.")
            Form1.Log(ex)
            MsgBox("Error while writing master data! Please try again and contact Torvetec customer service if problem continues.", MsgBoxStyle.Critical)
            Environment.Exit(1)
        End Try

    End Sub

    ''' <summary>
    ''' Returns "" when no file exists. Otherwise it returns the saved path, or a fixed fallback
    ''' string when the element is missing or names a folder that doesn't exist. An empty value also
    ''' falls back, since Directory.Exists("") is false.
    ''' </summary>
    Public Function GetOrderDirectoryParent()

        Dim OrderDirectoryParent = ""
        If Not IO.File.Exists(XMLFile) Then
            Return ""
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(XMLFile)
        ' An absolute path, so it only matches when the root is Order, as WriteXML writes it.
        Dim xmlSetting As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("/Order/Settings/OrderDirectoryParent")

        If Not IsNothing(xmlSetting) Then
            OrderDirectoryParent = xmlSetting.InnerText
        End If

        If Not IO.Directory.Exists(OrderDirectoryParent) Then
            OrderDirectoryParent = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"
        End If

        Return OrderDirectoryParent

    End Function

    ''' <summary>
    ''' Changes only an existing element, and if Settings/OrderDirectoryParent is absent the file is
    ''' saved unchanged. Load fails when the file does not yet exist.
    ''' </summary>
    Public Sub SetOrderDirectoryParent(Directory)
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(XMLFile)
        Dim xmlSetting As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("/Order/Settings/OrderDirectoryParent")

        If Not IsNothing(xmlSetting) Then
            xmlSetting.InnerText = Directory
        End If

        ' Saves the whole loaded document back, so all other master data is kept.
        xmlDoc.Save(XMLFile)

    End Sub

    Private Sub MarkMandatory()

        'Add * to all mandatory fields

        Dim Entry

        ' Each entry is a data key like "GeneralUserCity", and its label must be named "Label"
        ' plus that key. This runs once per form instance, so each label gets a single star.
        For Each Entry In My.Settings.MandatoryMasterData

            Dim MandatoryLabel

            MandatoryLabel = Me.Controls("Label" & Entry)
            MandatoryLabel.Text = MandatoryLabel.Text & " *"

        Next

    End Sub

    Private Sub FillCountryCombo()

        Dim Entry

        ' Both combos get the same item texts, so ReadXML's suffix match and the transfer copy
        ' find identical entries.
        For Each Entry In My.Settings.CountryCodes
            InputGeneralUserCountryCode.Items.Add(Entry)
            InputDeliveryCountryCode.Items.Add(Entry)
        Next


    End Sub

    ''' <summary>
    ''' Combines the two numbers digit by digit into a control number of the longer length. It
    ''' returns "" for non-digit input.
    ''' </summary>
    Public Function CalculateSAPControlCode(SystemID As String, SAPCustomerNr As String)

        Dim ControllNumber = ""

        ' If either value is not numeric or holds more than digits (a sign or spaces), the result is
        ' empty, and a non-empty control number then never matches.
        If Not Long.TryParse(SystemID, 0) Or Not Long.TryParse(SAPCustomerNr, 0) Or SystemID Like "*[!0-9]*" Or SAPCustomerNr Like "*[!0-9]*" Then
            Return ""
        End If

        'Check if SAPCustomerNr and SystemID have the same length

        If Not SAPCustomerNr.Length = SystemID.Length Then

            'Check which is longer

            If SAPCustomerNr.Length > SystemID.Length Then

                ' Zeros are appended on the right, not the left, so digits are aligned from their
                ' first position. For example, "12" against "345" becomes "120".
                For i = 1 To (SAPCustomerNr.Length - SystemID.Length)
                    SystemID = SystemID & "0"
                Next

            ElseIf SystemID.Length > SAPCustomerNr.Length Then

                For i = 1 To (SystemID.Length - SAPCustomerNr.Length)
                    SAPCustomerNr = SAPCustomerNr & "0"
                Next

            End If

        End If

        For i = 0 To SAPCustomerNr.Length - 1

            ' For each position, take the last digit of the digit sum, add the 1-based position
            ' and keep the last digit again. With SystemID "120" and SAPCustomerNr "345": 3+1=4,
            ' then 4+1=5; 4+2=6, then 6+2=8; 5+0=5, then 5+3=8. The result is "588". Carries are
            ' dropped, so 9+8 gives 7.
            ControllNumber = ControllNumber & Strings.Right(Strings.Right(Convert.ToInt32(SAPCustomerNr.Substring(i, 1)) + Convert.ToInt32(SystemID.Substring(i, 1)), 1) + i + 1, 1)

        Next

        Return ControllNumber

    End Function

    ''' <summary>
    ''' Returns messages in this order: incomplete data, non-numeric fields, wrong control number.
    ''' An empty table yields only the first-start message. As a side effect it colours labels.
    ''' </summary>
    Public Function CheckMasterData(MasterDataValues As Hashtable)
        Dim ErrorList As New ArrayList
        Dim MissingList As New ArrayList

        If MasterDataValues.Count > 0 Then

            For Each MasterData In MasterDataValues.Keys
                'Do not apply to settings
                If Not InStr(MasterData, "Settings") > 0 Then
                    ' Resets labels that an earlier attempt marked red. Every non-settings key
                    ' needs a label named "Label" plus the key.
                    Me.Controls.Item("Label" & MasterData).ForeColor = Control.DefaultForeColor
                End If
            Next

            For Each MasterData In My.Settings.MandatoryMasterData
                ' A value that is blank after trimming counts as missing. Only the count of
                ' MissingList is used later, not its contents.
                If Not MasterDataValues.Contains(MasterData) Or Trim(MasterDataValues.Item(MasterData).ToString) = "" Then
                    MissingList.Add(MasterDataValues.Item(MasterData))
                    Me.Controls.Item("Label" & MasterData).ForeColor = Drawing.Color.Red
                End If
            Next

            If MissingList.Count > 0 Then
                ErrorList.Add("Master Data not complete!" & Chr(13) & Chr(13) & "Fill out the form and contact Torvetec customer service if you do not know what to put in a mandatory field.")
            End If

            'Check for nummeric values

            Dim CheckNummeric() = {"GeneralSystemLicenseNumber", "GeneralSAPCustomerNumber", "GeneralControllNumber"}

            Dim nummericerror As Boolean = False
            For Each item In CheckNummeric
                ' Long.TryParse fails on empty text as well, so a blank number field is reported
                ' both as missing and as non-numeric.
                If Not Long.TryParse(MasterDataValues.Item(item), 0) Then
                    Me.Controls.Item("Label" & item).ForeColor = Drawing.Color.Red
                    nummericerror = True
                End If
            Next

            If nummericerror Then
                ErrorList.Add("User ID, SAP Customer Number and Controll Number have to be numeric.")
            End If

            'Check if Controll Number is correct
            If Not MasterDataValues.Item("GeneralControllNumber") = CalculateSAPControlCode(MasterDataValues.Item("GeneralSystemLicenseNumber"), MasterDataValues.Item("GeneralSAPCustomerNumber")) Then
                ' The comparison is done as text, so an entered control number with extra spaces
                ' or leading zeros fails even when its digits match the calculated ones.
                ErrorList.Add("Controll Number is not valid. Check your Master Data and contact Torvetec customer service if the error persists.")
                Me.Controls("LabelGeneralControllNumber").ForeColor = Drawing.Color.Red
            End If

        Else
            ' Reached only with an empty table, such as ReadXML's result when no file exists.
            ' WriteXML always adds the two country keys.
            ErrorList.Add("First start, no Master Data exist.")
        End If


        Return ErrorList

    End Function

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click

        WriteXML()

    End Sub

    Private Sub InputDeliveryTransfer_CheckedChanged(sender As Object, e As EventArgs) Handles InputDeliveryTransfer.CheckedChanged

        ' Each delivery box copies "InputGeneralUser" plus its suffix, so InputDeliveryCity takes
        ' InputGeneralUserCity. The name field takes the company instead. Every delivery text box
        ' therefore needs a general counterpart.
        If InputDeliveryTransfer.Checked Then

            For Each cnt As TextBox In TextBoxList

                If InStr(cnt.Name, "Delivery") > 0 Then


                    If cnt.Name = "InputDeliveryName" Then
                        Me.Controls(cnt.Name).Text = Me.Controls("InputGeneralUserCompany").Text
                    Else
                        Me.Controls(cnt.Name).Text = Me.Controls("InputGeneralUser" & Replace(cnt.Name, "InputDelivery", "")).Text

                    End If
                    ' Disabled so the field stays a copy. The TextChanged handlers below keep it
                    ' in sync while the box is checked.
                    Me.Controls(cnt.Name).Enabled = False

                End If
            Next

            Me.Controls("InputDeliveryCountryCode").Text = Me.Controls("InputGeneralUserCountryCode").Text
            Me.Controls("InputDeliveryCountryCode").Enabled = False
        Else

            ' Re-enables every listed text box, general ones included, and keeps the copied
            ' values.
            For Each cnt As TextBox In TextBoxList

                Me.Controls(cnt.Name).Enabled = True
            Next

            Me.Controls("InputDeliveryCountryCode").Enabled = True


        End If


    End Sub

    ''' <summary>
    ''' This handler and those after it each mirror one general field into its delivery field only
    ''' while transfer is checked.
    ''' </summary>
    Private Sub InputGeneralUserCompany_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserCompany.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryName.Text = InputGeneralUserCompany.Text
        End If
    End Sub

    Private Sub InputGeneralUserStreet_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserStreet.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryStreet.Text = InputGeneralUserStreet.Text
        End If
    End Sub

    Private Sub InputGeneralUserStreetNumber_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserStreetNumber.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryStreetNumber.Text = InputGeneralUserStreetNumber.Text
        End If
    End Sub

    Private Sub InputGeneralUserCity_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserCity.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryCity.Text = InputGeneralUserCity.Text
        End If
    End Sub

    Private Sub InputGeneralUserZipcode_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserZipcode.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryZipcode.Text = InputGeneralUserZipcode.Text
        End If
    End Sub

    Private Sub InputGeneralUserState_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserState.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryState.Text = InputGeneralUserState.Text
        End If
    End Sub

    ''' <summary>
    ''' Reacts to a new selection only, not to text typed into the combo.
    ''' </summary>
    Private Sub InputGeneralUserCountryCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InputGeneralUserCountryCode.SelectedIndexChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryCountryCode.Text = InputGeneralUserCountryCode.Text
        End If
    End Sub

    Private Sub InputGeneralUserEmail_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserEmail.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryEmail.Text = InputGeneralUserEmail.Text
        End If
    End Sub

    Private Sub InputGeneralUserPhone_TextChanged(sender As Object, e As EventArgs) Handles InputGeneralUserPhone.TextChanged
        If InputDeliveryTransfer.Checked Then
            InputDeliveryPhone.Text = InputGeneralUserPhone.Text
        End If
    End Sub

    ''' <summary>
    ''' Opens the contact page in a browser through the main form.
    ''' </summary>
    Private Sub LabelHeader3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LabelHeader3.LinkClicked

        Form1.OpenInBrowser("https://www.dental-service.example/contact-us.html")

    End Sub

    ''' <summary>
    ''' Runs on every close, including the close after a successful save, so the main form always
    ''' reloads the master data.
    ''' </summary>
    Private Sub MasterData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Form1.LoadMasterData()
    End Sub
End Class
