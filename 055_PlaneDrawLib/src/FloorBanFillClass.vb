' Revit command that opens the FloorBanFill form, but only after a lock check passes. On success
' it registers ExterEventHandler, gives the form the active document, and shows it modelessly over
' the process main window unless IsFromOpen returns True.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports LockClass
Imports RevitDevHelper

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class FloorBanFillClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' The check runs before the document is touched or the handler registered. When Item1 of
        ' the returned tuple is False, a dialog is shown and Failed is returned, so nothing else
        ' runs.
        If WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.建筑模块).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        ExterEventHandler.Register()

        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim frm As New FloorBanFill
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.doc = doc
        If (IsFromOpen(frm)) = False Then
            frm.Show(control.FromHandle(mwHanle))
        End If

        Return Result.Succeeded
    End Function
End Class
