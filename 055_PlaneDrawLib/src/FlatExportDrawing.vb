' Revit command that opens the ExportSheet form with the active UI document and document. It
' refuses to run when the active view has the fixed name checked below, and otherwise shows the
' form modelessly over the process main window unless IsFromOpen returns True.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class FlatExportDrawing
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New ExportSheet
        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.uidoc = commandData.Application.ActiveUIDocument
        frm.doc = doc
        ' When the name matches, an information box is shown and the command returns Failed, so
        ' the form built above is never shown.
        If doc.ActiveView.Name = "项目视图" Then
            MsgBox("请选中视图", vbInformation, "提示")
            Return Result.Failed
        End If


        If (IsFromOpen(frm)) = False Then
            frm.Show(control.FromHandle(mwHanle))
        End If



        Return Result.Succeeded
    End Function

End Class
