Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's AxisTagClass (轴号标记; not in the ribbon's TabConfiguration.xml): on 当前视图 the grids of the plan are
''' dimensioned on the sides chosen, in the CX-轴网尺寸标记 type (made when the model lacks it): the first row across
''' the side's two outer grids, the second across all of them.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GridDimensionTests
    <Test>
    Public Sub BottomSide_GetsTheOverallAndTheGridToGridRows()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <ViewPlan id="21" name="F1" level="11"/>
                           <DimensionType id="27" name="对角线 - 3mm" family="线性尺寸标注样式">
                               <Param name="记号线宽" type="Integer" value="4"/><Param name="尺寸界线控制点" type="Integer" value="0"/>
                               <Param name="尺寸标注线延长" type="Length" value="0"/><Param name="文字偏移" type="Length" value="1"/>
                               <Param name="文字背景" type="Integer" value="0"/><Param name="颜色" type="Integer" value="255"/>
                               <Param name="宽度系数" type="Number" value="1"/><Param name="尺寸界线长度" type="Length" value="12"/>
                               <Param name="尺寸界线延伸" type="Length" value="2"/>
                               <Param name="文字字体" type="Text" value="宋体"/><Param name="文字大小" type="Length" value="3"/><Param name="粗体" type="Integer" value="1"/>
                           </DimensionType>
                           <Grid id="3" name="1" from="0,-1000,0" to="0,9000,0" bottom="0" top="3000"/>
                           <Grid id="4" name="2" from="6000,-1000,0" to="6000,9000,0" bottom="0" top="3000"/>
                           <Grid id="5" name="3" from="12000,-1000,0" to="12000,9000,0" bottom="0" top="3000"/>
                           <Grid id="6" name="A" from="-1000,0,0" to="13000,0,0" bottom="0" top="3000"/>
                           <Grid id="7" name="B" from="-1000,8000,0" to="13000,8000,0" bottom="0" top="3000"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New AxisTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of AxisDimen)().Single()
        Try
            For Each box In {"firstTag", "secondTag", "down_direc"}
                CType(window.Controls.Find(box, True).Single(), CheckEdit).Checked = True
            Next
            For Each box In {"thirdTag", "up_direc", "left_direc", "right_direc"}
                CType(window.Controls.Find(box, True).Single(), CheckEdit).Checked = False
            Next
            Using boxes As New MessageBoxWatcher()
                CType(window.Controls.Find("CurrentView", True).Single(), SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"标注成功"}))
            End Using
        Finally
            window.Close()
        End Try

        Dim dims = New FilteredElementCollector(doc).OfClass(GetType(Dimension)).Cast(Of Dimension)().ToList()
        Assert.That(dims.Select(Function(d) doc.GetElement(d.GetTypeId()).Name), [Is].All.EqualTo("CX-轴网尺寸标记"))
        Assert.That(dims.Select(Function(d) RevitDBOClass.GetPropertyValue(d, "备注", doc)), [Is].All.EqualTo("down"))
        ' the rows across the bottom: grids 1 to 3 overall, and 1, 2, 3 one by one; grids A and B (the sides) are not in them
        Assert.That(dims.Select(Function(d) d.References.Cast(Of Reference)().Select(Function(r) r.ElementId.IntegerValue).OrderBy(Function(i) i).ToArray()),
                    [Is].EquivalentTo({New Integer() {3, 5}, New Integer() {3, 4, 5}}))
    End Sub
End Class
