' Revit command that opens the CompSet form. It calls ExterEventHandler.Register, gives the form
' only the active document, and shows it modelessly with the Revit process main window as owner.
' The UI document and application it fetches are not passed on. When IsFromOpen returns True
' nothing is shown, and the command still succeeds.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class PlaneDrawClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim frm As New CompSet
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.doc = doc
        If (IsFromOpen(frm)) = False Then

            frm.Show(control.FromHandle(mwHanle))
        End If


        Return Result.Succeeded
    End Function

End Class
