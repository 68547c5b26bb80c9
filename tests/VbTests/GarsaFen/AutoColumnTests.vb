Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 构造柱 (ColumnApp), behind its licence check: its window (AutoColumnForm) places constructional columns
''' of the project's CX构造柱 family on the masonry walls of the levels chosen in 自动布置, through the window's external
''' event (AutoColEx); by rule 5 a wall longer than 5 m gets columns at most 5 m apart, of a type as wide as the wall.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AutoColumnTests
    ''' <summary>The window's 自动布置 over every level (端部 ticked; with toothed joints, 马牙槎, when asked) on one
    ''' 12 m plain wall; the column families are the ones the add-in ships (RFA\2019\CX构造柱.rfa, CX-构造柱-*.rfa).
    ''' Given a stored column rule (min,max,b,h in mm), a 6 m wall meets the first one at its start, at right angles.</summary>
    Private Shared Function Place(toothed As Boolean, Optional rule As String = Nothing) As List(Of FamilyInstance)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="7" name="200" width="200"/>
                <Wall id="8" type="7" baseLevel="2" topLevel="3" from="0,0,0" to="12000,0,0"><Param name="结构" type="YesNo" value="0"/></Wall>
                <%= If(rule Is Nothing, Nothing, <Wall id="11" type="7" baseLevel="2" topLevel="3" from="0,0,0" to="0,6000,0"><Param name="结构" type="YesNo" value="0"/></Wall>) %>
                <!-- a family as every project holds one (the window looks for the toothed families among them) -->
                <Family id="9" name="窗" category="OST_Windows"><Symbol id="10" name="C1"/></Family>
            </Model>)
        ' the project's settings store (工匠数据集) and the class of the columns (构造柱)
        ShippedPropertyClasses(doc)
        If rule IsNot Nothing Then
            Change(doc, Sub()
                            Dim data As New RevitLibIxreVik.DataSaveInDataStorage(doc)
                            data.SetPropertyValue("布置构造柱0", rule)
                        End Sub)
        End If
        Dim ui As New UIApplication(doc.Application)
        Dim form As New AutoColumnForm
        Using boxes As New MessageBoxWatcher()
            form.Init(doc)
            FuncIxreVik.PubModule.m_Handler.m_Form = form
            form.Show()
            Try
                form.CheckBox5.Checked = True
                form.CheckBox8.Checked = toothed
                Using levels As New ModalFormDriver(Of SelectLevelForm)(Sub(f)
                                                                            f.BtnAll.PerformClick()
                                                                            f.BtnOk.PerformClick()
                                                                        End Sub)
                    form.BtnAuto.PerformClick()
                    If levels.Failure IsNot Nothing Then Throw levels.Failure
                    Assert.That(levels.Seen)
                End Using
            Finally
                form.Close()
                form.Dispose()
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Return New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
    End Function

    <Test>
    Public Sub AutoColumn_PlacesColumnsAlongALongWallOfTheChosenLevel()
        Dim columns = Place(False)
        Assert.That(columns.Select(Function(c) c.Symbol.Name).Distinct(), [Is].EqualTo({"GZ(200x200)"}))
        Dim at = columns.Select(Function(c) CType(c.Location, LocationPoint).Point).Select(Function(p) Math.Round(p.X / Mm) & "," & Math.Round(p.Y / Mm)).OrderBy(Function(t) t.Length).ThenBy(Function(t) t)
        Assert.That(at, [Is].EqualTo({"4000,0", "8000,0"}))
    End Sub

    <Test>
    Public Sub AutoColumn_ToothedJointsTakeTheToothedColumnFamilies()
        Dim columns = Place(True)
        Assert.That(columns.Select(Function(c) c.Symbol.Family.Name).Distinct(), [Is].EqualTo({"CX-构造柱-一字型"}))
    End Sub

    <Test>
    Public Sub AutoColumn_ACornerTakesAColumnOfTheRuleSizes()
        Dim columns = Place(False, "0,250,300,400")
        Dim corner = columns.Where(Function(c) CType(c.Location, LocationPoint).Point.DistanceTo(XYZ.Zero) < 500 * Mm)
        Assert.That(corner.Select(Function(c) c.Symbol.Name), [Is].EqualTo({"GZ(300x400)"}))
    End Sub
End Class
