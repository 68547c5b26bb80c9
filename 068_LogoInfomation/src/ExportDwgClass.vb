' Opens the ExportDwgFrm window for the active document after the lock check, handing it both the
' document and the UI document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports LockClass
<Transaction(TransactionMode.Manual)> _
  <Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ExportDwgClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '程序加密锁
#Region "程序加密锁"
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New ExportDwgFrm
        frm.doc = commandData.Application.ActiveUIDocument.Document
        frm.uiDoc = commandData.Application.ActiveUIDocument
        ' The form is shown modeless with the Revit main window as owner, so Show returns at once
        ' and Execute reports Succeeded while the form is still open.
        Dim parentHwnd As System.IntPtr = Process.GetCurrentProcess.MainWindowHandle
        frm.Show(Control.FromHandle(parentHwnd))
        Return Result.Succeeded
    End Function
End Class
