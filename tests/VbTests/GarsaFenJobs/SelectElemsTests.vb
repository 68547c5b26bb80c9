Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 构件选择 (SelectElemsEx; no licence check; 构件选择(家装), SelectElemsExJZ, opens the same window): in its window
''' (SelectElemsForm), filtered by class on the ticked storeys (刷新过滤结果), the types found are listed under their class;
''' with one type ticked, 选中构件 selects that type's components on those storeys through the window's event
''' (SelectElemsFormEx).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SelectElemsTests
    <Test>
    Public Sub SelectElems_TheComponentsOfTheTickedTypeOnTheTickedStoreysAreSelected()
        ' a host that names categories in Chinese, as the shipped classes (PropertyConfig\属性反写.xml) name them
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <WallType id="8" name="300" width="300"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="8" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
                <Wall id="9" type="4" baseLevel="3" baseOffset="0" height="3000"><Line from="0,0,3000" to="4000,0,3000"/></Wall>
            </Model>, "2019", Autodesk.Revit.ApplicationServices.LanguageType.Chinese_Simplified)
        Dim wallCategory As String = doc.GetElement(New ElementId(5)).Category.Name
        Assert.That(wallCategory, [Is].EqualTo("墙"))
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)

        Assert.That(New SelectElemsEx().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of SelectElemsForm)().Single()
        Try
            Using boxes As New MessageBoxWatcher()
                ' by storey: F1 only
                CType(form.Controls.Find("RadioButton2", True).Single(), RadioButton).Checked = True
                form.CheckedListBox1.SetItemChecked(1, False)
                form.Button3.PerformClick()
                Dim walls = form.TreeView1.Nodes(0).Nodes(wallCategory)
                Assert.That(walls.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text), [Is].EquivalentTo({"200", "300"}))
                form.TreeView1.Nodes(0).Checked = False
                walls.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "200").Checked = True
                form.Button7.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Assert.That(ui.ActiveUIDocument.Selection.GetElementIds().Select(Function(id) id.IntegerValue).Distinct(), [Is].EquivalentTo({5, 6}))
    End Sub

    ''' <summary>构件选择(家装) (SelectElemsExJZ) opens the same window, set to filter by family name, as 构件选择 does.</summary>
    <Test>
    Public Sub SelectElemsJZ_OpensTheWindowFilteringByFamilyName()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Assert.That(New SelectElemsExJZ().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of SelectElemsForm)().Single()
        Try
            Assert.That(form.ComboBox1.SelectedItem, [Is].EqualTo("族名称"))
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub
End Class
