' Revit command that opens PlotSettingFrm with the active UI document and document. The form is
' shown modelessly, with the Revit process main window as its owner, only when IsFromOpen returns
' False. It does not call ExterEventHandler.Register.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Diagnostics
Imports System.Windows.Forms
Imports FuncIxreVik
Imports Autodesk.Revit.UI.Selection
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class DrawStteingClass
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document


        Dim frm As New PlotSettingFrm
        Dim mwHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        frm.uidoc = uidoc
        frm.doc = doc
        If (IsFromOpen(frm)) = False Then
            ' A modeless Show returns at once, so Execute finishes while the form stays open.
            frm.Show(Control.FromHandle(mwHanle))
        End If

        Return Result.Succeeded
    End Function

End Class
