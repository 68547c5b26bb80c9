Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 柱装饰 (SetColumnZs), behind its licence check: the window (SetColumnZsForm) and its event (SetColumnEx)
''' turn the picked finish walls that lie against a column's faces into column finishes: a finish wall wholly inside a
''' column takes the type "&lt;type&gt;-&lt;name&gt;" (or is deleted when 删除 is ticked).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ColumnFinishTests
    ''' <summary>A 500x500 column at the origin (from the storey below up to F2) and a 20 mm finish wall (id 5) on F1
    ''' running through it, from -200 to 200 mm;
    ''' wall 6 (the same type) runs outside the column.</summary>
    Private Shared Function Model() As Document
        Return Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <WallType id="4" name="面层20" width="20"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="-200,0,0" to="200,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="2000,0,0" to="4000,0,0"/></Wall>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="500x500"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="500"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="0,0,0" rotation="0" baseLevel="2" baseOffset="-3000" topLevel="3" topOffset="0"/>
            </Model>)
    End Function

    ''' <summary>What the command opens once its licence check has passed, driven as the user: the walls picked, the
    ''' name typed, 删除 ticked or not, 选择 pressed.</summary>
    Private Shared Sub Pick(doc As Document, name As String, delete As Boolean, ParamArray ids() As Integer)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds(ids.Select(Function(i) New ElementId(i)).ToList())
        Dim form As New SetColumnZsForm
        form.init()
        form.Show()
        Try
            form.TextBox1.Text = name
            form.CheckBox3.Checked = delete
            Using boxes As New MessageBoxWatcher()
                form.Button1.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub ColumnFinish_AWallInsideAColumnTakesTheColumnFinishType()
        Dim doc = Model()
        Pick(doc, "柱面层", False, 5, 6)
        Dim inside = CType(doc.GetElement(New ElementId(5)), Wall)
        Assert.That(inside.WallType.Name, [Is].EqualTo("面层20-柱面层"))
        Assert.That(inside.WallType.Width / Mm, [Is].EqualTo(20).Within(0.001))
        Assert.That(CType(doc.GetElement(New ElementId(6)), Wall).WallType.Name, [Is].EqualTo("面层20"))
    End Sub

    <Test>
    Public Sub ColumnFinish_DeleteRemovesTheWallInsideTheColumn()
        Dim doc = Model()
        Pick(doc, "", True, 5, 6)
        Assert.That(doc.GetElement(New ElementId(5)), [Is].Null)
        Assert.That(doc.GetElement(New ElementId(6)), [Is].Not.Null)
    End Sub
End Class
