' Revit command that opens a SectionProJectFrm for the active document with types holding only
' "土建". It mirrors the "安装" variant in AZSetSectionProject.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class TJSetSectionProject
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim frm As New SectionProJectFrm
        ' True from IsFromOpen makes the command return Succeeded without calling init or showing
        ' this form.
        If GeometryClass.IsFromOpen(frm) = True Then Return Result.Succeeded
        frm.init(commandData.Application.ActiveUIDocument.Document)
        frm.types.Add("土建")
        Dim FormHanle As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        frm.Show(Control.FromHandle(FormHanle))
        Return Result.Succeeded
    End Function

End Class
