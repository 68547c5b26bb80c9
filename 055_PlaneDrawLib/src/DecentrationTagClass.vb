' Revit command that runs the DecentrationTag form's SimpleButton1_Click routine directly and
' never shows the form. It registers ExterEventHandler, gives the form the active document, calls
' the routine, and returns Succeeded once the call returns.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports RevitDevHelper
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class DecentrationTagClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document

        ExterEventHandler.Register()

        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim frm As New DecentrationTag
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.doc = doc

        ' The form is never displayed, so the click routine runs inside this command call. Any
        ' exception it throws leaves Execute before the return.
        frm.SimpleButton1_Click()

        Return Result.Succeeded
    End Function

End Class
