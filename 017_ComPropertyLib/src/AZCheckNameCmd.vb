' Revit command that opens a CheckClassNameFrm with CheckType "安装" for the active document. It
' follows the same flow as CheckNameCmd and differs only in that value.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes


<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class AZCheckNameCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New CheckClassNameFrm
        ' When IsFromOpen returns True, the command ends as Succeeded without initialising or
        ' showing the new form.
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        frm.CheckType = "安装"
        frm.InitData(commandData.Application.ActiveUIDocument.Document)
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        ' Show is modeless, so Execute returns while the form stays open, owned by whatever
        ' Control.FromHandle yields for the main window handle.
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function
End Class
