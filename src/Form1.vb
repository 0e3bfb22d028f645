Imports System.IO
Imports System.ComponentModel
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Security.Cryptography
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Xml
Imports System.Net

''' <summary>
''' Main window of the uploader. The user picks an order folder, and the form checks it against the
''' folder contents, the .constructionInfo XML and the master data, then shows the result as HTML.
''' Once the terms box is checked, it zips the order and posts it to an upload server on
''' BackgroundWorker1. FolderToZip and MasterDataValues are shared form state, and
''' LoadOrderOverview, CheckForErrors, CompressFolder and UploadFile all read them, so both must be
''' set before any of those runs.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Application folder. Updater.exe, MasterData.xml and the log file name are concatenated
    ''' straight onto it, relying on the trailing directory separator that BaseDirectory carries.
    ''' </summary>
    Dim WorkingPath = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' Full path of the selected order folder. Empty means no order is selected: LoadOrderOverview
    ''' then writes only the operating procedure. It is set back to empty after a successful upload
    ''' and when the user declines an already-sent order.
    ''' </summary>
    Dim FolderToZip As String = ""
    ''' <summary>
    ''' Values returned by MasterData.ReadXML. Keys such as DeliveryCountryCode and
    ''' GeneralSystemLicenseNumber feed the overview, the choice of server list, the server test
    ''' query and the zip file name.
    ''' </summary>
    Dim MasterDataValues As Hashtable
    ''' <summary>
    ''' Becomes True only when a folder has been accepted in ButtonFolder_Click. LoadMasterData
    ''' reads it to decide whether the overview must be rebuilt after master data is reloaded.
    ''' </summary>
    Dim OrderSelected As Boolean = False

    Sub New()
        ' Set before any web request is created, so the update check and later uploads all run
        ' under the raised limit.
        System.Net.ServicePointManager.DefaultConnectionLimit = 100 'set connection limit for downloads
        InitializeComponent()
        With Me
            ' Applied after InitializeComponent, so these scaling values replace whatever the
            ' designer code assigned.
            .AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
            .AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        End With

        ' Appends the executable's file version to the title, the same value that CheckForUpdates
        ' compares against the published program version.
        Me.Text = Me.Text & " - v" & System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion

        ' Adding the browser to Panel1 makes the panel its parent, so the overview is laid out
        ' inside that panel.
        Panel1.Controls.Add(WebBrowserOrderOverview)

        ' Runs before the window is shown. It can end the process through Environment.Exit, either
        ' when the updater download fails or when the user accepts a program update.
        CheckForUpdates()

        Me.Show()

        ' Called while FolderToZip is still empty, so only the operating-procedure page is written
        ' and MasterDataValues is not read yet.
        LoadOrderOverview()
        LoadMasterData()
        ' Any master-data problem at start-up disables order selection. In this class,
        ' ButtonFolder is only enabled again by the BackgroundWorker1 completion and success
        ' handlers.
        If (MasterData.CheckMasterData(MasterDataValues).Count > 0) Then
            ButtonFolder.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Rereads the master data. If an order is already selected, the overview is rebuilt, which
    ''' runs CheckForErrors again against the new values.
    ''' </summary>
    Public Sub LoadMasterData()
        MasterDataValues = MasterData.ReadXML
        If (OrderSelected) Then
            LoadOrderOverview()
        End If
    End Sub

    ' Create Order overview in HTML
    Private Sub LoadOrderOverview()

        ' Every call creates a fresh uniquely named folder under the temp path with the torvetec-
        ' prefix, so an overview file is never overwritten in place. DeleteTorvetecTempFolders
        ' later removes all of these folders.
        Dim TempFolder As String = Path.GetTempPath() & "torvetec-" & Guid.NewGuid().ToString()
        If Not System.IO.Directory.Exists(TempFolder) Then
            System.IO.Directory.CreateDirectory(TempFolder)
        End If
        Dim HTMLOverview As String = TempFolder & "\overview.html"
        Dim s As StreamWriter
        ' Append is False, so the file is always rewritten. StreamWriter writes UTF-8 by default,
        ' matching the meta charset written below.
        s = New StreamWriter(HTMLOverview, False)
        s.WriteLine("<html><head><style type='text/css'>")
        s.WriteLine("<!--")
        s.WriteLine("p, h1 { font-family:Arial,sans-serif; font-size:10pt; color:#000000; }")
        s.WriteLine("h1 { margin-bottom:5px; text-decoration: underline; }")
        s.WriteLine("p { margin-left:2px; margin-bottom:5px; margin-top:0px; }")
        s.WriteLine("td { font-family:Arial,sans-serif; font-size:10pt; margin-bottom:1mm; padding-right:20px; color:#000000; vertical-align: text-top; }")
        s.WriteLine(".error { color:red; }")
        s.WriteLine("ol { margin-left:1.5em; }")
        s.WriteLine("li { font-family:Arial,sans-serif; font-size:10pt; color:#000000; padding-bottom:10px; }")
        s.WriteLine("a, a:visited { color:blue; }")
        s.WriteLine("-->")
        s.WriteLine("</style>")
        s.WriteLine("<meta charset='UTF-8'>")
        s.WriteLine("</head><body>")
        ' Without an order, only the numbered procedure is written. With an order, the page gets
        ' errors, object and tooth tables, and the delivery address.
        If (FolderToZip = "") Then
            s.WriteLine("<h1>Operating procedure</h1>")
            s.WriteLine("<ol>")
            s.WriteLine("<li>Already registered?<br/>If not please <a href='https://www.vendor.example/docs/Exocad_General_Information.pdf' target='_blank'>read this instruction</a> how to register</li>")
            s.WriteLine("<li>Fill out <strong>&quot;Master Data&quot;</strong> information</li>")
            s.WriteLine("<li><strong>&quot;Select Order&quot;</strong> you want to send to Torvetec</li>")
            s.WriteLine("<li><strong>Check order</strong> summary information</li>")
            s.WriteLine("<li>Read and <strong>accept general terms and privacy</strong> statement</li>")
            s.WriteLine("<li><strong>&quot;Send Order&quot;</strong></li>")
            s.WriteLine("</ol>")
        Else
            ' CheckForErrors may open message boxes, rename .STL files or rewrite the
            ' .constructionInfo before it returns, so the folder can already be changed when the
            ' overview is written.
            Dim ErrorsList As ArrayList = CheckForErrors()
            If (ErrorsList.Count > 0) Then
                MsgBox("With the current settings you cannot upload your order to Torvetec!" & vbCr & vbCr & "Please see ""Order overview"" for details.", vbCritical)
                ' Unchecking the box fires CheckBoxTerms_CheckedChanged, which disables
                ' ButtonSend. Disabling the box stops it being checked again until
                ' ButtonFolder_Click re-enables it for a newly selected folder.
                CheckBoxTerms.Checked = False
                CheckBoxTerms.Enabled = False
                s.WriteLine("<h1 class='error'>Errors</h1>")
                For Each ErrorString In ErrorsList
                    ' Messages are written as raw HTML, so the anchor tags inside some
                    ' CheckForErrors messages render as working links in the overview.
                    s.WriteLine("<p class='error'>" & ErrorString & "</p>")
                Next
            End If
            'Needed later for both fileoverview and jawoverview
            Dim ci As New XmlDocument
            Dim ConstructionInfoPath As String
            ' Only the top level of the order folder is searched, and only the first match is
            ' read. With no match, the order-info and tooth sections are skipped; CheckForErrors
            ' then reports a parsing error for the same folder.
            Dim ConstructionInfoFiles() As String = Directory.GetFiles(FolderToZip, "*.constructionInfo")
            If ConstructionInfoFiles.Count > 0 Then
                ConstructionInfoPath = ConstructionInfoFiles(0)
                ci.Load(ConstructionInfoPath)

                s.WriteLine("<h1>Order Info</h1>")
                s.WriteLine("<table>")
                s.WriteLine("<tr><td style='width:100px;'>Order Path:</td><td>" & FolderToZip & "</td></tr>")

                'Check only the END Objects in the folder!
                Dim stllist As String() = GetOrderFiles(FolderToZip, "cad.stl", SearchOption.AllDirectories)
                ' stllist holds names ending in cad.stl, found recursively through GetOrderFiles.
                ' Each name is compared with every Filename element in the construction-file list,
                ' and when several match, the last one's Material wins. Example: a_cad.stl with
                ' Material X gives the row "a_cad.stl (X)".
                If (stllist.Length > 0) Then
                    For li As Integer = 0 To stllist.Length - 1
                        Dim ConstructionFiles As XmlNodeList = ci.SelectNodes("//ConstructionFileList/ConstructionFile")
                        Dim ObjectMaterial As String = ""
                        For Each ConstructionFileElement In ConstructionFiles
                            If (ConstructionFileElement("Filename").InnerText = Path.GetFileName(stllist(li))) Then
                                ObjectMaterial = " (" & ConstructionFileElement("Material").InnerText & ")"
                            End If
                        Next
                        ' Only the first row carries the "Objects in order:" label. Later rows get
                        ' an empty first cell so the names line up in the second column.
                        If (li = 0) Then
                            s.WriteLine("<tr><td style='width:100px;'>Objects in order:</td><td>" & Path.GetFileName(stllist(li)) & ObjectMaterial & "</td></tr>")
                        Else
                            s.WriteLine("<tr><td style='width:100px;'></td><td>" & Path.GetFileName(stllist(li)) & ObjectMaterial & "</td></tr>")
                        End If
                    Next
                End If

                s.WriteLine("</table>")

                'show all teeth positions in order
                Dim TeethList As New ArrayList
                Dim BridgeList As New ArrayList
                ' Fixed two-digit tooth numbers in display order: 18 down to 11, 21 up to 28, 38
                ' down to 31, then 41 up to 48. The outer loop walks this array rather than the
                ' XML nodes, so the overview order never depends on the order of Tooth elements in
                ' the file.
                Dim Teeth() As String = {"18", "17", "16", "15", "14", "13", "12", "11", "21", "22", "23", "24", "25", "26", "27", "28", "38", "37", "36", "35", "34", "33", "32", "31", "41", "42", "43", "44", "45", "46", "47", "48"}

                If (File.Exists(ConstructionInfoPath)) Then

                    Dim ToothNodes = ci.SelectNodes("//Teeth/Tooth")
                    For Each Tooth In Teeth
                        For Each ToothNode In ToothNodes
                            Dim ImplantType As String = ""
                            Dim ImplantLibraryEntryDescriptor As String = ""
                            Dim ToothOrderEntry As String = ""
                            ' Only Tooth elements whose Number text equals an entry of Teeth are
                            ' listed; any other number in the file is ignored here.
                            If Tooth = ToothNode("Number").InnerText Then

                                ' Label rule: use ImplantType unless it is empty or "None",
                                ' otherwise fall back to ReconstructionType if that element exists
                                ' and is non-empty. The fallback is reached only when an
                                ' ImplantType element exists at all; a tooth lacking it gets no
                                ' type text.
                                If ToothNode("ImplantType") IsNot Nothing Then
                                    If Not ((ToothNode("ImplantType").InnerText = "") Or (ToothNode("ImplantType").InnerText = "None")) Then
                                        ImplantType = ToothNode("ImplantType").InnerText
                                    ElseIf ToothNode("ReconstructionType") IsNot Nothing Then
                                        If Not (ToothNode("ReconstructionType").InnerText = "") Then
                                            ImplantType = ToothNode("ReconstructionType").InnerText
                                        End If
                                    Else
                                        ImplantType = ""
                                    End If
                                End If

                                If ToothNode("ImplantLibraryEntryDescriptor") IsNot Nothing Then
                                    ImplantLibraryEntryDescriptor = ToothNode("ImplantLibraryEntryDescriptor").InnerText
                                End If

                                ' Example for tooth 36: type X with descriptor Y gives "36: X /
                                ' Y"; descriptor Y alone gives "36: Y"; neither gives no entry at
                                ' all.
                                If (ImplantType <> "" Or ImplantLibraryEntryDescriptor <> "") Then
                                    ToothOrderEntry = Tooth & ": "
                                    If (ImplantType <> "") Then
                                        ToothOrderEntry = ToothOrderEntry & ImplantType
                                    End If
                                    If (ImplantType <> "" And ImplantLibraryEntryDescriptor <> "") Then
                                        ToothOrderEntry = ToothOrderEntry & " / " & ImplantLibraryEntryDescriptor
                                    ElseIf (ImplantType = "" And ImplantLibraryEntryDescriptor <> "") Then
                                        ToothOrderEntry = ToothOrderEntry & ImplantLibraryEntryDescriptor
                                    End If
                                    ' Tooth is a String compared with an Integer, so VB converts
                                    ' it to a number. Numbers 31 to 48 go to BridgeList and 11 to
                                    ' 28 to TeethList, which is the second half and first half of
                                    ' Teeth.
                                    If (Tooth > 28) Then
                                        BridgeList.Add(ToothOrderEntry)
                                    Else
                                        TeethList.Add(ToothOrderEntry)
                                    End If
                                End If
                            End If
                        Next
                    Next

                End If

                If ((TeethList.Count > 0) Or (BridgeList.Count > 0)) Then
                    s.WriteLine("<table>")
                    ' counter runs across both loops, so the labelled first row is written once,
                    ' by whichever list supplies the first entry. That row's label cell has
                    ' rowspan 2, so the second row (counter 1) omits the label cell. From the
                    ' third row on, an empty cell keeps the column aligned.
                    Dim counter As Integer = 0
                    For i As Integer = 0 To TeethList.Count - 1
                        If (counter = 0) Then
                            s.WriteLine("<tr><td rowspan='2' style='width:100px;'>Tooth positions in order:</td><td>" & TeethList(0) & "</td></tr>")
                        ElseIf (counter = 1) Then
                            s.WriteLine("<tr><td>" & TeethList(i) & "</td></tr>")
                        Else
                            s.WriteLine("<tr><td style='width:100px;'></td><td>" & TeethList(i) & "</td></tr>")
                        End If
                        counter = counter + 1
                    Next

                    ' The separator rule between the two groups is drawn only when both lists have
                    ' entries.
                    If (counter > 0 And BridgeList.Count > 0) Then
                        s.WriteLine("<tr><td style='width:100px;'></td><td style='position: relative;'><hr style='position:absolute; height:2px; width:400px;'></td></tr>")
                    End If
                    For i As Integer = 0 To (BridgeList.Count - 1)
                        If (counter = 0) Then
                            s.WriteLine("<tr><td rowspan='2' style='width:100px;'>Tooth positions in order:</td><td>" & BridgeList(0) & "</td></tr>")
                        ElseIf (counter = 1) Then
                            s.WriteLine("<tr><td>" & BridgeList(i) & "</td></tr>")
                        Else
                            s.WriteLine("<tr><td style='width:100px;'></td><td>" & BridgeList(i) & "</td></tr>")
                        End If
                        counter = counter + 1
                    Next
                    s.WriteLine("</table>")
                End If
            End If

            ' Address cells come straight from MasterDataValues. A missing Hashtable key yields
            ' Nothing, which concatenates as an empty cell.
            s.WriteLine("<h1>Delivery Address</h1>")
            s.WriteLine("<table>")
            s.WriteLine("<tr><td style='width:100px;'>Name:</td><td>" & MasterDataValues("DeliveryName") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>Street:</td><td>" & MasterDataValues("DeliveryStreet") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>Street Number:</td><td>" & MasterDataValues("DeliveryStreetNumber") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>Zip/Postal Code:</td><td>" & MasterDataValues("DeliveryZipcode") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>City:</td><td>" & MasterDataValues("DeliveryCity") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>State:</td><td>" & MasterDataValues("DeliveryState") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>Country:</td><td>" & MasterDataValues("DeliveryCountryCode") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>E-Mail:</td><td>" & MasterDataValues("DeliveryEmail") & "</td></tr>")
            s.WriteLine("<tr><td style='width:100px;'>Phone:</td><td>" & MasterDataValues("DeliveryPhone") & "</td></tr>")
            s.WriteLine("</table>")

        End If
        s.WriteLine("<body></html>")
        ' The writer is closed before navigation so the file is complete when the browser reads
        ' it.
        s.Close()
        WebBrowserOrderOverview.Navigate("file:///" & HTMLOverview)
    End Sub
    ' End of Create Order overview in HTML

    ' Check for updater and program updates
    Private Sub CheckForUpdates()
        ' The "0.0" defaults mean a version file lacking either element cannot produce a
        ' newer-version result for that component, since no version compares greater than itself.
        Dim UpdaterVersionNew As String = "0.0"
        Dim UpdaterMD5New As String = ""
        Dim ProgramVersionNew As String = "0.0"
        Dim ProgramMD5New As String = ""
        Try
            ' Any failure here (network, XML, missing MD5 attribute, unparsable version string)
            ' reaches the outer Catch, is logged, and start-up continues. Failures inside the
            ' inner download Try end the process instead.
            Dim request As WebRequest = WebRequest.Create(My.Settings.VersionFile)
            Dim response As WebResponse = request.GetResponse()
            Dim data As Stream = response.GetResponseStream()
            Dim enc = System.Text.UTF8Encoding.GetEncoding("utf-8")
            Dim reader As New StreamReader(data, enc)
            Dim VersionFile As New XmlDocument
            VersionFile.Load(reader)
            response.Close()
            Dim root As XmlElement = VersionFile.DocumentElement
            Dim currentNode As XmlNode = root.FirstChild
            ' Only direct children of the root element are examined. Other names are skipped, and
            ' a repeated name overwrites the earlier value.
            While Not currentNode Is Nothing
                Select Case currentNode.Name
                    Case "ExocadUpdater"
                        UpdaterVersionNew = currentNode.InnerText
                        UpdaterMD5New = currentNode.Attributes("MD5").Value
                    Case "ExocadUploader"
                        ProgramVersionNew = currentNode.InnerText
                        ProgramMD5New = currentNode.Attributes("MD5").Value
                End Select
                currentNode = currentNode.NextSibling
            End While

            Dim UpdaterVersion As String = "0.0"
            ' Without Updater.exe, its version stays "0.0", so any published updater version above
            ' 0.0 triggers a download.
            If (File.Exists(WorkingPath & "Updater.exe")) Then
                UpdaterVersion = FileVersionInfo.GetVersionInfo(WorkingPath & "Updater.exe").FileVersion
            End If
            Dim ProgramVersion As String = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion

            ' Version compares component by component as numbers, so "1.10" counts as newer than
            ' "1.9", which a plain string comparison would not give.
            If (New Version(UpdaterVersionNew) > New Version(UpdaterVersion)) Then
                ' Download latest updater
                Dim UpdaterTempFolder As String = Path.GetTempPath() & "torvetec-" & Guid.NewGuid().ToString()
                If Not System.IO.Directory.Exists(UpdaterTempFolder) Then
                    System.IO.Directory.CreateDirectory(UpdaterTempFolder)
                End If

                Log("Start downloading of " & My.Settings.UpdaterDownloadURL & " to " & UpdaterTempFolder)
                Try
                    Dim webClient As New System.Net.WebClient
                    webClient.DownloadFile(New Uri(My.Settings.UpdaterDownloadURL), UpdaterTempFolder & "\Updater.zip")

                    ' GetMd5FromFile returns lowercase hex, so the published MD5 attribute must
                    ' also be lowercase to pass. On any mismatch, the exception skips extraction,
                    ' so the application folder is left untouched.
                    If (Form1.GetMd5FromFile(UpdaterTempFolder & "\Updater.zip") <> UpdaterMD5New) Then
                        Throw New ApplicationException("MD5 different from expected")
                    End If

                    Log("Unzip " & UpdaterTempFolder & "\Updater.zip")
                    Dim FastZip As New ICSharpCode.SharpZipLib.Zip.FastZip
                    ' Zip default codepage 850. Our default codepage has to be 850 too!
                    ICSharpCode.SharpZipLib.Zip.ZipConstants.DefaultCodePage = 850
                    ' Entries from the downloaded archive are written into the application folder,
                    ' which is where the Updater.exe version check and the program-update launch
                    ' look for it.
                    FastZip.ExtractZip(UpdaterTempFolder & "\Updater.zip", WorkingPath, "")
                Catch ex As Exception
                    Log("Error while downloading new version of Updater!")
                    Log(ex.Message)
                    MsgBox("Error while downloading new version of Updater!" & vbCr & vbCr & "Please try again and contact Torvetec customer service if problem continues.", vbCritical)
                    ' Exit code 1 ends the process before the form is ever shown.
                    Environment.Exit(1)
                End Try

                ' Reached only after a successful extraction, since the Catch above always exits.
                If System.IO.Directory.Exists(UpdaterTempFolder) Then
                    System.IO.Directory.Delete(UpdaterTempFolder, True)
                End If

            End If

            ' The program update is optional, and the default button is No. On Yes, Updater.exe is
            ' started with the expected program MD5 as its only argument, and this process exits
            ' at once.
            If (New Version(ProgramVersionNew) > New Version(ProgramVersion)) Then
                Dim reply = MsgBox("New version of WeldaLor is available!" & vbCr & vbCr & "Do you want to install the update?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Install update")
                If (reply = MsgBoxResult.Yes) Then
                    Process.Start(WorkingPath & "Updater.exe", ProgramMD5New)
                    Environment.Exit(0)
                End If
            End If

        Catch ex As Exception
            Log("Could not check for updates. Error Message: " & ex.Message)
        End Try
    End Sub
    ' End of Check for updater and program updates

    ' Getting files by Multiple filters
    Public Function GetOrderFiles(ByVal SourceFolder As String, ByVal Filter As String, ByVal searchOption As System.IO.SearchOption) As String()
        Dim alFiles As New ArrayList()
        ' Pieces are split on "|" and each is prefixed with "*" so it matches as a file-name
        ' suffix. Example: "cad.stl|.dentalProject" runs "*cad.stl" then "*.dentalProject".
        ' Results are grouped by piece, not sorted, and a file matching two pieces appears twice.
        Dim MultipleFilters() As String = Filter.Split("|")
        For Each FilterPart As String In MultipleFilters
            alFiles.AddRange(Directory.GetFiles(SourceFolder, "*" & FilterPart, searchOption))
        Next
        Return CType(alFiles.ToArray(GetType(String)), String())
    End Function
    ' End of Getting files by Multiple filters

    Private Function CheckForErrors()

        ' Collects user-facing messages, some containing HTML links. An empty list means the order
        ' may be sent; LoadOrderOverview decides from the count.
        Dim ErrorList As New ArrayList

        'Get free hd space
        Dim driveInfo As New System.IO.DriveInfo(
    System.IO.Directory.GetDirectoryRoot(System.IO.Path.GetTempPath()))
        ' Free space is measured on the drive of the temp path, because ButtonSend_Click builds
        ' the zip in a temp folder there.
        Dim availableSpace As Long = driveInfo.AvailableFreeSpace

        Dim Foldersize As Integer = 0
        ' File size + 200 MB (worst case = 209715200) + reserve
        For Each File As String In GetOrderFiles(FolderToZip, My.Settings.OrderFiles, System.IO.SearchOption.AllDirectories)
            Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(File)
            ' Sums the sizes of exactly the files CompressFolder will pack, since both use the
            ' same OrderFiles filter and a recursive search.
            Foldersize = CInt(Foldersize + fi.Length)
        Next

        ' Example: order files totalling 50 MB require at least 250 MB free on the temp drive,
        ' i.e. the sum plus 209715200 bytes.
        If (availableSpace < Foldersize + 209715200) Then
            ErrorList.Add("Not enough space available on drive " & System.IO.Directory.GetDirectoryRoot(System.IO.Path.GetTempPath()) & ".")
        End If

        ' Each filter piece must match at least one file in the top level of the folder. This
        ' differs from the size sum and the zip, which also search subfolders.
        For Each OrderFile As String In Split(My.Settings.OrderFiles, "|")
            If (Directory.GetFiles(FolderToZip, "*" & OrderFile).Length <= 0) Then
                ErrorList.Add("Order does not contain a " & OrderFile & " file!")
            End If
        Next

        'Only one dentalProject is allowed!
        If (Directory.GetFiles(FolderToZip, "*.dentalProject").Length > 1) Then
            ErrorList.Add("Order does contain more than one .dentalProject file!")
        End If

        ' Master-data problems are merged into the same list, so they block sending just like
        ' order problems.
        Dim MasterDataErrorList As ArrayList = MasterData.CheckMasterData(MasterDataValues)
        If (MasterDataErrorList.Count > 0) Then
            For Each MD In MasterDataErrorList
                ErrorList.Add(MD)
            Next
        End If

        Dim ci As New XmlDocument
        Dim ConstructionInfoError As String = ""
        Dim ConstructionInfoLibrary As String = ""
        Dim ConstructionInfoImplantor As String = ""
        Dim ImplantLibrary As String = ""

        Try
            ' With no .constructionInfo file, reading element 0 throws. The Catch then adds the
            ' parsing message and shows a box, and every check below is skipped. A missing
            ' Filename, Number or Material element ends the checks the same way.
            Dim ConstructionInfoFiles() As String = Directory.GetFiles(FolderToZip, "*.constructionInfo")
            Dim ConstructionInfoFile As String = ConstructionInfoFiles(0)
            ' Both flags are gathered over all teeth and acted on once after the tooth loop.
            Dim MaybeSRBB As Boolean = False
            Dim OptimizedFreeFormsAndPrintingSet As Boolean = False

            If File.Exists(ConstructionInfoFile) Then
                ci.Load(ConstructionInfoFile)

                'Check Filenames
                Dim FolderStlNames As New ArrayList
                ' FolderStlNames holds top-level .stl names in any letter case, minus those
                ' containing "modelbase". ConstructionInfoStlNames holds the meta-data names. Each
                ' meta-data name must appear in the folder list, compared case-sensitively; extra
                ' files in the folder are not reported.
                Dim ConstructionInfoStlNames As New ArrayList
                Dim ConstructionFileList As XmlNodeList = ci.SelectNodes("//ConstructionFileList/ConstructionFile")

                ' Records names renamed from .STL so FolderStlNames can be updated after the loop,
                ' because an ArrayList cannot be changed while For Each is enumerating it.
                Dim DeleteObjects As New ArrayList

                'check if files in folder are 100% valid stl-files in order to use exocad autoproduce functionality and avoid errors
                For Each f As String In Directory.GetFiles(FolderToZip).Where(Function(n) n.EndsWith(".stl", StringComparison.OrdinalIgnoreCase))
                    'Exceptions: 1. Licence_modelbase.stl 2. Licence_#ID_modelbase.stl
                    If Not (Path.GetFileName(f).Contains("modelbase")) Then
                        FolderStlNames.Add(Path.GetFileName(f))
                    End If
                Next

                'Extra check ends with *.STL
                For Each Filename In FolderStlNames
                    ' EndsWith is case-sensitive here, so only names ending in upper-case STL are
                    ' offered a rename.
                    If (Filename.EndsWith("STL")) Then
                        'Ask user if all lowercase changes should be done, also in constructioninfo
                        Dim ConstructionInfoManipulateAnswer As MsgBoxResult = MsgBox("There is a mismatch in the uploaded .stl filenames and the info in the meta-data." &
                    " The order cannot be uploaded in its current state." & _
                     Environment.NewLine & Environment.NewLine & "Do you want to apply the suggested change for your order?" & _
                      Environment.NewLine & "(CAUTION: Your order's filenames will be manipulated!)" & _
                       Environment.NewLine & Environment.NewLine & _
                    Filename & Environment.NewLine & "change to" & _
                    Environment.NewLine & Filename.Replace(".STL", ".stl"), MsgBoxStyle.YesNo)

                        If (ConstructionInfoManipulateAnswer = MsgBoxResult.Yes) Then
                            ' Rename is the VB FileSystem.Rename. Replace lowers every ".STL" in
                            ' the name, e.g. part.STL becomes part.stl. If the user declines, the
                            ' name stays and the comparison below reports the mismatch.
                            Rename(FolderToZip & "\" & Filename, FolderToZip & "\" & Filename.Replace(".STL", ".stl"))
                            ' Add log message
                            Log("File names in filesystem have been manipulated! " & Filename & " has been changed to " & Filename.Replace(".STL", ".stl"))
                            'Add to deletelist
                            DeleteObjects.Add(Filename)
                        End If
                    End If
                Next

                ' Swaps each renamed entry for its lowercase form, so the folder list matches the
                ' files now on disk.
                For Each itemToDelete In DeleteObjects
                    'Delete DOUBLE items which have "stl" and "STL"
                    FolderStlNames.Remove(itemToDelete) 'Delete object
                    'Add replaced lowercase stl objects
                    FolderStlNames.Add(itemToDelete.Replace(".STL", ".stl"))
                Next

                ' An upper-case STL name in the meta-data can be lowered in the XML, and the
                ' document is saved to disk right after each accepted change. The Filename text is
                ' read back afterwards, so the list gets the changed name only when the user
                ' agreed.
                For Each ConstructionFile As XmlNode In ConstructionFileList
                    Dim CheckSingleFileName As String = ConstructionFile.SelectSingleNode("Filename").InnerText
                    'Extra check ends with *.STL
                    If (CheckSingleFileName.EndsWith("STL")) Then
                        'Ask user if all lowercase changes should be done, also in constructioninfo
                        Dim ConstructionInfoManipulateAnswer As MsgBoxResult = MsgBox("There is a mismatch in the uploaded .stl filenames and the info in the meta-data." & _
                         " The order cannot be uploaded in its current state." & _
                          Environment.NewLine & Environment.NewLine & "Do you want to apply the suggested change for your order?" & _
                           Environment.NewLine & "(CAUTION: Your order's metadata will be manipulated!)" & _
                            Environment.NewLine & Environment.NewLine & _
                        CheckSingleFileName & Environment.NewLine & "change to" & _
                         Environment.NewLine & CheckSingleFileName.Replace(".STL", ".stl"), MsgBoxStyle.YesNo)

                        If (ConstructionInfoManipulateAnswer = MsgBoxResult.Yes) Then
                            ConstructionFile.SelectSingleNode("Filename").InnerText = CheckSingleFileName.Replace(".STL", ".stl")
                            ci.Save(ConstructionInfoFile)
                            Log("ConstructionInfo has been manipulated! " & CheckSingleFileName & " has been changed to " & CheckSingleFileName.Replace(".STL", ".stl"))
                        End If
                    End If

                    ConstructionInfoStlNames.Add(ConstructionFile.SelectSingleNode("Filename").InnerText)
                Next

                ' Lists every meta-data name with no matching folder file; the message embeds an
                ' HTML link for the overview page.
                For Each ConstructionInfoStlName In ConstructionInfoStlNames
                    'compare files in filelist with constructioninfo filelist
                    If (Not FolderStlNames.Contains(ConstructionInfoStlName)) Then
                        ErrorList.Add("The stl-file '" & ConstructionInfoStlName & "' in the meta-data (.constructionInfo file) does not exist in the selected folder." & vbCrLf &
                                           "                                           If there is a mismatch between the .stl-file name and the meta-data the order cannot be produced correctly. " & vbCrLf &
                                           "                                           Please refer to <a href='https://www.vendor.example/docs/Exocad_stl-FiIes_Troubleshooting_Manual.pdf' target='_blank'>this manual</a> on troubleshooting for Exocad stl files. " & vbCrLf &
                                           "                                           Please try again and contact Torvetec customer service if problem continues.")
                    End If
                Next

                ' Per-tooth checks: the count of construction files, material validity, the
                ' implant-library-to-material match, and the printing parameter.
                Dim teeth As XmlNodeList = ci.SelectNodes("//Teeth/Tooth")

                For Each tooth In teeth

                    Dim number As String = tooth("Number").InnerText
                    ' Reset for each tooth. ConstructionInfoImplantor and ImplantLibrary keep the
                    ' previous tooth's values, but they only appear in messages built when
                    ' ConstructionInfoLibrary is non-empty, and that is cleared here.
                    ConstructionInfoLibrary = ""
                    ConstructionInfoError = ""
                    Dim material As String = ""
                    If (tooth("FilenameImplantGeometry") IsNot Nothing) Then
                        ConstructionInfoLibrary = tooth("FilenameImplantGeometry").InnerText
                        ' The library name shown in messages is the last space-separated word of
                        ' the descriptor. Example: "Line A TitanTAN" gives TitanTAN, displayed as
                        ' Titan/TAN. If the descriptor element is missing, the Catch ends all
                        ' checks.
                        ConstructionInfoImplantor = tooth("ImplantLibraryEntryDescriptor").InnerText
                        Dim separated() As String = ConstructionInfoImplantor.Split(New Char() {" "c})
                        ImplantLibrary = separated(separated.Count - 1)
                        If (ImplantLibrary = "TitanTAN") Then
                            ImplantLibrary = "Titan/TAN"
                        End If
                    End If

                    ' The number is spliced into the XPath as a numeric comparison. This selects
                    ' every construction file whose ToothNumbers list includes this tooth, and cnt
                    ' counts them.
                    Dim ToothConstructionFiles As XmlNodeList = ci.SelectNodes("//ConstructionFileList/ConstructionFile[ToothNumbers/int = " & number & "]")
                    Dim cnt As Integer = 0
                    Dim MaterialError As String = ""
                    For Each ToothConstructionFile In ToothConstructionFiles

                        cnt = cnt + 1
                        material = ToothConstructionFile("Material").InnerText
                        ' Only the last failing construction file of a tooth is named in
                        ' MaterialError, since each failure overwrites the text.
                        If Not My.Settings.ValidMaterial.Contains(material) Then
                            MaterialError = "Tooth " & number & ": Material """ & material & """ is not a valid Torvetec material."
                        End If

                        ' Runs only for implant teeth. The setting holds entry elements, each with
                        ' a Material and a list of ImplantKits. The first entry whose Material
                        ' equals the tooth's material decides, and a material without any entry
                        ' produces no library message.
                        If (ConstructionInfoLibrary <> "") Then
                            Dim NodeList As XmlNodeList = My.Settings.MaterialImplantKitRelation.SelectNodes("//entry")
                            For Each Node As XmlNode In NodeList
                                Dim EntryMaterial As XmlNode = Node.SelectSingleNode("Material")
                                Dim ImplantKitFound As Boolean
                                If (EntryMaterial.InnerText = material) Then
                                    ImplantKitFound = False
                                    Dim ImplantKits As XmlNode = Node.SelectSingleNode("ImplantKits")
                                    For Each ImplantKit As XmlNode In ImplantKits
                                        ' A kit matches when its text occurs anywhere in the
                                        ' implant geometry file name, not only as the whole name.
                                        If (ConstructionInfoLibrary.Contains(ImplantKit.InnerText)) Then
                                            ImplantKitFound = True
                                        End If
                                    Next
                                    ' A kit mismatch gives the first message. When a kit matches,
                                    ' three library-to-material restrictions follow in order, and
                                    ' only the first one that applies sets the text.
                                    If Not (ImplantKitFound) Then
                                        ConstructionInfoError = "Tooth " & number & ": Implant library """ & ImplantLibrary & """ does not match material """ & material & """ selected in ordermask."
                                    Else
                                        'Aboment check other systems like CoCr
                                        If (EntryMaterial.InnerText <> "TAN (Abutment)") And (ConstructionInfoLibrary.Contains("STMNTi-SC")) Then
                                            ConstructionInfoError = "Tooth " & number & ": Implant library """ & ImplantLibrary & """ is only allowed in combination with material ""TAN (Abutment)"""
                                        ElseIf (EntryMaterial.InnerText <> "TAN (Abutment)") And (EntryMaterial.InnerText <> "CoCr (Abutment)") And ((ConstructionInfoLibrary.Contains("STMNTi-RB-BLX")) Or (ConstructionInfoLibrary.Contains("STMNTi-WB-BLX")) Or (ConstructionInfoLibrary.Contains("STMNTi-NT-TLX")) Or (ConstructionInfoLibrary.Contains("STMNTi-RT-TLX")) Or (ConstructionInfoLibrary.Contains("STMNTi-WT-TLX"))) Then
                                            ConstructionInfoError = "Tooth " & number & ": Implant library """ & ImplantLibrary & """ is only allowed in combination with material ""TAN (Abutment)"" or ""CoCr (Abutment)"""
                                        ElseIf (EntryMaterial.InnerText <> "Medentika Ti (Abutment)") And (ConstructionInfoLibrary.Contains("MD_Ti_Y_9000-M440")) Then
                                            ConstructionInfoError = "Tooth " & number & ": Implant library """ & ImplantLibrary & """ is only allowed in combination with material ""Medentika Ti (Abutment)"""
                                        End If
                                    End If
                                    ' Stops after the first entry for this material, so later
                                    ' entries with the same Material are never consulted.
                                    Exit For
                                End If
                            Next
                        End If

                        ' Exocad specialty for serail production materials
                        If (material = "coron (SRBB)" Or material = "CoCr (SRBB)" Or material = "Titanium (SRBB)") Then
                            ' Any of the three listed materials sets MaybeSRBB. The tooth's
                            ' MergePartsSuitableForPrinting parameters are then read, and a Value
                            ' of "0" raises the printing-setting error once, after the loop.
                            MaybeSRBB = True
                            Dim MergePartsParameters = tooth.SelectNodes("ParametersUsed/Parameter[Type = 'MergePartsSuitableForPrinting']")
                            For Each o As Object In MergePartsParameters
                                If (o("Value").InnerText = "0") Then
                                    OptimizedFreeFormsAndPrintingSet = True
                                End If
                            Next
                        End If

                    Next
                    ' At most one message per tooth, in priority order: more than one construction
                    ' file, then the library message, then the material message. Example: two
                    ' files plus an invalid material reports only the split-order message.
                    If (cnt > 1) Then
                        ErrorList.Add("Tooth " & number & ": Abutment and crown for a single tooth cannot be sent in the same order - please send seperately.")
                    ElseIf (ConstructionInfoError <> "") Then
                        ErrorList.Add(ConstructionInfoError)
                        ConstructionInfoError = ""
                    ElseIf (MaterialError <> "") Then
                        ErrorList.Add(MaterialError)
                        MaterialError = ""
                    End If

                Next

                If (OptimizedFreeFormsAndPrintingSet) Then
                    ErrorList.Add("The order cannot be processed with the current settings. Make sure to enable the optimized free-forming and 3D Printing setting for this order (<a href='https://www.vendor.example/docs/exocad_SRBB_Design_Guide_EN.pdf' target='_blank'>read this instruction</a>).")
                End If
                ' The notice is shown while the checks run, so it appears before the overview page
                ' is written.
                If (MaybeSRBB) Then
                    MsgBox("You have chosen a Torvetec SRBB, please ensure that you read the Design Guideline (please contact your local support) and IFU for the product - on ifu.vendor.example (By Product Family - Implant borne Prosthetics)." & Environment.NewLine & Environment.NewLine _
                    & "A designed SRBB may be outside the Torvetec design recommendations and is therefore a customized product." & Environment.NewLine _
                    & "As you proceed, multiple parameter limits according to Torvetec Design recommendations will not be tested." & Environment.NewLine _
                    & "Therefore, please follow the constraints in the Design Guideline in order to produce a reliable customized product." & Environment.NewLine _
                    & "In production your order will be identified as ""out of specification"" and will be assessed for production feasibility. You will be notified if your design cannot be produced." & Environment.NewLine & Environment.NewLine _
                    & "Note: When ordering Implant Bridges please make sure to use Plovdiv and higher.", MsgBoxStyle.Information)
                End If

            End If

        Catch ex As Exception
            ' Messages already added by earlier checks stay in the list; this one is appended
            ' alongside them.
            ErrorList.Add("Error while parsing constructionInfo!")
            MsgBox("Error while parsing constructionInfo!" & vbCr & vbCr & "Please try again and contact Torvetec customer service if problem continues.", vbCritical)
        End Try

        ' Sorted as strings, so the final order follows the message text rather than the order of
        ' the checks.
        ErrorList.Sort()
        Return ErrorList
    End Function

    ' Decrypt message for comperssion
    Public Function DecryptPassword(ByVal EncryptedString As String)
        Dim myValue As String = ""
        Dim newValue As Integer
        ' Each character code is raised by offset 10 if the result stays at or below 122;
        ' otherwise it becomes 64 plus (122 minus code). Examples: 'A' 65 gives 75 'K'; 'u' 117
        ' would reach 127, so it becomes 64+5=69 'E'; 'z' 122 becomes 64 '@'. The output always
        ' has the input's length.
        Dim offset As Integer = 10

        For Each ch As Char In EncryptedString
            newValue = Asc(ch)

            If newValue + offset <= 122 Then
                newValue = newValue + offset
            Else
                newValue = 64 + (122 - newValue)
            End If

            myValue = myValue + ChrW(newValue)
        Next

        Return myValue.ToString
    End Function
    ' End of Decrypt message for comperssion

    ' Compression
    Public Sub CompressFolder(ByVal Folder As String, ByVal ZipFile As String)
        'first filter files that will be in zip
        Dim Files As String() = GetOrderFiles(FolderToZip, My.Settings.OrderFiles, System.IO.SearchOption.AllDirectories)

        ' Add MasterData
        Array.Resize(Files, Files.Length + 1)
        ' MasterData.xml is appended as the last file, so it becomes the final zip entry under its
        ' renamed entry name.
        Files(Files.Length - 1) = WorkingPath & "MasterData.xml"

        Dim OutputStream As ZipOutputStream
        ' File.Create overwrites any existing file. The zip stream owns the file stream, so
        ' closing it in Finally also closes the file, even on cancel or error.
        OutputStream = New ZipOutputStream(File.Create(ZipFile))
        Try
            OutputStream.SetLevel(9)
            ' The password is the first 8 lowercase hex characters of an MD5 over the zip file
            ' name followed by the DecryptPassword result, so it changes with the archive name.
            OutputStream.Password = Strings.Left(GetMd5FromString(Path.GetFileName(ZipFile) & DecryptPassword("ZIP_PASSWORD_SECRET")), 8)

            Dim File As String
            ' VB array bounds are upper indexes, so this buffer has 4097 bytes; it is reused for
            ' every file copy.
            Dim buffer As Byte() = New Byte(4096) {}
            Dim InputStream As FileStream
            Dim FileCount As Integer = Files.Count
            Dim percent As Integer = 0
            Dim progress As Integer = 0
            For Each File In Files
                InputStream = System.IO.File.OpenRead(File)
                Try
                    ' MasterData.xml is recognised by file name alone and stored under a fixed
                    ' entry name. Every other file keeps its path relative to Folder.
                    If (Path.GetFileName(File) = "MasterData.xml") Then
                        File = "stmn-upload-info.xml"
                    Else
                        ' Need to replace "\" by "/" and skip base directory as required by exocad
                        File = File.Substring(Folder.Length)
                    End If
                    ' CleanName turns backslashes into slashes and drops the leading slash left by
                    ' Substring. Example: Folder C:\o\A and file C:\o\A\sub\x_cad.stl give
                    ' \sub\x_cad.stl, then sub/x_cad.stl.
                    File = ZipEntry.CleanName(File)
                    Dim entry As ZipEntry = New ZipEntry(File)
                    entry.DateTime = DateTime.Now
                    ' The entry size is set before PutNextEntry so the entry header carries the
                    ' length up front.
                    entry.Size = InputStream.Length
                    OutputStream.PutNextEntry(entry)
                    StreamUtils.Copy(InputStream, OutputStream, buffer)

                    progress = progress + 1
                    ' Compression fills only 0 to 10 percent, and UploadFile continues from 10.
                    ' Example: 4 files, after the third gives 3*10/4 = 7.5, which conversion to
                    ' Integer rounds to 8.
                    percent = progress * 10 / FileCount
                    BackgroundWorker1.ReportProgress(percent)
                Finally
                    InputStream.Close()
                End Try
                ' Cancellation is checked after each whole file. Exit Sub skips Finish, but
                ' Finally still closes the file; the partial zip stays in the temp folder, which
                ' ButtonSend_Click deletes.
                If (BackgroundWorker1.CancellationPending) Then
                    BackgroundWorker1.ReportProgress(-1, "Canceled")
                    Exit Sub
                End If
            Next
            OutputStream.Finish()
        Finally
            OutputStream.Close()
        End Try
    End Sub

    ' Get md5 from string
    Public Shared Function GetMd5FromString(ByVal input As String) As String
        ' Encoding.Default is the system ANSI code page, so the hash of non-ASCII text depends on
        ' machine settings. Output is 32 lowercase hex characters, the same format
        ' ByteArrayToString produces for files.
        Dim hasher As MD5 = MD5.Create()

        Dim data As Byte() = hasher.ComputeHash(System.Text.Encoding.Default.GetBytes(input))
        Dim sBuilder As New System.Text.StringBuilder()
        Dim i As Integer

        For i = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        Return sBuilder.ToString()
    End Function

    ' Get md5 from file
    Public Shared Function GetMd5FromFile(ByVal filepath As String) As String
        ' The file is hashed by streaming it read-only, so large archives are not loaded into
        ' memory for this step.
        Using stream As New FileStream(filepath, FileMode.Open, FileAccess.Read)
            Using md5check As New MD5CryptoServiceProvider
                Dim md5hash As Byte() = md5check.ComputeHash(stream)
                Return Form1.ByteArrayToString(md5hash)
            End Using
        End Using
    End Function

    Public Shared Function ByteArrayToString(ByVal arrInput() As Byte) As String
        ' Formats upper-case hex and lowers the result, giving the same 32-character lowercase
        ' form as GetMd5FromString.
        Dim sb As New System.Text.StringBuilder(arrInput.Length * 2)
        For i As Integer = 0 To arrInput.Length - 1
            sb.Append(arrInput(i).ToString("X2"))
        Next
        Return sb.ToString().ToLower()
    End Function
    ' End of Compression

    ' Upload Operation
    Public Sub UploadFile(ByVal File As String)

        ' The zip's MD5 is sent as its own form field next to the file.
        Dim md5 As String = GetMd5FromFile(File)
        ' The random file name serves as the multipart boundary, so a new boundary is chosen for
        ' each upload.
        Dim boundary As String = Path.GetRandomFileName()
        Dim sb As New Text.StringBuilder

        ' The timeout in minutes comes from the last numeric command-line argument, since each
        ' numeric argument overwrites the previous one. Example: "10" gives 10*60*1000 = 600000
        ' ms; without one, 5 minutes.
        Dim DefaultTimeout As Integer = 5
        If My.Application.CommandLineArgs.Count > 0 Then
            For Each Par As String In My.Application.CommandLineArgs
                If IsNumeric(Par) Then
                    DefaultTimeout = CInt(Par)
                End If
            Next
        End If

        ' Form fields in order: action, filename, md5, then the file part header. The header ends
        ' with a blank line, the raw zip bytes follow, and end_bytes starts with CRLF before the
        ' closing boundary.
        sb.AppendLine("--" & boundary)
        sb.AppendLine("Content-Disposition: form-data; name=""action"";")
        sb.AppendLine()
        sb.AppendLine("upload_exocad")
        sb.AppendLine("--" & boundary)
        sb.AppendLine("Content-Disposition: form-data; name=""filename"";")
        sb.AppendLine()
        sb.AppendLine(Path.GetFileName(File))
        sb.AppendLine("--" & boundary)
        sb.AppendLine("Content-Disposition: form-data; name=""md5"";")
        sb.AppendLine()
        sb.AppendLine(md5)
        sb.AppendLine("--" & boundary)
        sb.Append("Content-Disposition: form-data; name=""file""; ")
        sb.AppendFormat("filename=""{0}""", Path.GetFileName(File))
        sb.AppendLine()
        sb.AppendLine("Content-Type: application/octet-stream")
        sb.AppendLine()

        ' The header text is encoded as UTF-8 and the trailer as ASCII. Their exact byte lengths
        ' go into ContentLength, so the headers must not change between here and the write.
        Dim start_bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(sb.ToString)
        Dim end_bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)

        Try

            ' GetUploadURL tests servers before any bytes are sent. An empty result becomes an
            ' exception that is handled by the Catch below.
            Dim ServerUrl As String = GetUploadURL()
            If (ServerUrl = "") Then
                Throw New ApplicationException("No server to upload available.")
            End If
            Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(ServerUrl), System.Net.HttpWebRequest)

            request.Timeout = DefaultTimeout * 60 * 1000
            request.SendChunked = False
            request.ContentType = "multipart/form-data; boundary=" & boundary
            ' ContentLength must equal the bytes actually written: header, then the zip file's
            ' length, then the trailer.
            request.ContentLength = start_bytes.Length + (New FileInfo(File)).Length + end_bytes.Length
            request.AllowWriteStreamBuffering = True
            request.KeepAlive = True
            request.Method = "POST"

            Dim stream As System.IO.Stream = request.GetRequestStream()
            stream.Write(start_bytes, 0, start_bytes.Length)

            ' The whole zip is read into memory and then written in 1024-byte slices, so progress
            ' can be reported and cancellation checked per slice.
            Dim bytes As Byte() = My.Computer.FileSystem.ReadAllBytes(File)
            Dim percent As Integer = 0
            ' Example: a 10240-byte file gives steps 10. Offset 5120 reports 10+Round(5*90/10) =
            ' 55. The final offset 10240 writes 0 bytes and would reach 100, so it is held at 99.
            Dim steps As Integer = bytes.Length / 1024
            For offset As Integer = 0 To bytes.Length Step 1024
                Dim size As Integer = bytes.Length - offset
                If (size > 1024) Then size = 1024
                stream.Write(bytes, offset, size)
                percent = 10 + Math.Round(offset / 1024 * 90 / steps)
                If (percent >= 100) Then
                    percent = 99
                End If
                BackgroundWorker1.ReportProgress(percent)
                If (BackgroundWorker1.CancellationPending) Then
                    BackgroundWorker1.ReportProgress(-1, "Canceled")
                    ' Aborting the request and leaving here skips the already-sent flag file, so
                    ' the order is not marked as sent.
                    request.Abort()
                    Exit Sub
                End If
            Next

            stream.Write(end_bytes, 0, end_bytes.Length)
            stream.Close()

            ' GetResponse throws for error HTTP statuses, so reaching this point means the server
            ' answered with success. Reporting ProgressBar1.Maximum is the success signal that
            ' ProgressChanged reacts to.
            Dim response As System.Net.HttpWebResponse = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
            Dim response_stream As System.IO.Stream = response.GetResponseStream()
            Dim buf() As Byte = New Byte(80000) {}
            response_stream.Read(buf, 0, 80000)
            response.Close()
            BackgroundWorker1.ReportProgress(ProgressBar1.Maximum)

            ' This empty flag file marks the order as sent; ButtonFolder_Click and
            ' ButtonSend_Click both warn when it exists.
            System.IO.File.Create(FolderToZip & "\" & My.Settings.AlreadySentFlag).Close()

        Catch ex As Exception
            Log(ex.Message)
            Log("Error while uploading! Please try again and contact Torvetec customer service if problem continues.")
            ' Runs on the worker thread, so the status text goes through AddListBoxStatusItem,
            ' which marshals to the UI thread.
            AddListBoxStatusItem("Error while uploading!")

            MsgBox("Error while uploading!" & vbCr & vbCr & "Please try again and contact Torvetec customer service if problem continues.", vbCritical)
            ' Resets the bar. FolderToZip is kept, so RunWorkerCompleted re-enables sending if the
            ' terms box is still checked.
            BackgroundWorker1.ReportProgress(0)
        End Try

    End Sub
    ' End of Upload Operation

    'Delete existing Torvetec temp folders
    Public Sub DeleteTorvetecTempFolders()
        ' Removes every folder in the temp path with the torvetec- prefix, including overview
        ' folders and updater download folders. Deletion errors such as locked files are ignored,
        ' and that folder is simply left.
        Dim arr As String() = System.IO.Directory.GetDirectories(System.IO.Path.GetTempPath(), "torvetec-*")
        For Each Folder As String In arr
            If System.IO.Directory.Exists(Folder) Then
                Try
                    System.IO.Directory.Delete(Folder, True)
                Catch

                End Try
            End If
        Next
    End Sub
    'End of Delete existing Torvetec temp folders

    ' Check if URL is working/alive
    Private Function CheckURL(ByVal URL As String) As Boolean
        Dim responseStatusCode As Integer = 0
        ' The test query is appended with "?", so the configured address is expected to carry no
        ' query string of its own.
        URL &= "?action=test&systemid=" & MasterDataValues("GeneralSystemLicenseNumber")

        Try
            Log("Checking URL " & URL)
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(URL), HttpWebRequest)
            request.Timeout = 5000
            Dim httpResp As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            ' GetResponse throws on error statuses, which land in the Catch. Any other non-200
            ' success code still returns False through the Else branch.
            responseStatusCode = CInt(httpResp.StatusCode)
            httpResp.Close()
            If (responseStatusCode = HttpStatusCode.OK) Then
                Log("URL " & URL & " valid")
                Return True
            Else
                Log("URL " & URL & " not valid")
                Return False
            End If
        Catch ex As Exception
            Log(ex.Message)
            Return False
        End Try
    End Function
    ' End of Check if URL is working/alive

    ' Get zip file name
    Private Function GetZipFileName(ByVal OrderFolderName As String) As String
        ' Format: UTC timestamp yyyyMMdd-HHmmss, the license number, then the MD5 of the folder
        ' name (not the full path), ending in .zip. The name also feeds the zip password in
        ' CompressFolder.
        Return Format(DateTime.UtcNow, "yyyyMMdd-HHmmss") & "-" & MasterDataValues("GeneralSystemLicenseNumber") & "-" & GetMd5FromString(OrderFolderName) & ".zip"
    End Function
    ' End of Get zip file name

    ' Get URL for uploading
    Private Function GetUploadURL() As String
        Dim randomizer As New Random()
        Dim List As New List(Of String)
        ' "CN" is matched case-sensitively; any other value, or a missing key, uses the general
        ' list.
        If (MasterDataValues("DeliveryCountryCode") = "CN") Then
            For Each Url As String In My.Settings.UploadURLsChina
                List.Add(Url)
            Next
        Else
            For Each Url As String In My.Settings.UploadURLs
                List.Add(Url)
            Next
        End If
        ' The upper bound of Random.Next is exclusive, so any index can be drawn. An empty
        ' settings list makes this indexing throw outside the Try, and the exception reaches
        ' UploadFile's Catch.
        Dim UploadURL As String = List(randomizer.Next(0, List.Count))

        Try
            ' Failing servers are removed one by one and another is drawn at random. When none
            ' remain, the fixed fallback address is returned without being tested.
            While Not CheckURL(UploadURL)
                List.Remove(UploadURL)
                If List.Count() = 0 Then
                    Log("No server available. Fallback to https://upload.vendor.example/")
                    UploadURL = "https://upload.vendor.example/"
                    Exit While
                End If
                UploadURL = List(randomizer.Next(0, List.Count))
            End While
        Catch ex As Exception
            Log(ex.Message)
        End Try
        Return UploadURL
    End Function
    ' End of Get URL for uploading

    ' Master data button
    Private Sub ButtonMasterData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMasterData.Click
        ' Runs CheckMasterData on a fresh read of the XML before the dialog opens.
        MasterData.CheckMasterData(MasterData.ReadXML())
        MasterData.ShowDialog()
    End Sub
    ' End of MasterData Button

    ' Log sub
    Public Sub Log(ByRef message As Object)
        ' Appends to the log file in the application folder with a UTC timestamp. Every exception
        ' is swallowed, so logging never interrupts the caller.
        Dim SourceFile As Object = WorkingPath & My.Settings.LogFileName
        Dim s As StreamWriter
        Try
            s = New StreamWriter(SourceFile, True)
            Dim timeString As String
            timeString = Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss")
            s.WriteLine(timeString & ": " & message)
            s.Close()
        Catch ex As Exception

        End Try
    End Sub
    ' End of Log sub

    ' Order selection button
    Private Sub ButtonFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFolder.Click

        ' Starts the picker in the parent folder remembered from the last selection.
        Dim FolderParent As Object = MasterData.GetOrderDirectoryParent()

        ' Uses the Windows API Code Pack folder picker when supported, where cancelling leaves the
        ' handler. In the fallback dialog, cancelling keeps FolderToZip unchanged, and the checks
        ' below run again on the previous folder.
        If (CommonFileDialog.IsPlatformSupported) Then
            Dim dialog As New Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog
            dialog.IsFolderPicker = True
            dialog.InitialDirectory = FolderParent
            If dialog.ShowDialog() = CommonFileDialogResult.Ok Then
                FolderToZip = dialog.FileAsShellObject.ParsingName
            Else
                Exit Sub
            End If
        Else
            Dim FolderDialog As New FolderBrowserDialog
            FolderDialog.RootFolder = Environment.SpecialFolder.MyComputer
            FolderDialog.SelectedPath = FolderParent
            FolderDialog.ShowNewFolderButton = False
            If FolderDialog.ShowDialog() = DialogResult.OK Then
                FolderToZip = FolderDialog.SelectedPath
            End If
        End If

        If (FolderToZip <> "" And Directory.Exists(FolderToZip)) Then

            'check if order was already send (flag file within order directory)
            If (File.Exists(FolderToZip & "\" & My.Settings.AlreadySentFlag)) Then
                ' The default button is No. Declining clears the selection and resets the
                ' controls, the overview and the status list.
                Dim ReallySendReply = MsgBox("It seems the order you selected was already sent to Torvetec!" & vbCr & vbCr & "Do you want to select it anyway?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Order already sent")
                If (ReallySendReply = MsgBoxResult.No) Then
                    FolderToZip = ""
                    OrderSelected = False
                    ButtonSend.Enabled = False
                    CheckBoxTerms.Checked = False
                    CheckBoxTerms.Enabled = False
                    WebBrowserOrderOverview.Navigate("about:blank")
                    ListBoxStatus.Items.Clear()
                    Exit Sub
                End If
            End If

            ' The terms box is enabled before LoadOrderOverview, which unchecks and disables it
            ' again if CheckForErrors finds any problem.
            CheckBoxTerms.Enabled = True
            OrderSelected = True
            LoadOrderOverview()

            Try
                ' The parent folder is saved as the next start location. A drive root has no
                ' parent, so the resulting exception saves the folder itself instead.
                Dim folderpath As DirectoryInfo = Directory.GetParent(FolderToZip)
                MasterData.SetOrderDirectoryParent(folderpath.FullName)
            Catch ex As Exception
                MasterData.SetOrderDirectoryParent(FolderToZip)
            End Try
        End If
    End Sub
    ' End of Order selection button

    ' Send button
    Private Sub ButtonSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSend.Click
        ' MasterData.xml must exist because CompressFolder always packs it into the zip.
        If (FolderToZip <> "" And File.Exists(WorkingPath & "MasterData.xml")) Then

            'check if order was already send (flag file within order directory)
            If (File.Exists(FolderToZip & "\" & My.Settings.AlreadySentFlag)) Then
                Dim ReallySendReply = MsgBox("It seems the order you selected was already sent to Torvetec!" & vbCr & vbCr & "Do you want to send it anyway?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Order already sent")
                If (ReallySendReply = MsgBoxResult.No) Then
                    'Do not send order!
                    Exit Sub
                End If
            End If

            ' These disabled states, together with a non-empty FolderToZip, are what
            ' Form1_FormClosing uses to detect an upload in progress.
            ButtonSend.Enabled = False
            CheckBoxTerms.Enabled = False
            ButtonCancel.Enabled = True
            ButtonFolder.Enabled = False
            ButtonMasterData.Enabled = False
            ListBoxStatus.Items.Clear()

            'Create temp folder where zip files can be stored
            Dim TempFolder As String = Path.GetTempPath() & "torvetec-" & Guid.NewGuid().ToString()
            If Not System.IO.Directory.Exists(TempFolder) Then
                System.IO.Directory.CreateDirectory(TempFolder)
            End If

            ' The zip name is built from the last segment of the folder path only.
            Dim ZipFileString As String = TempFolder & "\" & GetZipFileName(Path.GetFileName(FolderToZip))
            BackgroundWorker1.RunWorkerAsync(ZipFileString)
            ' Waits on the UI thread while pumping messages, so ProgressChanged and
            ' RunWorkerCompleted still run. The temp folder is deleted only after the worker has
            ' finished with the zip.
            While BackgroundWorker1.IsBusy
                Application.DoEvents()
            End While
            If System.IO.Directory.Exists(TempFolder) Then
                System.IO.Directory.Delete(TempFolder, True)
            End If
        Else
            Log("No folder to upload selected!")
            MsgBox("Please select the folder containing the project you want to send to Torvetec first.", MsgBoxStyle.Critical)
        End If

    End Sub

    ' Background worker (running in the background)
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The zip path passed by ButtonSend_Click; CompressFolder and UploadFile both use it.
        Dim ZipFileString As Object = e.Argument

        ' Zip default codepage 850. Our default codepage has to be 850 too!
        ZipConstants.DefaultCodePage = 850

        ' A progress value of -1 with text updates only the status list; ProgressChanged leaves
        ' the bar alone for negative values.
        BackgroundWorker1.ReportProgress(-1, "Compressing order...")
        Log("Compressing order...")
        CompressFolder(FolderToZip, ZipFileString)
        ' A cancel during compression stops here, before any upload starts.
        If BackgroundWorker1.CancellationPending Then
            Return
        End If
        BackgroundWorker1.ReportProgress(-1, "Compression finished")
        ' Add log message
        Log("Compression finished")

        BackgroundWorker1.ReportProgress(-1, "Uploading order...")
        ' Add log message
        Log("Uploading order...")
        UploadFile(ZipFileString)
    End Sub
    ' End of Background worker (running in the background)

    'Update listbox status with thread lock
    Public Delegate Sub AddListBoxStatusItemCallback(ByVal [text] As String)
    ''' <summary>
    ''' Prefixes the UTC time and scrolls to the newest line. From a worker thread, it re-invokes
    ''' itself on the UI thread through the delegate.
    ''' </summary>
    Private Sub AddListBoxStatusItem(ByVal Text As String)

        Dim currentText As String = Format(DateTime.UtcNow, "HH:mm:ss")

        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.ListBoxStatus.InvokeRequired Then
            Dim d As New AddListBoxStatusItemCallback(AddressOf AddListBoxStatusItem)
            Me.Invoke(d, New Object() {Text})
        Else
            Me.ListBoxStatus.Items.Add(currentText & " " & Text)
            Me.ListBoxStatus.TopIndex = Me.ListBoxStatus.Items.Count - 1
        End If

    End Sub
    'End of Update listbox status with thread lock

    ' Background worker progress changed (thread changes)
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Negative values carry only status text. The taskbar always uses 100 as its maximum,
        ' while the bar uses its own Maximum.
        If (e.ProgressPercentage >= 0) Then
            ProgressBar1.Value = e.ProgressPercentage
            If (TaskbarManager.IsPlatformSupported) Then
                TaskbarManager.Instance.SetProgressValue(e.ProgressPercentage, 100)
            End If
        End If
        ' Only UploadFile reports ProgressBar1.Maximum, and only after a successful response. That
        ' value triggers the success box and clears FolderToZip, and LoadOrderOverview then shows
        ' the procedure page again.
        If (e.ProgressPercentage = ProgressBar1.Maximum) Then
            AddListBoxStatusItem("Upload finished")
            MsgBox("Upload to Torvetec successful.", MsgBoxStyle.Information)
            ' Add log message
            Log("Upload successful")

            FolderToZip = ""
            ProgressBar1.Value = ProgressBar1.Minimum
            If (TaskbarManager.IsPlatformSupported) Then
                TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
            End If
            ButtonSend.Enabled = False
            CheckBoxTerms.Checked = False
            CheckBoxTerms.Enabled = False
            ButtonCancel.Enabled = False
            ButtonFolder.Enabled = True
            ButtonMasterData.Enabled = True

            LoadOrderOverview()

            ListBoxStatus.Items.Clear()
        End If
        ' Status text from ReportProgress is shown for every progress value, including the success
        ' value.
        If (e.UserState IsNot Nothing) Then
            AddListBoxStatusItem(e.UserState)
        End If
    End Sub
    ' End of Background worker progress changed (thread changes)

    ' Background worker complete (end)
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' After success, FolderToZip is empty and sending stays off. After a cancel or error, Send
        ' returns only if the terms box is still checked. The wait cursor set by the cancel button
        ' is reset here.
        ProgressBar1.Value = ProgressBar1.Minimum
        If (FolderToZip = "") Then
            ButtonSend.Enabled = False
            CheckBoxTerms.Checked = False
            CheckBoxTerms.Enabled = False
        Else
            If (CheckBoxTerms.Checked) Then
                CheckBoxTerms.Enabled = True
                ButtonSend.Enabled = True
            End If
        End If
        ButtonCancel.Enabled = False
        ButtonFolder.Enabled = True
        ButtonMasterData.Enabled = True
        DeleteTorvetecTempFolders()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ' End of Background worker complete (end)


    ' Form closing action with question
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' An upload counts as running when Send, folder selection and the terms box are all
        ' disabled while FolderToZip is non-empty.
        If ((ButtonSend.Enabled = False) And (ButtonFolder.Enabled = False) And (CheckBoxTerms.Enabled = False) And (FolderToZip <> "")) Then
            ' Ask the user if they really want to close...
            Dim reply As MsgBoxResult
            reply = MsgBox("Do you really want to cancel the upload?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
            If reply = MsgBoxResult.Yes Then
                ' Add log message
                Log("### Upload canceled, Uploader terminated ###")
                ' CancelAsync only sets the flag, and Environment.Exit ends the process at once
                ' without waiting for the worker.
                BackgroundWorker1.CancelAsync()
                DeleteTorvetecTempFolders()
                Environment.Exit(0)
            Else
                ' Do nothing instead of closing
                e.Cancel = True
            End If
        Else
            ' Add log message
            Log("### Uploader terminated ###")
            DeleteTorvetecTempFolders()
            Environment.Exit(0)
        End If
    End Sub
    ' End of Form closing action

    ' Cancel button
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Dim reply As MsgBoxResult
        reply = MsgBox("Do you really want to cancel the upload?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If reply = MsgBoxResult.Yes Then
            ' Add log message
            Log("### Upload canceled ###")
            ' The worker polls this flag after each zipped file, after compression, and after each
            ' 1 KB upload slice. The wait cursor stays until RunWorkerCompleted resets it.
            BackgroundWorker1.CancelAsync()
            ButtonCancel.Enabled = False
            Me.Cursor = Cursors.WaitCursor
        End If
    End Sub
    ' End of Cancel button

    ' Links
    Private Sub LinkLabelCustomerService_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelCustomerService.LinkClicked
        OpenInBrowser("https://www.vendor.example/connectivity.html")
    End Sub

    Private Sub LinkLabelTerms_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelTerms.LinkClicked
        OpenInBrowser("https://www.vendor.example/en/dental-professionals/legal-notice.html")
    End Sub

    ' Hands an address to the system's browser; under Mono a shell start of an address does not reach xdg-open
    Public Shared Sub OpenInBrowser(ByVal URL As String)
        If (Environment.OSVersion.Platform = PlatformID.Unix) Then
            System.Diagnostics.Process.Start("xdg-open", URL)
        Else
            System.Diagnostics.Process.Start(URL)
        End If
    End Sub
    ' End of Links

    Private Sub CheckBoxTerms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTerms.CheckedChanged
        ' Send is enabled exactly while the box is checked. This also fires when code changes
        ' Checked, as LoadOrderOverview and the worker handlers do.
        If (CheckBoxTerms.Checked) Then
            ButtonSend.Enabled = True
        Else
            ButtonSend.Enabled = False
        End If
    End Sub


End Class
