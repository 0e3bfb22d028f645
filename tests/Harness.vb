Imports WeldaLor.My

' Drives the program's own default instances (My.Forms) on the test thread and answers its
' modal message boxes and dialogs.
Public Module Harness

    Public ReadOnly Property Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private Pending As Boolean
    Private Steps As New List(Of Func(Of Form, Boolean))
    Public Seen As New List(Of String)
    Private WithEvents Clicker As New Timer With {.Interval = 50}

    ' Closes both forms without their closing handlers and removes what the program wrote.
    Public Sub Reset(Optional keepFiles As Boolean = False)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        MyProject.Forms.Form1 = Nothing
        MyProject.Forms.MasterData = Nothing
        CommandLine()
        Clicker.Start()
        If Not keepFiles Then
            File.Delete(Here & "MasterData.xml")
            File.Delete(Here & WeldaLor.My.Settings.LogFileName)
        End If
        Steps.Clear()
        Pending = False
        Seen.Clear()
    End Sub

    ' Queues the buttons to press, in order, on the next modal windows (message boxes, dialogs).
    Public Sub Answer(ParamArray buttons As String())
        For Each b In buttons
            Steps.Add(Function(f) Press(f, b))
        Next
        Clicker.Start()
    End Sub

    ' Queues an action for the next modal window that bears this name.
    Public Sub WhenShown(name As String, action As Action(Of Form))
        Steps.Add(Function(f)
                          If f.Name <> name Then Return False
                          action(f)
                          Return True
                      End Function)
        Clicker.Start()
    End Sub

    Private Function Press(f As Form, text As String) As Boolean
        Dim button = Buttons(f).FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
        If button Is Nothing Then Return False
        Seen.Add(f.Text & ": " & MessageOf(f))
        button.PerformClick()
        Return True
    End Function

    Private Sub Clicker_Tick(sender As Object, e As EventArgs) Handles Clicker.Tick
        Dim modal = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        If modal Is Nothing OrElse Pending Then Return
        Pending = True
        Dim [step] = Steps.FirstOrDefault()
        Steps.Remove([step])
        ' Run outside the tick: a modal window opened by the step would stop this timer. A window
        ' that no step expects is noted and answered with its last button, so that no test hangs.
        modal.BeginInvoke(Sub()
                              Pending = False
                              If [step] Is Nothing OrElse Not [step](modal) Then Press(modal, Buttons(modal).Last().Text.Replace("&", ""))
                          End Sub)
    End Sub

    Private Function Buttons(c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf Buttons))
    End Function

    Private Function MessageOf(f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ' The program's command line, as My.Application.Run hands it on.
    Public Sub CommandLine(ParamArray args As String())
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            SetValue(MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(args))
    End Sub

    ' An order folder with a .dentalProject, the given .constructionInfo and these .stl files.
    Public Function MakeOrder(constructionInfo As String, ParamArray stlFiles As String()) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "orders-" & Guid.NewGuid().ToString("N"), "order")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "order.dentalProject"), "<DentalProject />")
        File.WriteAllText(Path.Combine(folder, "order.constructionInfo"), "<ConstructionInfo>" & constructionInfo & "</ConstructionInfo>")
        For Each stl In stlFiles
            File.WriteAllText(Path.Combine(folder, stl), "solid " & stl)
        Next
        Return folder
    End Function

    ' A crown on tooth 11 whose implant library fits its material.
    Public Const ValidOrder = "<ConstructionFileList><ConstructionFile><Filename>crowncad.stl</Filename><Material>TAN (Abutment)</Material>" &
        "<ToothNumbers><int>11</int></ToothNumbers></ConstructionFile></ConstructionFileList><Teeth><Tooth><Number>11</Number>" &
        "<ImplantType>None</ImplantType><ReconstructionType>Abutment</ReconstructionType><ImplantLibraryEntryDescriptor>Kit STMNTi-SC</ImplantLibraryEntryDescriptor>" &
        "<FilenameImplantGeometry>STMNTi-SC-geometry</FilenameImplantGeometry></Tooth></Teeth>"

    ' Chooses the order folder in "Select Order...": the dialog opens at the remembered folder.
    Public Sub SelectOrder(folder As String, ParamArray answers As String())
        MyProject.Forms.MasterData.SetOrderDirectoryParent(folder)
        Answer({"OK"}.Concat(answers).ToArray())
        MyProject.Forms.Form1.ButtonFolder.PerformClick()
    End Sub

    ' Runs the stand-in server of stubs/ on the settings' port, serving this folder.
    Public Function StartServer(root As String, output As List(Of String)) As Process
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & Here & "Server.exe"" --root """ & root & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler server.OutputDataReceived, Sub(s, e)
                                                  SyncLock output
                                                      If e.Data IsNot Nothing Then output.Add(e.Data)
                                                  End SyncLock
                                              End Sub
        server.BeginOutputReadLine()
        Dim waited = Stopwatch.StartNew()
        Do Until output.Count > 0 OrElse waited.ElapsedMilliseconds > 10000
            Threading.Thread.Sleep(50)
        Loop
        Return server
    End Function

    ' Valid master data as the lab types it: the control number of SAP 78 and System ID 85 is 65.
    Public Sub FillMasterData(dialog As WeldaLor.MasterData, Optional country As String = "Germany - DE")
        dialog.InputGeneralSystemLicenseNumber.Text = "85"
        dialog.InputGeneralSAPCustomerNumber.Text = "78"
        dialog.InputGeneralControllNumber.Text = "65"
        dialog.InputGeneralUserCompany.Text = "Lab One"
        dialog.InputGeneralUserStreet.Text = "Main Street"
        dialog.InputGeneralUserZipcode.Text = "8000"
        dialog.InputGeneralUserCity.Text = "Zurich"
        dialog.InputGeneralUserCountryCode.Text = country
        dialog.InputDeliveryTransfer.Checked = True
    End Sub

    ' Saves valid master data through "Master Data..." and the dialog's Save, as a user does.
    Public Sub SaveMasterData(Optional country As String = "Germany - DE")
        WhenShown("MasterData", Sub(f)
                                    FillMasterData(f, country)
                                    CType(f, WeldaLor.MasterData).ButtonSave.PerformClick()
                                End Sub)
        MyProject.Forms.Form1.ButtonMasterData.PerformClick()
    End Sub

    ' The newest order overview that the program wrote.
    Public Function Overview() As String
        Dim files = Directory.GetDirectories(Path.GetTempPath(), "torvetec-*").Select(Function(d) Path.Combine(d, "overview.html")).Where(AddressOf File.Exists)
        Return File.ReadAllText(files.OrderBy(AddressOf File.GetLastWriteTimeUtc).Last())
    End Function

End Module
