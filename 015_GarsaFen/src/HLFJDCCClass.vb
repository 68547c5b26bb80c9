' Holds two commands with the same flow: read the current selection, prompt and stop if it is
' empty, otherwise call RebarShowTool.HileElementAndRear with the document, command data and
' selected ids. HileElemsInCurrentView passes True as the last argument and
' HileRebarsInCurrentView passes False, which is the only difference between them. Each class
' keeps its own three fields, assigned at the start of Execute for that call only.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen.ShowUnitily

''' <summary>
''' 隐藏附加到所选主体的所有图元
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HileElemsInCurrentView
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
        ' An empty selection ends with Succeeded after the prompt; nothing is hidden.
        If objects.Count = 0 Then
            MsgBox("请先选择构件后再点击功能，支持Ctrl多选或直接框选。", MsgBoxStyle.OkOnly, "提示：")
            Return Result.Succeeded
        End If

        '隐藏附加到所选主体的所有图元
        RebarShowTool.HileElementAndRear(m_activeDoc, commandData, objects, True)

        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' 隐藏附加到所选主体的所有图元
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HileRebarsInCurrentView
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

        '隐藏附加到所选主体的所有图元
        RebarShowTool.HileElementAndRear(m_activeDoc, commandData, objects, False)

        Return Result.Succeeded
    End Function
End Class
