Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports ComponentFunctionLib
Imports Newtonsoft.Json
Imports RevitExtension

''' <summary>
''' 012 DorsaTo, layout check list (核查列表, command LayoutCheckReportExecute): trays, conduits and trenches
''' (installation property 构件类型) are listed as wired or not wired by the wiring kept in their property 配线信息.
''' </summary>
<TestFixture>
Public Class DorsaToCheckReportTests
    Private Shared Function Config() As XElement
        Return <AZConfig ProjectType="产品">
                   <Root>
                       <Params Name="桥架" GUID="0b1f7a52-5d0b-4c4e-8c1a-7d6f3e2a9b21" NewGuid="6a3c1c55-8d0e-4a53-9d55-2b8f0b3a7c21" Id="1" IsType="0" Speciality="电气">
                           <Param Name="构件类型" Value="桥架"/>
                           <Param Name="配线信息" Value=""/>
                       </Params>
                   </Root>
                   <Specialtys>
                       <Specialty Name="电气" OrderId="1"><Cpt Name="桥架" RuleId="1"/></Specialty>
                   </Specialtys>
                   <ClassificationKeyConvert/>
               </AZConfig>
    End Function

    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
    End Sub

    ''' <summary>Three tray pieces (14, 15, 16); 14 carries the wiring row DL1, 16 an empty wiring list.</summary>
    Private Shared Function OpenTrays() As Document
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(Config())
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Family id="9" name="托盘式桥架" category="OST_CableTray"><Symbol id="10" name="200x100"/></Family>
                                           <FamilyInstance id="14" symbol="10" level="2" at="1000,1000,3000"/>
                                           <FamilyInstance id="15" symbol="10" level="2" at="3000,1000,3000"/>
                                           <FamilyInstance id="16" symbol="10" level="2" at="5000,1000,3000"/>
                                       </Model>, "Trays")
        CommInit.InitProperty(doc)
        Dim wired = JsonConvert.SerializeObject(New List(Of ConduitLineItem) From {
            New ConduitLineItem() With {.Name = "DL1", .LineCount = 1, .LinesLength = "自动匹配", .Scale = 1.0, .WeakStrongElec = "强电", .SectionArea = 2.5}})
        Using t As New Transaction(doc, "tray properties")
            t.Start()
            For Each id In {14, 15, 16}
                Dim e = doc.GetElement(New ElementId(id))
                Assert.That(CommInit.PropertyOperate.AddProperty(e, "桥架"), [Is].True)
                CommInit.PropertyOperate.SetPropertyValue(e, "构件类型", "桥架")
            Next
            CommInit.PropertyOperate.SetPropertyValue(doc.GetElement(New ElementId(14)), "配线信息", wired)
            CommInit.PropertyOperate.SetPropertyValue(doc.GetElement(New ElementId(16)), "配线信息", "[]")
            t.Commit()
        End Using
        Return doc
    End Function

    <Test>
    Public Sub TraysAreListedAsWiredOrNotWired()
        Dim doc = OpenTrays()
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim nodes As List(Of TreeNodeItem) = Nothing
        DorsaToWiringTests.RunModeless(Of DorsaTo.LayoutCheckReportForm)(New DorsaTo.LayoutCheckReportExecute(), data,
            Sub(frm)
                Dim tree = CType(frm.Controls.Find("treeLayoutInfo", True).Single(), DevExpress.XtraTreeList.TreeList)
                nodes = CType(tree.DataSource, List(Of TreeNodeItem))
            End Sub)

        Assert.That(nodes, [Is].Not.Null, "the tree was not filled")
        Dim under = Function(parent As Integer) nodes.Where(Function(n) n.ParentID = parent).Select(Function(n) n.ID).ToList()
        Assert.That(under(-3), [Is].EqualTo({14}), "已配线桥架")
        ' an empty wiring list counts as no wiring
        Assert.That(under(-5), [Is].EqualTo({15, 16}), "未配线桥架")
        Assert.That(under(-4).Concat(under(-6)), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub

    Private Shared Function Wiring(doc As Document, id As Integer) As List(Of String)
        Dim json = CommInit.PropertyOperate.GetPropertyValue(doc.GetElement(New ElementId(id)), "配线信息")
        If String.IsNullOrEmpty(json) Then Return New List(Of String)
        Return JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(json).Select(Function(i) i.Name).ToList()
    End Function

    ''' <summary>电气配线's 桥架配线 (the wiring window): the checked row is added to the wiring of each picked
    ''' tray, after what the tray already has (覆盖 not checked); picking goes on until the user cancels.</summary>
    <Test>
    Public Sub TrayWiringAddsTheCheckedRowToThePickedTrays()
        Dim doc = OpenTrays()
        Using ts As New Transaction(doc, "rows")
            ts.Start()
            WelreMex.RvtDB.SetDataToDataStorage(New RevitDevHelper.DataStorageBLL(doc), WelreMex.DataStorageType.ConduitLinesLayout, New List(Of ConduitLineItem) From {
                New ConduitLineItem() With {.Name = "DL1", .LineCount = 1, .LinesLength = "自动匹配", .Scale = 1.0, .WeakStrongElec = "强电", .SectionArea = 2.5},
                New ConduitLineItem() With {.Name = "DL2", .LineCount = 2, .LinesLength = "自动匹配", .Scale = 1.0, .WeakStrongElec = "弱电", .SectionArea = 1.5}})
            ts.Commit()
        End Using
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim selection = data.Application.ActiveUIDocument.Selection
        ' the user picks trays 14 and 15, then cancels the next pick
        selection.SetElementIds({New ElementId(14), New ElementId(15)})
        Dim cancel As EventHandler(Of Events.DocumentChangedEventArgs) = Sub(sender, e) selection.SetElementIds(New List(Of ElementId))
        AddHandler doc.Application.DocumentChanged, cancel
        Try
            DorsaToWiringTests.RunModeless(Of DorsaTo.ConduitLinesForm)(New DorsaTo.LinesLayoutExecute(), data,
                Sub(frm)
                    Dim grid = CType(frm.Controls.Find("gdcLinesLayout", True).Single(), DevExpress.XtraGrid.GridControl)
                    Dim view = CType(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                    view.ClearSelection()
                    view.SelectRow(1)
                    DorsaToWiringTests.Click(frm, "btnExecuteLayout")
                End Sub)
        Finally
            RemoveHandler doc.Application.DocumentChanged, cancel
        End Try

        Assert.That(Wiring(doc, 14), [Is].EqualTo({"DL1", "DL2"}))
        Assert.That(Wiring(doc, 15), [Is].EqualTo({"DL2"}))
        Assert.That(Wiring(doc, 16), [Is].Empty)
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
