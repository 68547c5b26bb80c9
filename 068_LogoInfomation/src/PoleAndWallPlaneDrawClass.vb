' Column-and-wall plan command: after the lock check, it opens SelectLevelFrm modally with drawing
' type 柱墙图 and the name "柱墙平面图", and leaves all further work to that form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports LockClass
<Transaction(TransactionMode.Manual)> _
  <Regeneration(RegenerationOption.Manual)> _
  <Journaling(JournalingMode.NoCommandData)> _
  Public Class PoleAndWallPlaneDrawClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
      '程序加密锁
#Region "程序加密锁"
      If WELSAVIOLockClass.GJCheckDog = False Then
        Return Result.Failed
      End If
#End Region

      Dim doc As Document = commandData.Application.ActiveUIDocument.Document
      Dim frm As New SelectLevelFrm
      frm.doc = doc
      frm.uiDoc = commandData.Application.ActiveUIDocument
      frm.DrawingType = DrawingViewType.柱墙图
      frm.DrawingName = "柱墙平面图"
      ' The dialog result is not read, so the command returns Succeeded whether the user confirms
      ' or cancels.
      frm.ShowDialog()
      frm.Dispose()

      Return Result.Succeeded
    End Function
  End Class
