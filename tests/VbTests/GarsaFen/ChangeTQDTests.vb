Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 修改砼强度 (ChangeTQD): the concrete grade chosen in its window is written on the preselected components
''' that hold the 强度 property; the others are counted as unchanged.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeTQDTests
    ''' <summary>Two components preselected: level 2 holds the program's 强度 properties, level 3 holds none of the program's properties.</summary>
    Private Shared Function Model(ByRef withGrade As Element, ByRef without As Element) As ExternalCommandData
        Dim doc As Document = Open(<Model version="2019"><Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3000"/></Model>)
        ShippedPropertyClasses(doc)
        Dim a As Element = doc.GetElement(New ElementId(2))
        Dim b As Element = doc.GetElement(New ElementId(3))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(a, RevitDBOClass.GetEntity("框架柱", doc))
                        RevitDBOClass.SetPropertyValue(a, "强度", "C25", doc)
                    End Sub)
        withGrade = a : without = b
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {a.Id, b.Id})
        Return data
    End Function

    ''' <summary>Runs the command, choosing the grade in its window (Nothing: cancel).</summary>
    Private Shared Function Run(data As ExternalCommandData, grade As String, boxes As MessageBoxWatcher) As Result
        Using window As New ModalFormDriver(Of ChangeTQDFrm)(
            Sub(f)
                Assert.That(f.lblCount.Text, [Is].EqualTo("当前选中2个构件"))
                If grade Is Nothing Then
                    f.Button2.PerformClick()
                Else
                    f.ComboBox1.Text = grade
                    f.Button1.PerformClick()
                End If
            End Sub)
            Dim result = New ChangeTQD().Execute(data, "", Nothing)
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
            Return result
        End Using
    End Function

    <Test>
    Public Sub ChangeTQD_WritesTheGradeOnTheComponentsThatHoldIt()
        Dim a As Element = Nothing, b As Element = Nothing
        Dim data = Model(a, b)
        Using boxes As New MessageBoxWatcher()
            Assert.That(Run(data, "C35", boxes), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts.Single(), Does.StartWith("成功修改个数：1" & vbCrLf & "未修改个数：1"))
        End Using
        Assert.That(RevitDBOClass.GetPropertyValue(a, "强度", a.Document), [Is].EqualTo("C35"))
        Assert.That(RevitDBOClass.GetPropertyValue(a, "强度随工程", a.Document), [Is].EqualTo("否"))
    End Sub

    <Test>
    Public Sub ChangeTQD_TheProjectsGradeMarksTheComponentToFollowTheProject()
        Dim a As Element = Nothing, b As Element = Nothing
        Dim data = Model(a, b)
        Using boxes As New MessageBoxWatcher()
            Run(data, "随工程设置", boxes)
        End Using
        Assert.That(RevitDBOClass.GetPropertyValue(a, "强度", a.Document), [Is].EqualTo("随工程设置"))
        Assert.That(RevitDBOClass.GetPropertyValue(a, "强度随工程", a.Document), [Is].EqualTo("是"))
    End Sub

    <Test>
    Public Sub ChangeTQD_CancelLeavesTheModelAsItWas()
        Dim a As Element = Nothing, b As Element = Nothing
        Dim data = Model(a, b)
        Using boxes As New MessageBoxWatcher()
            Assert.That(Run(data, Nothing, boxes), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Assert.That(RevitDBOClass.GetPropertyValue(a, "强度", a.Document), [Is].EqualTo("C25"))
    End Sub
End Class
