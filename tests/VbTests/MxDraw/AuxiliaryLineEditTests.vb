Imports System.Reflection
Imports System.Threading
Imports MxDrawFunction
Imports NUnit.Framework
Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.MxGraphic

''' <summary>
''' 009 CxTool_FZX_LS_Command (editing auxiliary lines by their grip points) run on 065's drawing window: it sets the
''' window up for single-pick grip editing, and Esc on the drawing ends it, locks the layers again and leaves one step
''' to undo.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class AuxiliaryLineEditTests
    <Test>
    Public Sub Command_EditsUntilEsc_ThenLocksTheLayersAndMarksAStep()
        Using form As New Form With {.Width = 600, .Height = 400}
            Dim cad As New MxCadDraw()
            cad.SetParentControl(form)
            form.Show()
            cad.CreateLayer("辅助线")
            cad.CreateLayer("纵筋图层")
            Dim layers = cad.MxDraw.GetDatabase().GetLayerTable()

            Dim cmd As New CxTool_FZX_LS_Command()
            cad.Excute(cmd)
            Assert.That(cad.IsRuningCommand, [Is].True, "the command lives on until it is ended")
            Assert.That(cad.MxDraw.EditGripPoint AndAlso cad.MxDraw.SingleSelection AndAlso cad.MxDraw.EnableIntelliSelect, [Is].True)
            Assert.That(layers.GetAt("纵筋图层", False).Lock, [Is].True)
            Assert.That(layers.GetAt("辅助线", False).Lock, [Is].False, "only the auxiliary lines are open to editing")
            Assert.That(MxCustomMethod.CanUndo(cad.MxDraw), [Is].False)

            ' Esc pressed on the drawing reaches the command through the window's key hook
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).
                Invoke(cad.MxDraw, New Object() {New KeyEventArgs(Keys.Escape)})

            Assert.That(cad.IsRuningCommand, [Is].False)
            Assert.That(cad.MxDraw.EditGripPoint OrElse cad.MxDraw.SingleSelection OrElse cad.MxDraw.EnableIntelliSelect, [Is].False)
            Assert.That(layers.GetAt("纵筋图层", False).Lock AndAlso layers.GetAt("辅助线", False).Lock AndAlso layers.GetAt("0", False).Lock, [Is].True)
            Assert.That(MxCustomMethod.CanUndo(cad.MxDraw), [Is].True)
        End Using
    End Sub
End Class
