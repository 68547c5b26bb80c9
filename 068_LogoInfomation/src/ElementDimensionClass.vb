' Revit external command that, after the lock check passes, gives the active UI document to a
' DrawDimensions form and shows it modelessly. Show returns at once, so Execute returns Succeeded
' while the form may still be open, and Execute never disposes the form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports LockClass
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ElementDimensionClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '加密锁
#Region "加密锁"

        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Autodesk.Revit.UI.Result.Failed
        End If

#End Region

        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim parentHwnd As IntPtr
        ' The running process's main window handle is read so that Control.FromHandle can turn it
        ' into the owner passed to Show.
        parentHwnd = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle

        Dim dialog As New DrawDimensions
        dialog.uidoc = uidoc
        ' The form is shown, modeless and owned by Revit's window, only when
        ' PublicClass.IsFromOpen returns False for it. Otherwise nothing opens.
        If Not PublicClass.IsFromOpen(dialog) Then
            dialog.Show(Control.FromHandle(parentHwnd))
        End If
        Return Result.Succeeded
    End Function


End Class
