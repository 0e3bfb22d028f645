<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MasterData
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MasterData))
        Me.InputGeneralUserCompany = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserCompany = New System.Windows.Forms.Label()
        Me.LabelGeneralUserCity = New System.Windows.Forms.Label()
        Me.InputGeneralUserCity = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserStreet = New System.Windows.Forms.Label()
        Me.InputGeneralUserStreet = New System.Windows.Forms.TextBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.LabelGeneralUserStreetNumber = New System.Windows.Forms.Label()
        Me.InputGeneralUserStreetNumber = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserZipcode = New System.Windows.Forms.Label()
        Me.InputGeneralUserZipcode = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserState = New System.Windows.Forms.Label()
        Me.InputGeneralUserState = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserCountryCode = New System.Windows.Forms.Label()
        Me.LabelGeneralUserContact = New System.Windows.Forms.Label()
        Me.InputGeneralUserContact = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserEmail = New System.Windows.Forms.Label()
        Me.InputGeneralUserEmail = New System.Windows.Forms.TextBox()
        Me.LabelGeneralUserPhone = New System.Windows.Forms.Label()
        Me.InputGeneralUserPhone = New System.Windows.Forms.TextBox()
        Me.LabelGeneralSystemLicenseNumber = New System.Windows.Forms.Label()
        Me.InputGeneralSystemLicenseNumber = New System.Windows.Forms.TextBox()
        Me.InputGeneralUserCountryCode = New System.Windows.Forms.ComboBox()
        Me.LabelHeader1 = New System.Windows.Forms.Label()
        Me.LabelHeader2 = New System.Windows.Forms.Label()
        Me.LabelHeader3 = New System.Windows.Forms.LinkLabel()
        Me.LabelGeneralInformation = New System.Windows.Forms.Label()
        Me.LabelDeliveryAddress = New System.Windows.Forms.Label()
        Me.InputDeliveryTransfer = New System.Windows.Forms.CheckBox()
        Me.InputDeliveryName = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryName = New System.Windows.Forms.Label()
        Me.InputDeliveryCity = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryCity = New System.Windows.Forms.Label()
        Me.InputDeliveryStreet = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryStreet = New System.Windows.Forms.Label()
        Me.InputDeliveryStreetNumber = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryStreetNumber = New System.Windows.Forms.Label()
        Me.InputDeliveryZipcode = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryZipcode = New System.Windows.Forms.Label()
        Me.InputDeliveryState = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryState = New System.Windows.Forms.Label()
        Me.LabelDeliveryCountryCode = New System.Windows.Forms.Label()
        Me.InputDeliveryEmail = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryEmail = New System.Windows.Forms.Label()
        Me.InputDeliveryPhone = New System.Windows.Forms.TextBox()
        Me.LabelDeliveryPhone = New System.Windows.Forms.Label()
        Me.InputDeliveryCountryCode = New System.Windows.Forms.ComboBox()
        Me.LabelGeneralSAPCustomerNumber = New System.Windows.Forms.Label()
        Me.InputGeneralSAPCustomerNumber = New System.Windows.Forms.TextBox()
        Me.LabelGeneralControllNumber = New System.Windows.Forms.Label()
        Me.InputGeneralControllNumber = New System.Windows.Forms.TextBox()
        Me.SuspendLayout
        '
        'InputGeneralUserCompany
        '
        Me.InputGeneralUserCompany.Location = New System.Drawing.Point(149, 162)
        Me.InputGeneralUserCompany.Name = "InputGeneralUserCompany"
        Me.InputGeneralUserCompany.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserCompany.TabIndex = 1
        '
        'LabelGeneralUserCompany
        '
        Me.LabelGeneralUserCompany.AutoSize = true
        Me.LabelGeneralUserCompany.Location = New System.Drawing.Point(21, 166)
        Me.LabelGeneralUserCompany.Name = "LabelGeneralUserCompany"
        Me.LabelGeneralUserCompany.Size = New System.Drawing.Size(85, 13)
        Me.LabelGeneralUserCompany.TabIndex = 1
        Me.LabelGeneralUserCompany.Text = "Company Name:"
        '
        'LabelGeneralUserCity
        '
        Me.LabelGeneralUserCity.AutoSize = true
        Me.LabelGeneralUserCity.Location = New System.Drawing.Point(21, 241)
        Me.LabelGeneralUserCity.Name = "LabelGeneralUserCity"
        Me.LabelGeneralUserCity.Size = New System.Drawing.Size(27, 13)
        Me.LabelGeneralUserCity.TabIndex = 3
        Me.LabelGeneralUserCity.Text = "City:"
        '
        'InputGeneralUserCity
        '
        Me.InputGeneralUserCity.Location = New System.Drawing.Point(149, 237)
        Me.InputGeneralUserCity.Name = "InputGeneralUserCity"
        Me.InputGeneralUserCity.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserCity.TabIndex = 4
        '
        'LabelGeneralUserStreet
        '
        Me.LabelGeneralUserStreet.AutoSize = true
        Me.LabelGeneralUserStreet.Location = New System.Drawing.Point(21, 192)
        Me.LabelGeneralUserStreet.Name = "LabelGeneralUserStreet"
        Me.LabelGeneralUserStreet.Size = New System.Drawing.Size(38, 13)
        Me.LabelGeneralUserStreet.TabIndex = 5
        Me.LabelGeneralUserStreet.Text = "Street:"
        '
        'InputGeneralUserStreet
        '
        Me.InputGeneralUserStreet.Location = New System.Drawing.Point(149, 188)
        Me.InputGeneralUserStreet.Name = "InputGeneralUserStreet"
        Me.InputGeneralUserStreet.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserStreet.TabIndex = 2
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(420, 708)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSave.TabIndex = 11
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = true
        '
        'LabelGeneralUserStreetNumber
        '
        Me.LabelGeneralUserStreetNumber.AutoSize = true
        Me.LabelGeneralUserStreetNumber.Location = New System.Drawing.Point(21, 215)
        Me.LabelGeneralUserStreetNumber.Name = "LabelGeneralUserStreetNumber"
        Me.LabelGeneralUserStreetNumber.Size = New System.Drawing.Size(78, 13)
        Me.LabelGeneralUserStreetNumber.TabIndex = 8
        Me.LabelGeneralUserStreetNumber.Text = "Street Number:"
        '
        'InputGeneralUserStreetNumber
        '
        Me.InputGeneralUserStreetNumber.Location = New System.Drawing.Point(149, 212)
        Me.InputGeneralUserStreetNumber.Name = "InputGeneralUserStreetNumber"
        Me.InputGeneralUserStreetNumber.Size = New System.Drawing.Size(346, 20)
        Me.InputGeneralUserStreetNumber.TabIndex = 3
        '
        'LabelGeneralUserZipcode
        '
        Me.LabelGeneralUserZipcode.AutoSize = true
        Me.LabelGeneralUserZipcode.Location = New System.Drawing.Point(21, 267)
        Me.LabelGeneralUserZipcode.Name = "LabelGeneralUserZipcode"
        Me.LabelGeneralUserZipcode.Size = New System.Drawing.Size(87, 13)
        Me.LabelGeneralUserZipcode.TabIndex = 10
        Me.LabelGeneralUserZipcode.Text = "Zip/Postal Code:"
        '
        'InputGeneralUserZipcode
        '
        Me.InputGeneralUserZipcode.Location = New System.Drawing.Point(149, 263)
        Me.InputGeneralUserZipcode.Name = "InputGeneralUserZipcode"
        Me.InputGeneralUserZipcode.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserZipcode.TabIndex = 5
        '
        'LabelGeneralUserState
        '
        Me.LabelGeneralUserState.AutoSize = true
        Me.LabelGeneralUserState.Location = New System.Drawing.Point(21, 293)
        Me.LabelGeneralUserState.Name = "LabelGeneralUserState"
        Me.LabelGeneralUserState.Size = New System.Drawing.Size(35, 13)
        Me.LabelGeneralUserState.TabIndex = 12
        Me.LabelGeneralUserState.Text = "State:"
        '
        'InputGeneralUserState
        '
        Me.InputGeneralUserState.Location = New System.Drawing.Point(149, 289)
        Me.InputGeneralUserState.Name = "InputGeneralUserState"
        Me.InputGeneralUserState.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserState.TabIndex = 6
        '
        'LabelGeneralUserCountryCode
        '
        Me.LabelGeneralUserCountryCode.AutoSize = true
        Me.LabelGeneralUserCountryCode.Location = New System.Drawing.Point(21, 319)
        Me.LabelGeneralUserCountryCode.Name = "LabelGeneralUserCountryCode"
        Me.LabelGeneralUserCountryCode.Size = New System.Drawing.Size(46, 13)
        Me.LabelGeneralUserCountryCode.TabIndex = 14
        Me.LabelGeneralUserCountryCode.Text = "Country:"
        '
        'LabelGeneralUserContact
        '
        Me.LabelGeneralUserContact.AutoSize = true
        Me.LabelGeneralUserContact.Location = New System.Drawing.Point(21, 345)
        Me.LabelGeneralUserContact.Name = "LabelGeneralUserContact"
        Me.LabelGeneralUserContact.Size = New System.Drawing.Size(83, 13)
        Me.LabelGeneralUserContact.TabIndex = 16
        Me.LabelGeneralUserContact.Text = "Contact Person:"
        '
        'InputGeneralUserContact
        '
        Me.InputGeneralUserContact.Location = New System.Drawing.Point(149, 341)
        Me.InputGeneralUserContact.Name = "InputGeneralUserContact"
        Me.InputGeneralUserContact.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserContact.TabIndex = 8
        '
        'LabelGeneralUserEmail
        '
        Me.LabelGeneralUserEmail.AutoSize = true
        Me.LabelGeneralUserEmail.Location = New System.Drawing.Point(21, 371)
        Me.LabelGeneralUserEmail.Name = "LabelGeneralUserEmail"
        Me.LabelGeneralUserEmail.Size = New System.Drawing.Size(39, 13)
        Me.LabelGeneralUserEmail.TabIndex = 18
        Me.LabelGeneralUserEmail.Text = "E-Mail:"
        '
        'InputGeneralUserEmail
        '
        Me.InputGeneralUserEmail.Location = New System.Drawing.Point(149, 367)
        Me.InputGeneralUserEmail.Name = "InputGeneralUserEmail"
        Me.InputGeneralUserEmail.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserEmail.TabIndex = 9
        '
        'LabelGeneralUserPhone
        '
        Me.LabelGeneralUserPhone.AutoSize = true
        Me.LabelGeneralUserPhone.Location = New System.Drawing.Point(21, 397)
        Me.LabelGeneralUserPhone.Name = "LabelGeneralUserPhone"
        Me.LabelGeneralUserPhone.Size = New System.Drawing.Size(41, 13)
        Me.LabelGeneralUserPhone.TabIndex = 20
        Me.LabelGeneralUserPhone.Text = "Phone:"
        '
        'InputGeneralUserPhone
        '
        Me.InputGeneralUserPhone.Location = New System.Drawing.Point(149, 393)
        Me.InputGeneralUserPhone.Name = "InputGeneralUserPhone"
        Me.InputGeneralUserPhone.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralUserPhone.TabIndex = 10
        '
        'LabelGeneralSystemLicenseNumber
        '
        Me.LabelGeneralSystemLicenseNumber.AutoSize = true
        Me.LabelGeneralSystemLicenseNumber.Location = New System.Drawing.Point(21, 88)
        Me.LabelGeneralSystemLicenseNumber.Name = "LabelGeneralSystemLicenseNumber"
        Me.LabelGeneralSystemLicenseNumber.Size = New System.Drawing.Size(58, 13)
        Me.LabelGeneralSystemLicenseNumber.TabIndex = 22
        Me.LabelGeneralSystemLicenseNumber.Text = "System ID:"
        '
        'InputGeneralSystemLicenseNumber
        '
        Me.InputGeneralSystemLicenseNumber.Location = New System.Drawing.Point(149, 84)
        Me.InputGeneralSystemLicenseNumber.Name = "InputGeneralSystemLicenseNumber"
        Me.InputGeneralSystemLicenseNumber.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralSystemLicenseNumber.TabIndex = 0
        '
        'InputGeneralUserCountryCode
        '
        Me.InputGeneralUserCountryCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InputGeneralUserCountryCode.FormattingEnabled = true
        Me.InputGeneralUserCountryCode.Location = New System.Drawing.Point(149, 314)
        Me.InputGeneralUserCountryCode.Name = "InputGeneralUserCountryCode"
        Me.InputGeneralUserCountryCode.Size = New System.Drawing.Size(348, 21)
        Me.InputGeneralUserCountryCode.Sorted = true
        Me.InputGeneralUserCountryCode.TabIndex = 7
        '
        'LabelHeader1
        '
        Me.LabelHeader1.AutoSize = true
        Me.LabelHeader1.Location = New System.Drawing.Point(21, 17)
        Me.LabelHeader1.Name = "LabelHeader1"
        Me.LabelHeader1.Size = New System.Drawing.Size(97, 13)
        Me.LabelHeader1.TabIndex = 23
        Me.LabelHeader1.Text = "Already registered?"
        '
        'LabelHeader2
        '
        Me.LabelHeader2.AutoSize = true
        Me.LabelHeader2.Location = New System.Drawing.Point(21, 34)
        Me.LabelHeader2.Name = "LabelHeader2"
        Me.LabelHeader2.Size = New System.Drawing.Size(104, 13)
        Me.LabelHeader2.TabIndex = 24
        Me.LabelHeader2.Text = "If not please contact"
        '
        'LabelHeader3
        '
        Me.LabelHeader3.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LabelHeader3.AutoSize = true
        Me.LabelHeader3.LinkColor = System.Drawing.Color.Blue
        Me.LabelHeader3.Location = New System.Drawing.Point(120, 34)
        Me.LabelHeader3.Name = "LabelHeader3"
        Me.LabelHeader3.Size = New System.Drawing.Size(141, 13)
        Me.LabelHeader3.TabIndex = 25
        Me.LabelHeader3.TabStop = true
        Me.LabelHeader3.Text = "Torvetec customer service"
        Me.LabelHeader3.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LabelGeneralInformation
        '
        Me.LabelGeneralInformation.AutoSize = true
        Me.LabelGeneralInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelGeneralInformation.Location = New System.Drawing.Point(21, 61)
        Me.LabelGeneralInformation.Name = "LabelGeneralInformation"
        Me.LabelGeneralInformation.Size = New System.Drawing.Size(135, 15)
        Me.LabelGeneralInformation.TabIndex = 26
        Me.LabelGeneralInformation.Text = "General Information"
        '
        'LabelDeliveryAddress
        '
        Me.LabelDeliveryAddress.AutoSize = true
        Me.LabelDeliveryAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelDeliveryAddress.Location = New System.Drawing.Point(21, 427)
        Me.LabelDeliveryAddress.Name = "LabelDeliveryAddress"
        Me.LabelDeliveryAddress.Size = New System.Drawing.Size(113, 15)
        Me.LabelDeliveryAddress.TabIndex = 27
        Me.LabelDeliveryAddress.Text = "Delivery Address"
        '
        'InputDeliveryTransfer
        '
        Me.InputDeliveryTransfer.AutoSize = true
        Me.InputDeliveryTransfer.Location = New System.Drawing.Point(24, 452)
        Me.InputDeliveryTransfer.Name = "InputDeliveryTransfer"
        Me.InputDeliveryTransfer.Size = New System.Drawing.Size(201, 17)
        Me.InputDeliveryTransfer.TabIndex = 28
        Me.InputDeliveryTransfer.Text = "use address from General Information"
        Me.InputDeliveryTransfer.UseVisualStyleBackColor = true
        '
        'InputDeliveryName
        '
        Me.InputDeliveryName.Location = New System.Drawing.Point(149, 472)
        Me.InputDeliveryName.Name = "InputDeliveryName"
        Me.InputDeliveryName.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryName.TabIndex = 30
        '
        'LabelDeliveryName
        '
        Me.LabelDeliveryName.AutoSize = true
        Me.LabelDeliveryName.Location = New System.Drawing.Point(21, 476)
        Me.LabelDeliveryName.Name = "LabelDeliveryName"
        Me.LabelDeliveryName.Size = New System.Drawing.Size(38, 13)
        Me.LabelDeliveryName.TabIndex = 29
        Me.LabelDeliveryName.Text = "Name:"
        '
        'InputDeliveryCity
        '
        Me.InputDeliveryCity.Location = New System.Drawing.Point(149, 548)
        Me.InputDeliveryCity.Name = "InputDeliveryCity"
        Me.InputDeliveryCity.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryCity.TabIndex = 34
        '
        'LabelDeliveryCity
        '
        Me.LabelDeliveryCity.AutoSize = true
        Me.LabelDeliveryCity.Location = New System.Drawing.Point(21, 552)
        Me.LabelDeliveryCity.Name = "LabelDeliveryCity"
        Me.LabelDeliveryCity.Size = New System.Drawing.Size(27, 13)
        Me.LabelDeliveryCity.TabIndex = 33
        Me.LabelDeliveryCity.Text = "City:"
        '
        'InputDeliveryStreet
        '
        Me.InputDeliveryStreet.Location = New System.Drawing.Point(149, 498)
        Me.InputDeliveryStreet.Name = "InputDeliveryStreet"
        Me.InputDeliveryStreet.Size = New System.Drawing.Size(346, 20)
        Me.InputDeliveryStreet.TabIndex = 31
        '
        'LabelDeliveryStreet
        '
        Me.LabelDeliveryStreet.AutoSize = true
        Me.LabelDeliveryStreet.Location = New System.Drawing.Point(21, 502)
        Me.LabelDeliveryStreet.Name = "LabelDeliveryStreet"
        Me.LabelDeliveryStreet.Size = New System.Drawing.Size(38, 13)
        Me.LabelDeliveryStreet.TabIndex = 36
        Me.LabelDeliveryStreet.Text = "Street:"
        '
        'InputDeliveryStreetNumber
        '
        Me.InputDeliveryStreetNumber.Location = New System.Drawing.Point(149, 523)
        Me.InputDeliveryStreetNumber.Name = "InputDeliveryStreetNumber"
        Me.InputDeliveryStreetNumber.Size = New System.Drawing.Size(346, 20)
        Me.InputDeliveryStreetNumber.TabIndex = 32
        '
        'LabelDeliveryStreetNumber
        '
        Me.LabelDeliveryStreetNumber.AutoSize = true
        Me.LabelDeliveryStreetNumber.Location = New System.Drawing.Point(21, 526)
        Me.LabelDeliveryStreetNumber.Name = "LabelDeliveryStreetNumber"
        Me.LabelDeliveryStreetNumber.Size = New System.Drawing.Size(78, 13)
        Me.LabelDeliveryStreetNumber.TabIndex = 39
        Me.LabelDeliveryStreetNumber.Text = "Street Number:"
        '
        'InputDeliveryZipcode
        '
        Me.InputDeliveryZipcode.Location = New System.Drawing.Point(149, 574)
        Me.InputDeliveryZipcode.Name = "InputDeliveryZipcode"
        Me.InputDeliveryZipcode.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryZipcode.TabIndex = 35
        '
        'LabelDeliveryZipcode
        '
        Me.LabelDeliveryZipcode.AutoSize = true
        Me.LabelDeliveryZipcode.Location = New System.Drawing.Point(21, 578)
        Me.LabelDeliveryZipcode.Name = "LabelDeliveryZipcode"
        Me.LabelDeliveryZipcode.Size = New System.Drawing.Size(87, 13)
        Me.LabelDeliveryZipcode.TabIndex = 43
        Me.LabelDeliveryZipcode.Text = "Zip/Postal Code:"
        '
        'InputDeliveryState
        '
        Me.InputDeliveryState.Location = New System.Drawing.Point(149, 600)
        Me.InputDeliveryState.Name = "InputDeliveryState"
        Me.InputDeliveryState.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryState.TabIndex = 37
        '
        'LabelDeliveryState
        '
        Me.LabelDeliveryState.AutoSize = true
        Me.LabelDeliveryState.Location = New System.Drawing.Point(21, 604)
        Me.LabelDeliveryState.Name = "LabelDeliveryState"
        Me.LabelDeliveryState.Size = New System.Drawing.Size(35, 13)
        Me.LabelDeliveryState.TabIndex = 44
        Me.LabelDeliveryState.Text = "State:"
        '
        'LabelDeliveryCountryCode
        '
        Me.LabelDeliveryCountryCode.AutoSize = true
        Me.LabelDeliveryCountryCode.Location = New System.Drawing.Point(21, 630)
        Me.LabelDeliveryCountryCode.Name = "LabelDeliveryCountryCode"
        Me.LabelDeliveryCountryCode.Size = New System.Drawing.Size(46, 13)
        Me.LabelDeliveryCountryCode.TabIndex = 45
        Me.LabelDeliveryCountryCode.Text = "Country:"
        '
        'InputDeliveryEmail
        '
        Me.InputDeliveryEmail.Location = New System.Drawing.Point(149, 653)
        Me.InputDeliveryEmail.Name = "InputDeliveryEmail"
        Me.InputDeliveryEmail.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryEmail.TabIndex = 41
        '
        'LabelDeliveryEmail
        '
        Me.LabelDeliveryEmail.AutoSize = true
        Me.LabelDeliveryEmail.Location = New System.Drawing.Point(21, 657)
        Me.LabelDeliveryEmail.Name = "LabelDeliveryEmail"
        Me.LabelDeliveryEmail.Size = New System.Drawing.Size(39, 13)
        Me.LabelDeliveryEmail.TabIndex = 47
        Me.LabelDeliveryEmail.Text = "E-Mail:"
        '
        'InputDeliveryPhone
        '
        Me.InputDeliveryPhone.Location = New System.Drawing.Point(149, 679)
        Me.InputDeliveryPhone.Name = "InputDeliveryPhone"
        Me.InputDeliveryPhone.Size = New System.Drawing.Size(348, 20)
        Me.InputDeliveryPhone.TabIndex = 42
        '
        'LabelDeliveryPhone
        '
        Me.LabelDeliveryPhone.AutoSize = true
        Me.LabelDeliveryPhone.Location = New System.Drawing.Point(21, 683)
        Me.LabelDeliveryPhone.Name = "LabelDeliveryPhone"
        Me.LabelDeliveryPhone.Size = New System.Drawing.Size(41, 13)
        Me.LabelDeliveryPhone.TabIndex = 48
        Me.LabelDeliveryPhone.Text = "Phone:"
        '
        'InputDeliveryCountryCode
        '
        Me.InputDeliveryCountryCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.InputDeliveryCountryCode.FormattingEnabled = true
        Me.InputDeliveryCountryCode.Location = New System.Drawing.Point(149, 625)
        Me.InputDeliveryCountryCode.Name = "InputDeliveryCountryCode"
        Me.InputDeliveryCountryCode.Size = New System.Drawing.Size(348, 21)
        Me.InputDeliveryCountryCode.Sorted = true
        Me.InputDeliveryCountryCode.TabIndex = 38
        '
        'LabelGeneralSAPCustomerNumber
        '
        Me.LabelGeneralSAPCustomerNumber.AutoSize = true
        Me.LabelGeneralSAPCustomerNumber.Location = New System.Drawing.Point(21, 114)
        Me.LabelGeneralSAPCustomerNumber.Name = "LabelGeneralSAPCustomerNumber"
        Me.LabelGeneralSAPCustomerNumber.Size = New System.Drawing.Size(118, 13)
        Me.LabelGeneralSAPCustomerNumber.TabIndex = 50
        Me.LabelGeneralSAPCustomerNumber.Text = "SAP Customer Number:"
        '
        'InputGeneralSAPCustomerNumber
        '
        Me.InputGeneralSAPCustomerNumber.Location = New System.Drawing.Point(149, 110)
        Me.InputGeneralSAPCustomerNumber.Name = "InputGeneralSAPCustomerNumber"
        Me.InputGeneralSAPCustomerNumber.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralSAPCustomerNumber.TabIndex = 49
        '
        'LabelGeneralControllNumber
        '
        Me.LabelGeneralControllNumber.AutoSize = true
        Me.LabelGeneralControllNumber.Location = New System.Drawing.Point(21, 140)
        Me.LabelGeneralControllNumber.Name = "LabelGeneralControllNumber"
        Me.LabelGeneralControllNumber.Size = New System.Drawing.Size(85, 13)
        Me.LabelGeneralControllNumber.TabIndex = 52
        Me.LabelGeneralControllNumber.Text = "Controll Number:"
        '
        'InputGeneralControllNumber
        '
        Me.InputGeneralControllNumber.Location = New System.Drawing.Point(149, 136)
        Me.InputGeneralControllNumber.Name = "InputGeneralControllNumber"
        Me.InputGeneralControllNumber.Size = New System.Drawing.Size(348, 20)
        Me.InputGeneralControllNumber.TabIndex = 51
        '
        'MasterData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = true
        Me.ClientSize = New System.Drawing.Size(520, 747)
        Me.Controls.Add(Me.LabelGeneralControllNumber)
        Me.Controls.Add(Me.InputGeneralControllNumber)
        Me.Controls.Add(Me.LabelGeneralSAPCustomerNumber)
        Me.Controls.Add(Me.InputGeneralSAPCustomerNumber)
        Me.Controls.Add(Me.InputDeliveryCountryCode)
        Me.Controls.Add(Me.LabelDeliveryPhone)
        Me.Controls.Add(Me.InputDeliveryPhone)
        Me.Controls.Add(Me.LabelDeliveryEmail)
        Me.Controls.Add(Me.InputDeliveryEmail)
        Me.Controls.Add(Me.LabelDeliveryCountryCode)
        Me.Controls.Add(Me.LabelDeliveryState)
        Me.Controls.Add(Me.InputDeliveryState)
        Me.Controls.Add(Me.LabelDeliveryZipcode)
        Me.Controls.Add(Me.InputDeliveryZipcode)
        Me.Controls.Add(Me.LabelDeliveryStreetNumber)
        Me.Controls.Add(Me.InputDeliveryStreetNumber)
        Me.Controls.Add(Me.LabelDeliveryStreet)
        Me.Controls.Add(Me.InputDeliveryStreet)
        Me.Controls.Add(Me.LabelDeliveryCity)
        Me.Controls.Add(Me.InputDeliveryCity)
        Me.Controls.Add(Me.LabelDeliveryName)
        Me.Controls.Add(Me.InputDeliveryName)
        Me.Controls.Add(Me.InputDeliveryTransfer)
        Me.Controls.Add(Me.LabelDeliveryAddress)
        Me.Controls.Add(Me.LabelGeneralInformation)
        Me.Controls.Add(Me.LabelHeader3)
        Me.Controls.Add(Me.LabelHeader2)
        Me.Controls.Add(Me.LabelHeader1)
        Me.Controls.Add(Me.InputGeneralUserCountryCode)
        Me.Controls.Add(Me.LabelGeneralSystemLicenseNumber)
        Me.Controls.Add(Me.InputGeneralSystemLicenseNumber)
        Me.Controls.Add(Me.LabelGeneralUserPhone)
        Me.Controls.Add(Me.InputGeneralUserPhone)
        Me.Controls.Add(Me.LabelGeneralUserEmail)
        Me.Controls.Add(Me.InputGeneralUserEmail)
        Me.Controls.Add(Me.LabelGeneralUserContact)
        Me.Controls.Add(Me.InputGeneralUserContact)
        Me.Controls.Add(Me.LabelGeneralUserCountryCode)
        Me.Controls.Add(Me.LabelGeneralUserState)
        Me.Controls.Add(Me.InputGeneralUserState)
        Me.Controls.Add(Me.LabelGeneralUserZipcode)
        Me.Controls.Add(Me.InputGeneralUserZipcode)
        Me.Controls.Add(Me.LabelGeneralUserStreetNumber)
        Me.Controls.Add(Me.InputGeneralUserStreetNumber)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.LabelGeneralUserStreet)
        Me.Controls.Add(Me.InputGeneralUserStreet)
        Me.Controls.Add(Me.LabelGeneralUserCity)
        Me.Controls.Add(Me.InputGeneralUserCity)
        Me.Controls.Add(Me.LabelGeneralUserCompany)
        Me.Controls.Add(Me.InputGeneralUserCompany)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "MasterData"
        Me.Text = "WeldaLor - Master Data"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents InputGeneralUserCompany As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserCompany As System.Windows.Forms.Label
    Friend WithEvents LabelGeneralUserCity As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserCity As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserStreet As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserStreet As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents LabelGeneralUserStreetNumber As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserStreetNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserZipcode As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserZipcode As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserState As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserState As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserCountryCode As System.Windows.Forms.Label
    Friend WithEvents LabelGeneralUserContact As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserContact As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserEmail As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserEmail As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralUserPhone As System.Windows.Forms.Label
    Friend WithEvents InputGeneralUserPhone As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralSystemLicenseNumber As System.Windows.Forms.Label
    Friend WithEvents InputGeneralSystemLicenseNumber As System.Windows.Forms.TextBox
    Friend WithEvents InputGeneralUserCountryCode As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeader1 As System.Windows.Forms.Label
    Friend WithEvents LabelHeader2 As System.Windows.Forms.Label
    Friend WithEvents LabelHeader3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelGeneralInformation As System.Windows.Forms.Label
    Friend WithEvents LabelDeliveryAddress As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryTransfer As System.Windows.Forms.CheckBox
    Friend WithEvents InputDeliveryName As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryName As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryCity As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryCity As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryStreet As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryStreet As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryStreetNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryStreetNumber As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryZipcode As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryZipcode As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryState As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryState As System.Windows.Forms.Label
    Friend WithEvents LabelDeliveryCountryCode As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryEmail As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryEmail As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryPhone As System.Windows.Forms.TextBox
    Friend WithEvents LabelDeliveryPhone As System.Windows.Forms.Label
    Friend WithEvents InputDeliveryCountryCode As System.Windows.Forms.ComboBox
    Friend WithEvents LabelGeneralSAPCustomerNumber As System.Windows.Forms.Label
    Friend WithEvents InputGeneralSAPCustomerNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelGeneralControllNumber As System.Windows.Forms.Label
    Friend WithEvents InputGeneralControllNumber As System.Windows.Forms.TextBox
End Class
