Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData

''' <summary>
''' 061 ElteNex, the installation systems (command SpecialtySystemOperation, window SpecialtySystemOperationFrm): the
''' plumbing tab's bulk editing (BulkEditingPlumbingFrm) offers the specialities of 水暖工程 and, for the one chosen,
''' its system types, and gives the selected circuits what was chosen.
''' </summary>
<TestFixture>
Public Class ElteNexSystemTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
    End Sub

    Private Shared Function Find(Of T As Control)(root As Control) As T
        Return root.Controls.Cast(Of Control)().Select(Function(c) If(TypeOf c Is T, CType(c, T), Find(Of T)(c))).FirstOrDefault(Function(c) c IsNot Nothing)
    End Function

    Private Shared Function Named(Of T As Control)(root As Control, name As String) As T
        Return CType(root.Controls.Find(name, True).Single(), T)
    End Function

    <Test>
    Public Sub BulkEditingGivesTheSelectedCircuitsTheChosenSpecialityAndSystem()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Systems")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))

        Dim specialities As List(Of Object) = Nothing
        Dim systems As List(Of Object) = Nothing
        Dim circuit As PlumbingProjectSystem
        Using host = ElteNexWindows.HostWindow(), box As New MessageBoxWatcher()
            Assert.That(New ElteNex.SpecialtySystemOperation().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.SpecialtySystemOperationFrm)().Single()
            Dim tabs = Named(Of TabControl)(frm, "tagContSet")
            tabs.SelectedTab = Named(Of TabPage)(frm, "tabPagPlumbing")
            Dim plum = Find(Of ElteNex.PlumbingSystemEdit)(tabs.SelectedTab)
            Dim group As New AzSystemBase(plum.SystemManager, "给排水系统", 0)
            plum.SystemManager.AddChildData(group)
            plum.RefreshTreeSystem()
            Named(Of RaldaZa.AzCommon3D.SystemListControl)(plum, "treeSystem").ActiveSystem = group
            Named(Of DevExpress.XtraEditors.SimpleButton)(plum, "btnAdd").PerformClick()
            Dim view = CType(Named(Of DevExpress.XtraGrid.GridControl)(plum, "gcSystem").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            view.FocusedRowHandle = 0
            view.SelectRow(0)
            circuit = CType(view.GetRow(0), PlumbingProjectSystem)

            Dim bulk = ElteNexWindows.Answer(Of ElteNex.BulkEditingPlumbingFrm)(
                Sub(dlg)
                    Dim speciality = Named(Of DevExpress.XtraEditors.ComboBoxEdit)(dlg, "cmboxSpecialityType")
                    specialities = speciality.Properties.Items.Cast(Of Object)().ToList()
                    speciality.SelectedItem = AzSpecialityType.给排水
                    systems = Named(Of DevExpress.XtraEditors.ComboBoxEdit)(dlg, "cmboxSystemType").Properties.Items.Cast(Of Object)().ToList()
                    Named(Of DevExpress.XtraEditors.ComboBoxEdit)(dlg, "cmboxMaterial").Text = "镀锌钢管"
                    Named(Of DevExpress.XtraEditors.ComboBoxEdit)(dlg, "cmboxConnect").Text = "螺纹连接"
                    Named(Of DevExpress.XtraEditors.SimpleButton)(dlg, "sbtnConfirm").PerformClick()
                End Sub)
            Named(Of DevExpress.XtraEditors.SimpleButton)(plum, "sbtnBulkEditing").PerformClick()
            bulk.Dispose()
            frm.Close()
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Assert.That(specialities, [Is].EquivalentTo({AzSpecialityType.采暖, AzSpecialityType.燃气, AzSpecialityType.消防, AzSpecialityType.给排水}))
        Assert.That(systems, [Is].EqualTo(ComponentMethod.GetSystemTypes(AzSpecialityType.给排水)))
        Assert.That(circuit, [Is].Not.Null, "no circuit was added")
        Assert.That(circuit.SpecialityType, [Is].EqualTo(AzSpecialityType.给排水))
        Assert.That(circuit.SystemType, [Is].EqualTo(systems.First()))
        Assert.That(circuit.Material, [Is].EqualTo("镀锌钢管"))
        Assert.That(circuit.JunctionType, [Is].EqualTo("螺纹连接"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>A system tree whose focus is emptied (as a cleared list leaves it) has no active system.</summary>
    <Test>
    Public Sub EmptiedFocusLeavesNoActiveSystem()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "NoFocus")
        Using host = ElteNexWindows.HostWindow(), box As New MessageBoxWatcher()
            Assert.That(New ElteNex.SpecialtySystemOperation().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.SpecialtySystemOperationFrm)().Single()
            Named(Of TabControl)(frm, "tagContSet").SelectedTab = Named(Of TabPage)(frm, "tabPagPlumbing")
            Dim plum = Find(Of ElteNex.PlumbingSystemEdit)(Named(Of TabPage)(frm, "tabPagPlumbing"))
            Dim tree = Named(Of RaldaZa.AzCommon3D.SystemListControl)(plum, "treeSystem")
            Dim group As New AzSystemBase(plum.SystemManager, "给排水系统", 0)
            plum.SystemManager.AddChildData(group)
            plum.RefreshTreeSystem()
            tree.ActiveSystem = group
            Named(Of DevExpress.XtraTreeList.TreeList)(tree, "tlSystemList").FocusedNode = Nothing
            Assert.That(tree.ActiveSystem, [Is].Null)
            frm.Close()
        End Using
        CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>Picking the model's systems (PickRevitSystem): a Revit system's classification and type name give its
    ''' speciality and system type; the speciality gives the category that decides which tree it joins.</summary>
    <Test>
    Public Sub ARevitSystemIsGivenItsSpecialityAndSystemType()
        Dim rows = {New ElteNex.PipeSystemModel("给水", "P住宅生活给水系统"), New ElteNex.PipeSystemModel("排水", "W污水"),
                    New ElteNex.PipeSystemModel("自动喷水系统", "ZP"), New ElteNex.PipeSystemModel("其他", "WetPSP 1"),
                    New ElteNex.PipeSystemModel("其他", "Y雨水系统"), New ElteNex.PipeSystemModel("其他", "无名")}
        Assert.That(rows.Select(Function(r) r.SpecialityType), [Is].EqualTo({AzSpecialityType.给排水, AzSpecialityType.给排水,
                    AzSpecialityType.消防, AzSpecialityType.消防, AzSpecialityType.给排水, AzSpecialityType.给排水}))
        Assert.That(rows.Select(Function(r) r.SystemType), [Is].EqualTo({AzSystemType.给水, AzSystemType.污水,
                    AzSystemType.喷淋, AzSystemType.消防, AzSystemType.雨水, AzSystemType.未定义}))
        Assert.That(rows.Select(Function(r) r.SpecialityCategory).Distinct(), [Is].EqualTo({AzSpecialityCategory.水暖工程}))
    End Sub
    ''' <summary>Clearing a system's circuits (command SpecialtySystemClear, window SpecialtySystemClearFrm): the elements of the
    ''' discipline whose remark names the chosen circuit lose their circuit number and remark; the others keep theirs.</summary>
    <Test>
    Public Sub ClearingACircuitClearsOnlyItsElements()
        Dim config = ElteNexWindows.Config()
        For Each name In {"回路编号", "备注"}
            config.<Root>.<Params>.Single().Add(<Param Name=<%= name %> Value=""/>)
        Next
        AzProjects.UseShippedFiles()
        AzProjects.WriteConfig(config)
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Pipe id="10" level="2" from="0,0,3000" to="6000,0,3000" diameter="100"/>
                                           <Pipe id="11" level="2" from="0,1000,3000" to="6000,1000,3000" diameter="100"/>
                                       </Model>, "ClearLoop")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        CommInit.InitProperty(doc)
        Dim manager = CommInit.ProjectDocment3DManager.PlumSystemManager
        Dim group As New AzSystemBase(manager, "给排水系统", 0)
        manager.AddChildData(group)
        Dim circuit As New PlumbingProjectSystem(manager, "J1", 0) With {.SpecialityType = AzSpecialityType.给排水}
        group.AddChildData(circuit, True)
        Using t As New Transaction(doc, "classify")
            t.Start()
            For Each pair In {({10, circuit.ID}), ({11, circuit.ID + 1})}
                Dim pipe = doc.GetElement(New ElementId(pair(0)))
                Assert.That(CommInit.PropertyOperate.AddProperty(pipe, "管道"), [Is].True)
                CommInit.PropertyOperate.SetPropertyValue(pipe, "构件类型", "给排水")
                CommInit.PropertyOperate.SetPropertyValue(pipe, "回路编号", "AZ" & pair(1))
                CommInit.PropertyOperate.SetPropertyValue(pipe, "备注", CStr(pair(1)))
            Next
            t.Commit()
        End Using

        Using host = ElteNexWindows.HostWindow(), box As New MessageBoxWatcher()
            Assert.That(New ElteNex.SpecialtySystemClear().Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of ElteNex.SpecialtySystemClearFrm)().Single()
            frm.tcSystemLoop.SelectedIndex = 1
            frm.tvPlumbing.RefreshSystemView()
            frm.tvPlumbing.ActiveSystem = circuit
            frm.btnClearLoop.PerformClick()
            frm.Close()
            Assert.That(box.Texts, [Is].EqualTo({"已清除完毕！"}))
        End Using
        Dim value = Function(id As Integer, name As String) CommInit.PropertyOperate.GetPropertyValue(doc.GetElement(New ElementId(id)), name)
        Assert.That({value(10, "回路编号"), value(10, "备注")}, [Is].EqualTo({"", ""}))
        Assert.That({value(11, "回路编号"), value(11, "备注")}, [Is].EqualTo({"AZ" & (circuit.ID + 1), CStr(circuit.ID + 1)}))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
