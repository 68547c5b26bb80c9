' Revit command that opens PoleTableFrm with the active document, the command data and the Revit
' application. Unlike the other commands here, it passes a new PeltaTia.WindowsHandler to Show as
' the owner window. The form is shown modelessly only when IsFromOpen returns False, and Succeeded
' is returned either way.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class PoleTableDataClass
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New PoleTableFrm
        frm.doc = doc
        Dim mwHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle

        frm.commandData = commandData
        frm.app = commandData.Application.Application
        If (IsFromOpen(frm)) = False Then
            frm.Show(New PeltaTia.WindowsHandler())
        End If

        Return Result.Succeeded
    End Function
End Class
