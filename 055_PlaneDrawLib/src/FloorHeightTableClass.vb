' Revit command that opens FloorTableCreateForm. It registers ExterEventHandler, then builds the
' form from the UIApplication passed to its constructor instead of setting document fields. The
' form is shown modelessly over the process main window unless IsFromOpen returns True.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class FloorHeightTableClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New FloorTableCreateForm(commandData.Application)
        Dim app As Application = commandData.Application.Application
        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        If (IsFromOpen(frm)) = False Then
            frm.Show(Control.FromHandle(mwHanle))
        End If
        Return Result.Succeeded
    End Function
End Class
