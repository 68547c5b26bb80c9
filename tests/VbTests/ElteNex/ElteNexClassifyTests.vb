Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 061 ElteNex's 构件分类 (AZCptSort, no licence check). Its window AZClassificationSortShow3DFrm holds the host's
''' WPF preview (an ElementHost of WindowsFormsIntegration, which Mono lacks), so neither the window nor the command
''' that names it loads here. The test runs what the command and the window do before it is shown: the project's
''' set-up, then the window's InitData — the model's component types (MateClassification.GetAllElement and
''' GetAZAllElementTypeId) matched against the configuration's keywords (GetElemInfoById), the rows it lists.
''' </summary>
<TestFixture>
Public Class ElteNexClassifyTests
    <Test>
    Public Sub ComponentTypesAreMatchedToTheirClassByTheConfiguredKeywords()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim config = ElteNexWindows.Config()
        config.<ClassificationKeyConvert>.Single().Add(
            <Key Name="喷头" GroupName="喷淋" KeyWord="ZSTX" OrderId="1" Speciality="给排水"/>)
        AzProjects.WriteConfig(config)
        ' a sprinkler type whose name holds the keyword, a fan type that none matches; the pipe has no type
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Family id="20" name="喷头" category="OST_Sprinklers"><Symbol id="21" name="ZSTX-68"/></Family>
                                           <Family id="30" name="风机" category="OST_MechanicalEquipment"><Symbol id="31" name="FJ-1"/></Family>
                                           <FamilyInstance id="22" symbol="21" level="2" at="0,0,3000"/>
                                           <FamilyInstance id="23" symbol="21" level="2" at="3000,0,3000"/>
                                           <FamilyInstance id="32" symbol="31" level="2" at="0,3000,3000"/>
                                           <Pipe id="10" level="2" from="0,0,1000" to="6000,0,1000" diameter="100"/>
                                       </Model>, "Classify")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, "", "", Nothing, Nothing), [Is].True)

        Dim match As New ElteNex.MateClassification(doc, CommInit.AzXmlConfig3D.CptTypeMatchKeyList)
        Dim byType = match.GetAllElement()
        Assert.That(byType.ToDictionary(Function(kv) kv.Key.IntegerValue, Function(kv) kv.Value.Select(Function(e) e.Id.IntegerValue).ToArray()),
                    [Is].EqualTo(New Dictionary(Of Integer, Integer()) From {{21, {22, 23}}, {31, {32}}}))
        Dim rows = match.GetAZAllElementTypeId(byType.Keys.ToList()).Select(Function(id) match.GetElemInfoById(id)).
            Select(Function(r) r.ElemId.IntegerValue & " " & r.ElemName & " " & r.SpecialityName & "/" & r.TypeName).ToList()
        Assert.That(rows, [Is].EquivalentTo({"21 ZSTX-68 给排水/喷头", "31 FJ-1 /非安装专业"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub KeywordsJoinedBySemicolonNeedAllPartsBarEitherSideAndTheLowestOrderWins()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim config = ElteNexWindows.Config()
        config.<ClassificationKeyConvert>.Single().Add(
            <Key Name="喷头" GroupName="喷淋" KeyWord="ZSTX" OrderId="2" Speciality="给排水"/>,
            <Key Name="侧喷头" GroupName="喷淋" KeyWord="ZSTX;侧" OrderId="1" Speciality="给排水"/>,
            <Key Name="闸阀" GroupName="阀门" KeyWord="阀;DN" OrderId="3" Speciality="给排水"/>,
            <Key Name="风机" GroupName="设备" KeyWord="FJ|风机;吊" OrderId="4" Speciality="暖通"/>)
        AzProjects.WriteConfig(config)
        Dim model = <Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>
        Dim names = {"ZSTX-68", "ZSTX-侧喷", "阀-DN50", "阀门", "吊装风机", "风机"}
        For i = 0 To names.Length - 1
            model.Add(<Family id=<%= 20 + 10 * i %> name="族" category="OST_MechanicalEquipment"><Symbol id=<%= 21 + 10 * i %> name=<%= names(i) %>/></Family>,
                      <FamilyInstance id=<%= 22 + 10 * i %> symbol=<%= 21 + 10 * i %> level="2" at="0,0,0"/>)
        Next
        Dim doc = AzProjects.OpenModel(model, "Keywords")
        Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), "", "", Nothing, Nothing), [Is].True)

        Dim match As New ElteNex.MateClassification(doc, CommInit.AzXmlConfig3D.CptTypeMatchKeyList)
        Dim classes = match.GetAZAllElementTypeId(match.GetAllElement().Keys.ToList()).Select(Function(id) match.GetElemInfoById(id)).
            ToDictionary(Function(r) r.ElemName, Function(r) r.SpecialityName & "/" & r.TypeName)
        Assert.That(classes, [Is].EquivalentTo(New Dictionary(Of String, String) From {
            {"ZSTX-68", "给排水/喷头"}, {"ZSTX-侧喷", "给排水/侧喷头"}, {"阀-DN50", "给排水/闸阀"}, {"阀门", "/非安装专业"},
            {"吊装风机", "暖通/风机"}, {"风机", "/非安装专业"}}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>The classification rules window (分类规则, ClassificationRulesFrm): a keyword edited there and then
    ''' cancelled leaves the configuration's keywords as they were.</summary>
    <Test>
    Public Sub AKeywordEditedInTheRulesWindowIsDroppedOnCancel()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim config = ElteNexWindows.Config()
        config.<ClassificationKeyConvert>.Single().Add(<Key Name="管道" KeyWord="GD" OrderId="1" Speciality="给排水"/>)
        AzProjects.WriteConfig(config)
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "RulesCancel")
        Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), "", "", Nothing, Nothing), [Is].True)

        Dim edited As String = Nothing
        Using frm As New ElteNex.ClassificationRulesFrm(), box As New MessageBoxWatcher()
            frm.Show()
            Dim grid = CType(frm.Controls.Find("gcCpt", True).Single(), DevExpress.XtraGrid.GridControl)
            Dim view = CType(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            view.FocusedRowHandle = 0
            Dim answer = ElteNexWindows.Answer(Of ElteNex.KeyWordFrm)(
                Sub(dlg)
                    dlg.Controls.Find("rtxtKeyWord", True).Single().Text = "GD;钢"
                    CType(dlg.Controls.Find("btnSave", True).Single(), Button).PerformClick()
                End Sub)
            grid.GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
            answer.Dispose()
            edited = CStr(ElteNexWindows.Prop(view.GetRow(0), "KeyWord"))
            CType(frm.Controls.Find("btnUnOK", True).Single(), Button).PerformClick()
        End Using

        Assert.That(edited, [Is].EqualTo("GD;钢"))
        Assert.That(CommInit.AzXmlConfig3D.CptTypeMatchKeyList.Select(Function(k) k.KeyWord), [Is].EqualTo({"GD"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub ATypeOfAKnownClassTakesTheDisciplineOfTheRuleItsNameMatches()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim config = ElteNexWindows.Config()
        config.<ClassificationKeyConvert>.Single().Add(
            <Key Name="喷头" GroupName="风口" KeyWord="FK" OrderId="1" Speciality="暖通"/>,
            <Key Name="喷头" GroupName="喷淋" KeyWord="ZSTX" OrderId="2" Speciality="给排水"/>)
        AzProjects.WriteConfig(config)
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Family id="20" name="喷头" category="OST_Sprinklers"><Symbol id="21" name="ZSTX-68"/></Family>
                                       </Model>, "KnownClass")
        Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), "", "", Nothing, Nothing), [Is].True)
        ' the type is stored as of the class 喷头, its discipline not yet
        Using t As New Transaction(doc, "classify")
            t.Start()
            Dim sprinkler = doc.GetElement(New ElementId(21))
            Assert.That(CommInit.PropertyOperate.AddProperty(sprinkler, "管道"), [Is].True)
            CommInit.PropertyOperate.SetPropertyValue(sprinkler, "构件类型", "喷头")
            CommInit.PropertyOperate.SetPropertyValue(sprinkler, "专业", "")
            t.Commit()
        End Using

        Dim row = New ElteNex.MateClassification(doc, CommInit.AzXmlConfig3D.CptTypeMatchKeyList).GetElemInfoById(New ElementId(21))
        Assert.That(row.SpecialityName & "/" & row.GroupName & "/" & row.TypeName, [Is].EqualTo("给排水/喷淋/喷头"))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
