' After a licence check, opens DecorateXM as a modeless form bound to the active document. The
' form is stored in the shared field FuncIxreVik.PubModule.m_Handler.m_Form. While that field is
' not Nothing, both this command and ChangeRoomName refuse to start, so only one such form is
' tracked at a time.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection

Imports System.Windows.Forms

''' <summary>
''' 拾取墙面装饰
''' </summary>
<TransactionAttribute(TransactionMode.Manual)> _
<RegenerationAttribute(RegenerationOption.Manual)> _
<JournalingAttribute(JournalingMode.UsingCommandData)> _
Public Class PickFaceZS
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If Not CType(LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Family), Tuple(Of Boolean, String)).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        Dim frm As New DecorateXM
        With frm
            ' doc is assigned before IsFromOpen and Show, so the form already has its document
            ' when it first appears.
            .doc = commandData.Application.ActiveUIDocument.Document
        End With
        If ComponentFunctionLib.GeometryClass.IsFromOpen(frm) Then
            Return Result.Succeeded
        End If
        ' The form is registered before Show, so the shared field points at it before the window
        ' appears.
        FuncIxreVik.PubModule.m_Handler.m_Form = frm
        frm.Show(New PeltaTia.WindowsHandler())
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
