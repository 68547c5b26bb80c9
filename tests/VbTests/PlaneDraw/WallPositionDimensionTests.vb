Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports NUnit.Framework
Imports PlaneDrawLib
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 055's WallAndBeamTagClass (墙梁定位标注; not in the ribbon's TabConfiguration.xml): with 墙厚 ticked, one wall of
''' each wall type in the plan gets its thickness dimensioned across its middle, face to face, in the
''' 对角线_1.4mm_RomanD type; the dimension carries the wall type, so a type already dimensioned is left alone.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WallPositionDimensionTests
    <Test>
    Public Sub OneWallOfEachType_GetsItsThicknessDimensioned()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <Level id="12" name="F2" elevation="3000"/>
                           <ViewPlan id="21" name="F1" level="11"/>
                           <DimensionType id="27" name="对角线 - 3mm" family="线性尺寸标注样式">
                               <Param name="记号线宽" type="Integer" value="4"/><Param name="尺寸界线控制点" type="Integer" value="0"/>
                               <Param name="尺寸标注线延长" type="Length" value="0"/><Param name="文字偏移" type="Length" value="1"/>
                               <Param name="文字背景" type="Integer" value="0"/><Param name="颜色" type="Integer" value="255"/>
                               <Param name="宽度系数" type="Number" value="1"/><Param name="尺寸界线长度" type="Length" value="12"/>
                               <Param name="尺寸界线延伸" type="Length" value="2"/>
                               <Param name="文字字体" type="Text" value="宋体"/><Param name="文字大小" type="Length" value="3"/><Param name="粗体" type="Integer" value="1"/>
                           </DimensionType>
                           <WallType id="4" name="200" width="200"/>
                           <Wall id="5" type="4" baseLevel="11" topLevel="12" height="3000"><Line from="0,0,0" to="6000,0,0"/></Wall>
                           <Wall id="6" type="4" baseLevel="11" topLevel="12" height="3000"><Line from="0,4000,0" to="6000,4000,0"/></Wall>
                       </Model>)
        ShippedPropertyClasses(doc)
        Change(doc, Sub()
                        For Each id In {5, 6}
                            Dim wall = doc.GetElement(New ElementId(id))
                            RevitDBOClass.AddProperty(wall, RevitDBOClass.GetEntity("砼外墙", doc))
                            RevitDBOClass.SetPropertyValue(wall, "构件类型", "砼外墙", doc)
                        Next
                    End Sub)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New WallAndBeamTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of WallAndBeamTag)().Single()
        Try
            CType(window.Controls.Find("CheckEdit1", True).Single(), CheckEdit).Checked = False
            CType(window.Controls.Find("CheckEdit2", True).Single(), CheckEdit).Checked = True
            Using boxes As New MessageBoxWatcher()
                CType(window.Controls.Find("SimpleButton1", True).Single(), SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"标注成功"}))
            End Using
        Finally
            window.Close()
        End Try

        Dim dims = New FilteredElementCollector(doc).OfClass(GetType(Dimension)).Cast(Of Dimension)().ToList()
        Assert.That(dims, [Has].Count.EqualTo(1))
        Dim thickness = dims.Single()
        Assert.That(doc.GetElement(thickness.GetTypeId()).Name, [Is].EqualTo("对角线_1.4mm_RomanD"))
        Assert.That(RevitDBOClass.GetPropertyValue(thickness, "描述", doc), [Is].EqualTo("4"))
        Assert.That(RevitDBOClass.GetPropertyValue(thickness, "所属功能", doc), [Is].EqualTo("墙梁定位标注"))
        ' face to face across the first wall: its two long edges
        Assert.That(thickness.References.Cast(Of Reference)().Select(Function(r) r.ElementId.IntegerValue), [Is].EqualTo({5, 5}))
    End Sub

    <Test>
    Public Sub PositionsAsked_InAPlanWithoutWalls_LeaveTheModelOpenToChanges()
        Dim doc = Open(<Model version="2019">
                           <Level id="11" name="F1" elevation="0"/>
                           <ViewPlan id="21" name="F1" level="11"/>
                       </Model>)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)

        Assert.That(New WallAndBeamTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim window = OpenFormsNow().OfType(Of WallAndBeamTag)().Single()
        Try
            CType(window.Controls.Find("CheckEdit1", True).Single(), CheckEdit).Checked = True
            CType(window.Controls.Find("CheckEdit2", True).Single(), CheckEdit).Checked = False
            Using boxes As New MessageBoxWatcher()
                CType(window.Controls.Find("SimpleButton1", True).Single(), SimpleButton).PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"视图不存在可标记的构件"}))
            End Using
        Finally
            window.Close()
        End Try
        ' no transaction is left open: the next change can start
        Assert.That(Sub() Change(doc, Sub()
                                      End Sub), Throws.Nothing)
    End Sub
End Class
