' Revit external command that, once the lock check passes, opens SelectLevelFrm modally for the
' beam plan drawing. Before showing the form, it gives the form the active document, its UI
' document, the beam drawing type and the drawing name, then disposes the form after it closes.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports LockClass
<Transaction(TransactionMode.Manual)> _
  <Regeneration(RegenerationOption.Manual)> _
  <Journaling(JournalingMode.NoCommandData)> _
Public Class BeamPlaneDrawClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '程序加密锁
#Region "程序加密锁"
        ' When GJCheckDog returns False, the command returns Failed before reading the document or
        ' creating any form.
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New SelectLevelFrm
        frm.doc = doc
        frm.uiDoc = commandData.Application.ActiveUIDocument
        ' Same dialog as the column-and-wall plan command, with the beam drawing type. The command
        ' always returns Succeeded.
        frm.DrawingType = DrawingViewType.梁图
        frm.DrawingName = "梁平面图"
        ' ShowDialog blocks until the user closes the form, so Dispose runs only afterwards.
        frm.ShowDialog()
        frm.Dispose()

        Return Result.Succeeded
    End Function
End Class
