Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 058 ChangeElemTypeFrm, the classification dialog that Prompt opens for an unclassified element: a frame wall, core
''' wall or curtain panel class offers the materials listed on the model's text note type, and the material the element
''' already holds (its class prefix joined to the material, as RefreshAllData writes it) is the one preselected.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeElemTypeFrmTests
    Private Const OldGuid As String = "d1f2e3d4-0000-0000-0000-000000000158"
    Private Const NewGuid As String = "d1f2e3d4-0000-0000-0000-000000000159"

    <Test>
    Public Sub AFrameWallClass_PreselectsTheMaterialTheWallHolds()
        Dim doc As Document = Open(
            <Model version="2019">
                <Schema guid=<%= OldGuid %> name="CXProperty"><Field name="数据集合" container="Map" key="System.String" type="System.String"/></Schema>
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="3" name="200" width="200"/>
                <Wall id="5" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/>
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="CPT_FRAME_WALL_MATERIAL">CPT-004-001加气砼</Item></Entity></Wall>
                <TextNoteType id="21" name="3.5_国标_仿宋">
                    <Entity schema=<%= OldGuid %>><Item field="数据集合" key="构件类型">文字类型</Item><Item field="数据集合" key="CPT_FRAME_WALL_SELECT_CLASS1">砼,加气砼</Item></Entity></TextNoteType>
            </Model>)
        RevitDBOClass.NewInitProPerties(doc, PropertyFile("文字类型", OldGuid, NewGuid, "构件类型", "CPT_FRAME_WALL_SELECT_CLASS1", "CPT_FRAME_WALL_MATERIAL"))
        Dim wall As Element = doc.GetElement(New ElementId(5))
        Dim tab As Autodesk.Windows.RibbonTab = CPTCalc.PubModule.activeTab
        CPTCalc.PubModule.activeTab = New Autodesk.Windows.RibbonTab With {.Name = "土建"}
        Try
            Using form As New CPTCalc.ChangeElemTypeFrm()
                form.init(doc, wall, DirectCast(doc.GetElement(wall.GetTypeId()), ElementType))
                form.ComboBox1.SelectedItem = "幕墙嵌板"
                form.ComboBox2.SelectedItem = "CPT-004-001-011"
                Assert.That(form.ComboBox3.Items.Cast(Of String), [Is].EqualTo({"砼", "加气砼"}))
                Assert.That(form.ComboBox3.SelectedItem, [Is].EqualTo("加气砼"))
            End Using
        Finally
            CPTCalc.PubModule.activeTab = tab
        End Try
    End Sub
End Class
