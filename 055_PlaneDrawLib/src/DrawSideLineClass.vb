' Revit external command that opens the DrawSideLine form modelessly. The form receives the active
' document and UIApplication before it is shown. The command returns Succeeded as soon as the form
' is up, so all drawing happens later from the form.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class DrawSideLineClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Document = uiDoc.Document
        Dim uiapp As UIApplication = uiDoc.Application

        Dim frm As New DrawSideLine
        frm.doc = doc
        frm.uiapp = uiapp
        ' Revit's own main window is used as the owner, which keeps the form above Revit.
        Dim WinHandle As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        ' The form is shown only when IsFromOpen returns False; otherwise nothing is opened.
        If PlanDrawPublicClass.IsFromOpen(frm) Then
        Else
            frm.Show(Control.FromHandle(WinHandle))
        End If
        Return Result.Succeeded
    End Function
End Class
