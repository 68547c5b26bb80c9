' Revit command that opens a CardShoeHideForm. Unlike the other commands, it calls Init without
' passing the active document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CardShowHideCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New CardShoeHideForm
        ' True from IsFromOpen ends the command before Init, and the new form is never shown.
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        frm.Init()
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function

End Class
