Imports System.Xml
Imports WeldaLor.My

<TestFixture>
Public Class SelectOrderTests

    <SetUp>
    Public Sub SetUp()
        Harness.Reset()
        ' Every test here starts with valid master data saved, because order selection needs it.
        Harness.SaveMasterData()
    End Sub

    ''' <summary>
    ''' Each tooth is a Crown with implant type None. A kit adds both the descriptor "Kit
    ''' &lt;kit&gt;" and the geometry name "&lt;kit&gt;-geometry".
    ''' </summary>
    Private Shared Function Tooth(number As Integer, Optional material As String = Nothing, Optional kit As String = Nothing, Optional file As String = Nothing, Optional parameters As String = "") As String
        Return "<Tooth><Number>" & number & "</Number><ImplantType>None</ImplantType><ReconstructionType>Crown</ReconstructionType>" &
            If(kit Is Nothing, "", "<ImplantLibraryEntryDescriptor>Kit " & kit & "</ImplantLibraryEntryDescriptor><FilenameImplantGeometry>" & kit & "-geometry</FilenameImplantGeometry>") &
            "<ParametersUsed>" & parameters & "</ParametersUsed></Tooth>"
    End Function

    ''' <summary>
    ''' One construction file that names its stl file, its material and the teeth it covers.
    ''' </summary>
    Private Shared Function Part(file As String, material As String, ParamArray teeth As Integer()) As String
        Return "<ConstructionFile><Filename>" & file & "</Filename><Material>" & material & "</Material><ToothNumbers>" &
            String.Concat(teeth.Select(Function(t) "<int>" & t & "</int>")) & "</ToothNumbers></ConstructionFile>"
    End Function

    ''' <summary>
    ''' Writes a temp order folder through MakeOrder: one .dentalProject, the .constructionInfo
    ''' built from parts and teeth, and each named stl file.
    ''' </summary>
    Private Shared Function Order(parts As String(), teeth As String(), ParamArray stlFiles As String()) As String
        Return Harness.MakeOrder("<ConstructionFileList>" & String.Concat(parts) & "</ConstructionFileList><Teeth>" & String.Concat(teeth) & "</Teeth>", stlFiles)
    End Function

    ''' <summary>
    ''' The error paragraphs of the newest overview.html, one per line. An order without errors
    ''' gives an empty string.
    ''' </summary>
    Private Shared Function Errors() As String
        Return String.Join(vbLf, Harness.Overview().Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("<p class='error'>")))
    End Function

    <Test>
    Public Sub ValidOrderShowsItsOverviewEnablesTheTermsAndRemembersTheParent()
        ' scan.stl is on disk but appears in no construction file, so the overview must not list
        ' it.
        Dim folder = Order({Part("crowncad.stl", "TAN (Abutment)", 11), Part("lowercad.stl", "CoCr (Abutment)", 36)},
                           {Tooth(36, kit:="STMNTi-RB-BLX"), Tooth(11, kit:="STMNTi-SC")}, "crowncad.stl", "lowercad.stl", "scan.stl")
        ' The remembered parent is set to the order folder itself, so the folder dialog opens
        ' there and the queued OK accepts it.
        Harness.SelectOrder(folder)

        Dim overview = Harness.Overview()
        StringAssert.DoesNotContain("Errors", overview)
        StringAssert.Contains("<td>" & folder & "</td>", overview)
        StringAssert.Contains("crowncad.stl (TAN (Abutment))", overview)
        StringAssert.Contains("lowercad.stl (CoCr (Abutment))", overview)
        StringAssert.DoesNotContain("scan.stl", overview)
        Dim upper = overview.IndexOf("11: Crown / Kit STMNTi-SC")
        Dim line = overview.IndexOf("<hr")
        Dim lower = overview.IndexOf("36: Crown / Kit STMNTi-RB-BLX")
        ' Tooth 11 must come before the divider line and tooth 36 after it, even though tooth 36
        ' was written first.
        Assert.IsTrue(upper > 0 AndAlso line > upper AndAlso lower > line, overview)
        StringAssert.Contains("<td>Lab One</td>", overview.Substring(overview.IndexOf("Delivery Address")))
        Assert.IsTrue(MyProject.Forms.Form1.CheckBoxTerms.Enabled)
        ' After a valid selection, the folder that holds the order is remembered, not the order
        ' folder itself.
        Assert.AreEqual(Path.GetDirectoryName(folder), MyProject.Forms.MasterData.GetOrderDirectoryParent())
    End Sub

    <Test>
    Public Sub UpperCaseStlNamesAreOfferedForRenamingOnce()
        Dim folder = Order({Part("Bridgecad.STL", "TAN (Abutment)", 11), Part("Lowercad.STL", "TAN (Abutment)", 36)}, {Tooth(11), Tooth(36)},
                           "Bridgecad.STL", "Lowercad.STL", "scan.stl", "model.stl")
        ' Seen records every window the Harness answers, with the folder dialog's OK first. Hence
        ' five entries for OK plus four Yes, with the rename prompts at positions 2 and 4.
        Harness.SelectOrder(folder, "Yes", "Yes", "Yes", "Yes")

        Assert.AreEqual(5, Harness.Seen.Count, String.Join(vbLf, Harness.Seen))
        StringAssert.Contains("filenames will be manipulated", Harness.Seen(2))
        StringAssert.Contains("metadata will be manipulated", Harness.Seen(4))
        For Each name In {"Bridgecad", "Lowercad"}
            Assert.IsTrue(File.Exists(Path.Combine(folder, name & ".stl")))
            Assert.IsFalse(File.Exists(Path.Combine(folder, name & ".STL")))
            ' Renaming changes both the file on disk and its Filename entry in the
            ' .constructionInfo.
            StringAssert.Contains("<Filename>" & name & ".stl</Filename>", File.ReadAllText(Path.Combine(folder, "order.constructionInfo")))
        Next
        Assert.AreEqual("", Errors())
    End Sub

    <Test>
    Public Sub MissingFilesExtraProjectsAndIncompleteMasterDataAreErrors()
        ' The valid construction info, but no stl file and a second .dentalProject beside the
        ' first.
        Dim folder = Harness.MakeOrder(Harness.ValidOrder)
        File.WriteAllText(Path.Combine(folder, "second.dentalProject"), "")
        Harness.SelectOrder(folder)

        ' The last window answered warns that the order cannot be uploaded, and the overview still
        ' lists every fault.
        StringAssert.Contains("With the current settings you cannot upload", Harness.Seen.Last())
        Dim found = Errors()
        StringAssert.Contains("Order does not contain a .stl file!", found)
        StringAssert.Contains("Order does contain more than one .dentalProject file!", found)
        StringAssert.Contains("The stl-file 'crowncad.stl' in the meta-data (.constructionInfo file) does not exist", found)
        Assert.IsFalse(MyProject.Forms.Form1.CheckBoxTerms.Enabled)

        Dim xml As New XmlDocument
        xml.Load(Harness.Here & "MasterData.xml")
        ' Blanking the delivery city in the saved file and calling LoadMasterData makes the master
        ' data incomplete without going through the dialog.
        xml.SelectSingleNode("/Order/Delivery/City").InnerText = ""
        xml.Save(Harness.Here & "MasterData.xml")
        MyProject.Forms.Form1.LoadMasterData()
        Harness.SelectOrder(Harness.MakeOrder(Harness.ValidOrder, "crowncad.stl"))
        ' The master-data error is the first error line of the overview.
        StringAssert.StartsWith("<p class='error'>Master Data not complete!", Errors())
    End Sub

    <Test>
    Public Sub ConstructionInfoChecksNameEachFaultyTooth()
        ' Tooth 21 uses an SRBB material while this parameter is 0, which should produce both the
        ' SRBB notice and the printing-setting error.
        Dim printingOff = "<Parameter><Type>MergePartsSuitableForPrinting</Type><Value>0</Value></Parameter>"
        Dim folder = Order({Part("acad.stl", "Gold", 11), Part("bcad.stl", "CoCr (Abutment)", 12), Part("ccad.stl", "TAN (Abutment)", 14),
                            Part("dcad.stl", "CoCr (Abutment)", 14), Part("ecad.stl", "coron (SRBB)", 21)},
                           {Tooth(11), Tooth(12, kit:="STMNTi-SC"), Tooth(14), Tooth(21, parameters:=printingOff)},
                           "acad.stl", "bcad.stl", "ccad.stl", "dcad.stl", "ecad.stl")
        Harness.SelectOrder(folder)

        StringAssert.Contains("You have chosen a Torvetec SRBB", Harness.Seen(1))
        Dim found = Errors()
        StringAssert.Contains("Tooth 11: Material ""Gold"" is not a valid Torvetec material.", found)
        StringAssert.Contains("Tooth 12: Implant library ""STMNTi-SC"" does not match material ""CoCr (Abutment)"" selected in ordermask.", found)
        StringAssert.Contains("Tooth 14: Abutment and crown for a single tooth cannot be sent in the same order", found)
        StringAssert.Contains("enable the optimized free-forming and 3D Printing setting", found)
        ' Exactly four error lines, one for each of teeth 11, 12, 14 and 21.
        Assert.AreEqual(4, found.Split({vbLf}, StringSplitOptions.None).Length, found)
        Assert.IsFalse(MyProject.Forms.Form1.CheckBoxTerms.Enabled)
    End Sub

    <Test>
    Public Sub ConstructionInfoThatCannotBeReadIsAnError()
        ' The construction file of tooth 11 names no material.
        Harness.SelectOrder(Harness.MakeOrder("<ConstructionFileList><ConstructionFile><Filename>crown.stl</Filename><ToothNumbers><int>11</int>" &
                                              "</ToothNumbers></ConstructionFile></ConstructionFileList><Teeth>" & Tooth(11) & "</Teeth>", "crown.stl"))

        ' Seen(1) is the first window after the folder dialog's OK.
        StringAssert.Contains("Error while parsing constructionInfo!", Harness.Seen(1))
        StringAssert.Contains("Error while parsing constructionInfo!", Errors())
        Assert.IsFalse(MyProject.Forms.Form1.CheckBoxTerms.Enabled)
    End Sub

    <Test>
    Public Sub AnOrderAlreadySentAsksFirstAndNoClearsTheSelection()
        Dim folder = Harness.MakeOrder(Harness.ValidOrder, "crowncad.stl")
        ' The presence of the flag file, named by the settings, marks the order as already sent.
        File.WriteAllText(Path.Combine(folder, Settings.AlreadySentFlag), "")
        Harness.SelectOrder(folder, "No")

        StringAssert.StartsWith("Order already sent: It seems the order you selected was already sent", Harness.Seen.Last())
        Dim main = MyProject.Forms.Form1
        Assert.IsFalse(main.CheckBoxTerms.Enabled)
        Assert.IsFalse(main.ButtonSend.Enabled)
        ' After "No" the remembered parent stays what SelectOrder set, the order folder itself,
        ' rather than the folder that holds it.
        Assert.AreEqual(folder, MyProject.Forms.MasterData.GetOrderDirectoryParent())
    End Sub

End Class
