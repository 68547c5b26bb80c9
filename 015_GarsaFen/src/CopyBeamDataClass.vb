' After a licence check, opens BeamDataCopy modally: init is called before ShowDialog, and the
' command returns Succeeded once the dialog closes.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Imports RevitDevHelper
Imports System.Math
Imports ComponentFunctionLib.MetalPlateClass
Imports NetExtension.ElementExt
Imports NetExtension.WallExt
Imports Autodesk.Revit.DB.Architecture
Imports WelreMex.FamInstancExt
Imports WelreMex.FloorExt
Imports WelreMex.ReferenceExt
Imports ComponentFunctionLib.GeometryClass
Imports System.Windows.Forms


<TransactionAttribute(TransactionMode.Manual)> _
<RegenerationAttribute(RegenerationOption.Manual)> _
<JournalingAttribute(JournalingMode.UsingCommandData)> _
Public Class CopyBeamDataClass
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Only Item1 of the tuple decides; when it is False the command shows a notice and returns
        ' -1 as its Result.
        If Not CType(LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Family), Tuple(Of Boolean, String)).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return -1
        End If

        Dim frm As New BeamDataCopy
        frm.init()
        frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        frm.Dispose()
        Return Result.Succeeded
    End Function

End Class
