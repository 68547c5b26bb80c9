' Opens SectionProJectFrm for the active document as a modeless window; when IsFromOpen returns
' True, the command ends without initialising or showing the form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class SetSectionProject
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New SectionProJectFrm()
        If ComponentFunctionLib.GeometryClass.IsFromOpen(frm) = True Then
            Return Result.Succeeded
        End If
        frm.init(commandData.Application.ActiveUIDocument.Document)
        Dim mainHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Show, unlike ShowDialog, returns at once, so Execute finishes while the form stays open.
        frm.Show(System.Windows.Forms.Control.FromHandle(mainHandle))
        Return Result.Succeeded
    End Function
End Class
