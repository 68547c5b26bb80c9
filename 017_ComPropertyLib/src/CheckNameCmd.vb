' Revit command that opens a CheckClassNameFrm with CheckType "土建" for the active document. It
' follows the same flow as AZCheckNameCmd and differs only in that value.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CheckNameCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New CheckClassNameFrm
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        ' CheckType already holds "土建" when InitData runs on the next line.
        frm.CheckType = "土建"
        frm.InitData(commandData.Application.ActiveUIDocument.Document)
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        ' Show is modeless, so Execute returns Succeeded while the form stays open.
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function

End Class
