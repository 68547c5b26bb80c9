Imports Autodesk.Revit.DB
Imports NUnit.Framework

''' <summary>
''' 069's 开关照明转化 (SwitchAndLightingChangeCmd; its window BlockChangeMainForm as the command opens it once its licence
''' check has passed): the window offers the model's lighting fixtures, lighting devices and electrical fixtures to place
''' on the drawing's blocks, and no other families; the placing itself runs 设备转化's tested path (BlackChange).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SwitchLightingWindowTests
    <Test>
    Public Sub SwitchLighting_TheWindowOffersLightsSwitchesAndSocketsOnly()
        Dim drawing As New CADIntoLibTests.MepDrawing(
            {<Family id="30" name="吸顶灯" category="OST_LightingFixtures"><Symbol id="31" name="36W"/></Family>,
             <Family id="32" name="单联开关" category="OST_LightingDevices"><Symbol id="33" name="86型"/></Family>,
             <Family id="34" name="五孔插座" category="OST_ElectricalFixtures"><Symbol id="35" name="10A"/></Family>,
             <Family id="36" name="风机盘管" category="OST_MechanicalEquipment"><Symbol id="37" name="FP-51"/></Family>})
        FuncIxreVik.Cache.SetCacheData("开关照明")
        Dim form As New CADIntoLibIxreVik.BlockChangeMainForm
        Try
            Using boxes As New MessageBoxWatcher()
                form.Init("开关照明转化", New Collection, New Collection, New Collection)
                form.Show()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Dim tree = CType(form.Controls.Find("cbtFamily", True).Single(), RebarChange.ComBoxTree).TreeView
            Dim families = tree.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text)
            Assert.That(families, [Is].EquivalentTo({"吸顶灯", "单联开关", "五孔插座"}))
            Dim dependOn = CType(form.Controls.Find("cmbDependOn", True).Single(), ComboBox)
            Assert.That(dependOn.Items.Cast(Of String)(), [Is].EqualTo({"依附楼板底", "依附楼板顶", "依附天花板", "依附墙柱面", "自定义标高"}))
        Finally
            form.Close()
            form.Dispose()
            FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
        End Try
    End Sub
End Class
