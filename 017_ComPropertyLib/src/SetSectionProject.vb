' Revit command that opens a SectionProJectFrm offering both "土建" and "安装" in types, added after
' init has received the active document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class SetSectionProject
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New SectionProJectFrm
        ' When IsFromOpen returns True, the command returns Succeeded without calling init or
        ' showing the form.
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        frm.init(commandData.Application.ActiveUIDocument.Document)
        frm.types.Add("土建")
        ' The order of addition fixes the list order: index 0 is "土建" and index 1 is "安装".
        frm.types.Add("安装")
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function
End Class
