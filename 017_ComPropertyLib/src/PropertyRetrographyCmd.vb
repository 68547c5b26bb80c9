' Revit command that opens a PropertyRetrographyFrm initialised with the active document, and
' skips it when GeometryClass.IsFromOpen returns True.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class PropertyRetrographyCmd
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New PropertyRetrographyFrm
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        frm.Init(commandData.Application.ActiveUIDocument.Document)
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        ' Show is modeless: Execute returns Succeeded at once while the form stays open, owned by
        ' whatever Control.FromHandle yields for the Revit process main window handle.
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function
End Class
