Imports Autodesk.Revit.DB
Imports NUnit.Framework
Imports NewUserControlProjectGongJinag
Imports VbTests.NewUserControlModels

''' <summary>
''' 045 GirderRule.SelectGirderRule: which picked elements the beam commands (031's rebar and beam-span commands)
''' work on — beams of a beam class pass (0); other classes are refused and recorded (2); unclassified elements are
''' recorded with a message for the caller (3); views and recorded elements are skipped (1); without floors the
''' floor setup is offered and the element waits (2).
''' </summary>
<TestFixture>
Public Class GirderRuleTests
    Private Shared Function Check(doc As Document, id As Integer, ByRef recorded As List(Of ElementId), classes As Collection, ByRef msg As String) As Integer
        Return GirderRule.SelectGirderRule(doc.GetElement(New ElementId(id)), doc, "梁跨设置", "", recorded, classes, True, msg)
    End Function

    <Test>
    Public Sub BeamClassesPassAndOtherClassesAreRefused()
        Dim doc As Document = Open()
        NumberFloor(doc, FloorLevel, "1")
        Classify(doc, Beam, "框架梁")
        Classify(doc, Column, "框架柱")
        Dim recorded As New List(Of ElementId)
        Dim classes As New Collection
        Dim msg As String = ""
        Using boxes As New MessageBoxWatcher()
            Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(0))
            Assert.That(boxes.Texts, [Is].Empty)
            Assert.That(Check(doc, Column, recorded, classes, msg), [Is].EqualTo(2))
            Assert.That(boxes.Texts.Single(), Does.StartWith("该构件类型不能使用梁跨设置"))
        End Using
        Assert.That(recorded, [Is].EqualTo({New ElementId(Column)}))
        Assert.That(classes(CStr(Column)), [Is].EqualTo("框架柱"))
        ' views are never beams
        Assert.That(Check(doc, PlanView, recorded, classes, msg), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub UnclassifiedElementsWaitUntilTheyAreClassified()
        Dim doc As Document = Open()
        NumberFloor(doc, FloorLevel, "1")
        Dim recorded As New List(Of ElementId)
        Dim classes As New Collection
        Dim msg As String = ""
        Using boxes As New MessageBoxWatcher()
            Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(3))
            Assert.That(boxes.Texts, [Is].Empty, "the caller shows the message")
        End Using
        Assert.That(msg, [Is].EqualTo("构件未分类，请先进行构件分类。"))
        Assert.That(recorded, [Is].EqualTo({New ElementId(Beam)}))
        ' still unclassified: skipped; once classified it is checked again and passes
        Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(1))
        Classify(doc, Beam, "框架梁")
        Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(0))
        Assert.That(recorded, [Is].Empty)
        ' a refused element stays refused
        Classify(doc, Column, "框架柱")
        Using New MessageBoxWatcher()
            Check(doc, Column, recorded, classes, msg)
        End Using
        Assert.That(Check(doc, Column, recorded, classes, msg), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub WithoutFloorsTheFloorSetupIsOfferedAndTheElementWaits()
        Dim doc As Document = Open()
        Classify(doc, Beam, "框架梁")
        Dim recorded As New List(Of ElementId)
        Dim classes As New Collection
        Dim msg As String = ""
        Using boxes As New MessageBoxWatcher(), setup As New ModalFormDriver(Of FloorForm)(Sub(f) f.DialogResult = DialogResult.Cancel)
            Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(2))
            Assert.That(boxes.Texts, [Is].EqualTo({"未进行楼层设置，请先进行楼层设置。"}))
            Assert.That(setup.Seen, [Is].True, "the floor setup was shown")
        End Using
        Assert.That(recorded, [Is].EqualTo({New ElementId(Beam)}))
        Assert.That(classes(CStr(Beam)), [Is].EqualTo("floor"))
        ' once the project has floors the element is checked again
        NumberFloor(doc, FloorLevel, "1")
        Assert.That(Check(doc, Beam, recorded, classes, msg), [Is].EqualTo(0))
        Assert.That(recorded, [Is].Empty)
    End Sub
End Class
