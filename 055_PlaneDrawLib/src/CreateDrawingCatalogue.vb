' Revit command that opens the SheetCatalogue form. It passes the form the active UI document, the
' document, the UI application and the full command data, then shows it modelessly with the Revit
' process main window as owner. If IsFromOpen returns True the form is not shown, and the command
' still succeeds.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CreateDrawingCatalogue
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New SheetCatalogue
        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.uidoc = commandData.Application.ActiveUIDocument
        frm.doc = doc
        frm.uiapp = commandData.Application
        frm.command = commandData
        If (IsFromOpen(frm)) = False Then


            frm.Show(control.FromHandle(mwHanle))
        End If

        Return Result.Succeeded
    End Function

End Class
