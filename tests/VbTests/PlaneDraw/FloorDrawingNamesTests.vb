Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's DrawFloorsStteingClass (图名定义; not in the ribbon's TabConfiguration.xml): per kind of plan drawing,
''' the floors checked in the window get one drawing name, stored on the floors' levels; a run of consecutive floors is
''' written as a range in Chinese numerals, and a beam plan is named after the floor above.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorDrawingNamesTests
    Private Shared ReadOnly Kinds As String() = {"柱墙图", "梁图", "板图", "门窗图", "独立基础图", "基础梁图", "底板图"}

    <Test>
    Public Sub CheckedFloors_GetTheBeamPlanNameOfTheFloorsAbove()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <Level id="12" name="F2" elevation="3000"/>
                           <Level id="13" name="F3" elevation="6000"/>
                           <Level id="14" name="RF" elevation="9000"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim levels = Enumerable.Range(11, 4).Select(Function(i) doc.GetElement(New ElementId(i))).ToList()
        Change(doc, Sub()
                        For i As Integer = 0 To levels.Count - 1
                            RevitDBOClass.AddProperty(levels(i), RevitDBOClass.GetEntity("楼层属性", doc))
                            RevitDBOClass.SetPropertyValue(levels(i), "楼层编号", (i + 1).ToString(), doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Using window As New ModalFormDriver(Of DrawFloorsStteingFrm)(
            Sub(form)
                Dim tabs = CType(form.Controls.Find("TabControl1", True).Single(), TabControl)
                tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().Single(Function(t) CStr(t.Tag) = "梁图")
                CType(form.Controls.Find("BtnAll", True).Single(), Button).PerformClick()
                CType(form.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
            End Sub)
            Assert.That(New DrawFloorsStteingClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(window.Seen, [Is].True)
            If window.Failure IsNot Nothing Then Throw window.Failure
        End Using

        ' the top level is the roof: it is offered no name, and what it held is cleared
        Assert.That(levels.Select(Function(l) RevitDBOClass.GetPropertyValue(l, "梁图", doc)),
                    [Is].EqualTo({"二层～四层梁配筋平面图", "二层～四层梁配筋平面图", "二层～四层梁配筋平面图", ""}))
        Assert.That(levels.Select(Function(l) RevitDBOClass.GetPropertyValue(l, "柱墙图", doc)), [Is].All.EqualTo(""))
    End Sub

    <Test>
    Public Sub SingleFloorZero_GetsTheBeamPlanNameOfFloorOne()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F0" elevation="0"/>
                           <Level id="12" name="RF" elevation="3000"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim levels = {doc.GetElement(New ElementId(11)), doc.GetElement(New ElementId(12))}
        Change(doc, Sub()
                        For i As Integer = 0 To 1
                            RevitDBOClass.AddProperty(levels(i), RevitDBOClass.GetEntity("楼层属性", doc))
                            RevitDBOClass.SetPropertyValue(levels(i), "楼层编号", i.ToString(), doc)
                        Next
                    End Sub)
        Using window As New ModalFormDriver(Of DrawFloorsStteingFrm)(
            Sub(form)
                Dim tabs = CType(form.Controls.Find("TabControl1", True).Single(), TabControl)
                tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().Single(Function(t) CStr(t.Tag) = "梁图")
                CType(form.Controls.Find("BtnAll", True).Single(), Button).PerformClick()
                CType(form.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
            End Sub)
            Call New DrawFloorsStteingClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet())
            If window.Failure IsNot Nothing Then Throw window.Failure
        End Using

        ' the one floor, number 0, is named after floor 1 above it, which is no basement
        Assert.That(RevitDBOClass.GetPropertyValue(levels(0), "梁图", doc), [Is].EqualTo("一层梁配筋平面图"))
    End Sub

    <Test>
    Public Sub FillAll_GivesEachUncheckedFloorARowOfItsOwn()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <Level id="12" name="F2" elevation="3000"/>
                           <Level id="13" name="F3" elevation="6000"/>
                           <Level id="14" name="RF" elevation="9000"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim levels = Enumerable.Range(11, 4).Select(Function(i) doc.GetElement(New ElementId(i))).ToList()
        Change(doc, Sub()
                        For i As Integer = 0 To levels.Count - 1
                            RevitDBOClass.AddProperty(levels(i), RevitDBOClass.GetEntity("楼层属性", doc))
                            RevitDBOClass.SetPropertyValue(levels(i), "楼层编号", (i + 1).ToString(), doc)
                        Next
                    End Sub)
        Using window As New ModalFormDriver(Of DrawFloorsStteingFrm)(
            Sub(form)
                Dim tabs = CType(form.Controls.Find("TabControl1", True).Single(), TabControl)
                tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().Single(Function(t) CStr(t.Tag) = "柱墙图")
                Dim tree = CType(form.Controls.Find("TreeList1", True).Single(), DevExpress.XtraTreeList.TreeList)
                ' the user ticks floor 1, then fills all: floors 2 and 3 each get a row
                GetType(DevExpress.XtraTreeList.TreeList).GetMethod("ToggleCheckByUser", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tree, {tree.Nodes(0).Nodes(0)})
                CType(form.Controls.Find("CreateAllFLoor", True).Single(), Button).PerformClick()
                CType(form.Controls.Find("BtnOk", True).Single(), Button).PerformClick()
            End Sub)
            Call New DrawFloorsStteingClass().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", New ElementSet())
            If window.Failure IsNot Nothing Then Throw window.Failure
        End Using

        Assert.That(levels.Take(3).Select(Function(l) RevitDBOClass.GetPropertyValue(l, "柱墙图", doc)),
                    [Is].EqualTo({"一层柱、墙平面施工图", "二层柱、墙平面施工图", "三层柱、墙平面施工图"}))
    End Sub
End Class
