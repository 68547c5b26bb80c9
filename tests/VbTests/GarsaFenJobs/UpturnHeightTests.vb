Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 楼地面起卷设置 (ChangeQjHigh; no licence check): in its window (ChangeQJHighForm) 选择 with 选择起卷 picks
''' the upturns (walls whose 构件类型 is 楼地面起卷) through its event (LDMQJSetEx) and names them; a height typed in
''' becomes the height of those upturns, not of other walls.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpturnHeightTests
    <Test>
    Public Sub UpturnHeight_TheTypedHeightBecomesTheHeightOfThePickedUpturns()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="起卷20" width="20"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="300"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="300"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        ShippedPropertyClasses(doc)
        ' wall 5 is an upturn of the program; wall 6 is a plain wall of the same type
        Dim upturn = doc.GetElement(New ElementId(5))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(upturn, RevitDBOClass.GetEntity("楼地面起卷", doc))
                        RevitDBOClass.SetPropertyValue(upturn, "构件类型", "楼地面起卷", doc)
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5), New ElementId(6))

        Assert.That(New ChangeQjHigh().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of ChangeQJHighForm)().Single()
        Try
            Assert.That(form.RadioButton1.Checked, [Is].True)
            Using boxes As New MessageBoxWatcher()
                form.Button2.PerformClick()
                Assert.That(form.TextBox2.Text, [Is].EqualTo("起卷20"))
                form.TextBox1.Text = "200"
                form.Button1.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Assert.That(doc.GetElement(New ElementId(5)).Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(200).Within(0.001))
        Assert.That(doc.GetElement(New ElementId(6)).Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() / Mm, [Is].EqualTo(300).Within(0.001))
    End Sub
End Class
