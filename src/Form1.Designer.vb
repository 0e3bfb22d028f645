<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ButtonMasterData = New System.Windows.Forms.Button()
        Me.ButtonFolder = New System.Windows.Forms.Button()
        Me.ButtonSend = New System.Windows.Forms.Button()
        Me.LabelFolder = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.WebBrowserOrderOverview = New System.Windows.Forms.WebBrowser()
        Me.LinkLabelCustomerService = New System.Windows.Forms.LinkLabel()
        Me.LabelOrderOverview = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ListBoxStatus = New System.Windows.Forms.ListBox()
        Me.CheckBoxTerms = New System.Windows.Forms.CheckBox()
        Me.LinkLabelTerms = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonMasterData
        '
        Me.ButtonMasterData.Location = New System.Drawing.Point(636, 22)
        Me.ButtonMasterData.Name = "ButtonMasterData"
        Me.ButtonMasterData.Size = New System.Drawing.Size(125, 43)
        Me.ButtonMasterData.TabIndex = 1
        Me.ButtonMasterData.Text = "Master Data..."
        Me.ButtonMasterData.UseVisualStyleBackColor = True
        '
        'ButtonFolder
        '
        Me.ButtonFolder.Location = New System.Drawing.Point(24, 499)
        Me.ButtonFolder.Name = "ButtonFolder"
        Me.ButtonFolder.Size = New System.Drawing.Size(125, 43)
        Me.ButtonFolder.TabIndex = 0
        Me.ButtonFolder.Text = "Select Order..."
        Me.ButtonFolder.UseVisualStyleBackColor = True
        '
        'ButtonSend
        '
        Me.ButtonSend.Enabled = False
        Me.ButtonSend.Location = New System.Drawing.Point(162, 499)
        Me.ButtonSend.Name = "ButtonSend"
        Me.ButtonSend.Size = New System.Drawing.Size(125, 43)
        Me.ButtonSend.TabIndex = 2
        Me.ButtonSend.Text = "Send Order"
        Me.ButtonSend.UseVisualStyleBackColor = True
        '
        'LabelFolder
        '
        Me.LabelFolder.AutoSize = True
        Me.LabelFolder.Location = New System.Drawing.Point(27, 72)
        Me.LabelFolder.Name = "LabelFolder"
        Me.LabelFolder.Size = New System.Drawing.Size(0, 13)
        Me.LabelFolder.TabIndex = 3
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(21, 551)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(653, 35)
        Me.ProgressBar1.TabIndex = 4
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Enabled = False
        Me.ButtonCancel.Location = New System.Drawing.Point(680, 551)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(81, 35)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.TabStop = False
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'WebBrowserOrderOverview
        '
        Me.WebBrowserOrderOverview.AllowWebBrowserDrop = False
        Me.WebBrowserOrderOverview.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowserOrderOverview.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowserOrderOverview.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserOrderOverview.Name = "WebBrowserOrderOverview"
        Me.WebBrowserOrderOverview.Size = New System.Drawing.Size(735, 333)
        Me.WebBrowserOrderOverview.TabIndex = 6
        Me.WebBrowserOrderOverview.TabStop = False
        Me.WebBrowserOrderOverview.WebBrowserShortcutsEnabled = False
        '
        'LinkLabelCustomerService
        '
        Me.LinkLabelCustomerService.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabelCustomerService.AutoSize = True
        Me.LinkLabelCustomerService.LinkColor = System.Drawing.Color.Blue
        Me.LinkLabelCustomerService.Location = New System.Drawing.Point(625, 75)
        Me.LinkLabelCustomerService.Name = "LinkLabelCustomerService"
        Me.LinkLabelCustomerService.Size = New System.Drawing.Size(139, 13)
        Me.LinkLabelCustomerService.TabIndex = 7
        Me.LinkLabelCustomerService.TabStop = True
        Me.LinkLabelCustomerService.Text = "Torvetec Download Portal"
        Me.LinkLabelCustomerService.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LabelOrderOverview
        '
        Me.LabelOrderOverview.AutoSize = True
        Me.LabelOrderOverview.Location = New System.Drawing.Point(18, 85)
        Me.LabelOrderOverview.Name = "LabelOrderOverview"
        Me.LabelOrderOverview.Size = New System.Drawing.Size(82, 13)
        Me.LabelOrderOverview.TabIndex = 8
        Me.LabelOrderOverview.Text = "Order overview:"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Location = New System.Drawing.Point(21, 100)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(740, 338)
        Me.Panel1.TabIndex = 9
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(268, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(224, 63)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'ListBoxStatus
        '
        Me.ListBoxStatus.FormattingEnabled = True
        Me.ListBoxStatus.Location = New System.Drawing.Point(301, 499)
        Me.ListBoxStatus.Name = "ListBoxStatus"
        Me.ListBoxStatus.Size = New System.Drawing.Size(460, 43)
        Me.ListBoxStatus.TabIndex = 11
        '
        'CheckBoxTerms
        '
        Me.CheckBoxTerms.AutoSize = True
        Me.CheckBoxTerms.Enabled = False
        Me.CheckBoxTerms.Location = New System.Drawing.Point(21, 450)
        Me.CheckBoxTerms.Name = "CheckBoxTerms"
        Me.CheckBoxTerms.Size = New System.Drawing.Size(367, 17)
        Me.CheckBoxTerms.TabIndex = 12
        Me.CheckBoxTerms.Text = "I have read and accepted the General Terms and the Privacy Statement"
        Me.CheckBoxTerms.UseVisualStyleBackColor = True
        '
        'LinkLabelTerms
        '
        Me.LinkLabelTerms.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabelTerms.AutoSize = True
        Me.LinkLabelTerms.Location = New System.Drawing.Point(21, 472)
        Me.LinkLabelTerms.Name = "LinkLabelTerms"
        Me.LinkLabelTerms.Size = New System.Drawing.Size(289, 13)
        Me.LinkLabelTerms.TabIndex = 13
        Me.LinkLabelTerms.TabStop = True
        Me.LinkLabelTerms.Text = "Torvetec terms and conditions & Privacy policy Torvetec"
        Me.LinkLabelTerms.UseMnemonic = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(784, 600)
        Me.Controls.Add(Me.LinkLabelTerms)
        Me.Controls.Add(Me.CheckBoxTerms)
        Me.Controls.Add(Me.ListBoxStatus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelOrderOverview)
        Me.Controls.Add(Me.LinkLabelCustomerService)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LabelFolder)
        Me.Controls.Add(Me.ButtonSend)
        Me.Controls.Add(Me.ButtonFolder)
        Me.Controls.Add(Me.ButtonMasterData)
        Me.Controls.Add(Me.WebBrowserOrderOverview)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "WeldaLor"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonMasterData As System.Windows.Forms.Button
    Friend WithEvents ButtonFolder As System.Windows.Forms.Button
    Friend WithEvents ButtonSend As System.Windows.Forms.Button
    Friend WithEvents LabelFolder As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents WebBrowserOrderOverview As System.Windows.Forms.WebBrowser
    Friend WithEvents LinkLabelCustomerService As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelOrderOverview As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ListBoxStatus As System.Windows.Forms.ListBox
    Friend WithEvents CheckBoxTerms As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabelTerms As System.Windows.Forms.LinkLabel

End Class
