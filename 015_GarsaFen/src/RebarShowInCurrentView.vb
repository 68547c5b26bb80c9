' Reads the current selection, prompts and stops when it is empty, and otherwise calls
' RebarShowTool.ShowRebar with the active view's own name, the selected ids and False. The command
' in GJBQYXSClass makes the same call with a fixed 3D view name and True.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GarsaFen.ShowUnitily

''' <summary>
''' 构件单独显示  当前视图
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RebarShowInCurrentView
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Application
    Dim m_activeDoc As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        '保存选中的ElementId
        Dim objects As List(Of ElementId) = RevitLibIxreVik.RevitVersionClass.GetSelectElemIds(commandData.Application.ActiveUIDocument)
        If objects.Count = 0 Then
            MsgBox("请先选择构件后再点击功能，支持Ctrl多选或直接框选。", MsgBoxStyle.OkOnly, "提示：")
            Return Result.Succeeded
        End If

        '构件显示钢筋
        RebarShowTool.ShowRebar(m_activeDoc, commandData, m_activeDoc.ActiveView.Name, objects, False)

        Return Result.Succeeded
    End Function
End Class
