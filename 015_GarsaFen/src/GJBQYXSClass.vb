' Runs a command on the current selection: an empty selection only gets a prompt, otherwise the
' document, command data, a fixed 3D view name, the selected ids and True go to
' RebarShowTool.ShowRebar. The private GJXS routine builds such a view directly. It merges the
' bounding boxes of the selected non-rebar elements and pads them. It hides the other elements in
' that region except rebars hosted by the selection, then sets the section box, shading, fine
' detail and rebar display before making the view active. The three fields only hold the context
' of the current Execute call.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports GarsaFen.ShowUnitily

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class GJBQYXSClass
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
        ' An empty selection ends with Succeeded rather than Cancelled after the prompt, with
        ' nothing else done.
        If objects.Count = 0 Then
            MsgBox("请先选择构件后再点击功能，支持Ctrl多选或直接框选。", MsgBoxStyle.OkOnly, "提示：")
            Return Result.Succeeded
        End If

        '构件显示钢筋
        RebarShowTool.ShowRebar(m_activeDoc, commandData, "区域三维_钢筋", objects, True)

        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' 构件自动显示钢筋
    ''' </summary>
    ''' <param name="m_uiapp"></param>
    ''' <param name="m_activeDoc"></param>
    ''' <param name="objects"></param>
    Private Sub GJXS(ByVal m_uiapp As UIApplication, ByVal m_activeDoc As Document, ByVal objects As List(Of ElementId))
        Dim m_view As View3D = Part3DViewClass.Create3DView(m_activeDoc, "区域三维_钢筋", True)
        If m_view Is Nothing OrElse objects.Count = 0 Then
            Return
        End If

        '设置3D视图内容
        Dim boundBox As New BoundingBoxXYZ
        Dim selElemIds As New List(Of ElementId)
        Dim isFirst As Boolean = True
        For Each elemId In objects
            Dim elem As Element = m_activeDoc.GetElement(elemId)
            ' Selected rebars add neither an id nor an extent, so a selection made only of rebars
            ' stops at the check below.
            If TypeOf elem Is Rebar Then
                Continue For
            End If

            '记录下所有选择的构件
            selElemIds.Add(elemId)

            '获取范围框
            Dim bbox As BoundingBoxXYZ = elem.BoundingBox(m_view)
            If bbox Is Nothing Then
                Continue For
            End If

            ' The first element that has a box seeds the union and later boxes are merged into it;
            ' an element with no box in this view still counts as selected.
            If isFirst Then
                boundBox = bbox
                isFirst = False
            Else
                boundBox = ComponentFunctionLib.GeometryClass.GetNewBoundingBox(boundBox, bbox)
            End If
        Next

        '如果只是选择钢筋
        If selElemIds Is Nothing OrElse selElemIds.Count = 0 Then
            Return
        End If

        ' Pads the union by 3 internal length units on every axis: Min (0,0,0) and Max (10,5,4)
        ' become (-3,-3,-3) and (13,8,7), so the region filters also reach elements just outside
        ' the selection.
        Dim translations As New XYZ(3, 3, 3)
        boundBox.Min = boundBox.Min - translations
        boundBox.Max = boundBox.Max + translations

        '获取范围和相交的所有构件
        Dim bbfilter As New BoundingBoxIntersectsFilter(New Outline(boundBox.Min, boundBox.Max))
        Dim bbInsidefilter As New BoundingBoxIsInsideFilter(New Outline(boundBox.Min, boundBox.Max))
        ' Matches elements that cross or lie inside the padded outline; the view-scoped collector
        ' keeps only elements of this view, and the selected ids are left out of the hide list.
        Dim bbAllfilter As New LogicalOrFilter(bbfilter, bbInsidefilter)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(bbAllfilter).Excluding(selElemIds)
        '隐藏钢筋
        Dim hideElems As ICollection(Of ElementId) = collector.ToElementIds
        Dim existRebars As Boolean = False
        Dim showList As New List(Of ElementId)
        Dim rebars As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(bbAllfilter).OfClass(GetType(Rebar)).ToElementIds
        If rebars.Count > 0 Then
            existRebars = True
            '保留项里面只隐藏不是所选构件的钢筋
            For Each rebarElemId In rebars
                Dim rebarElem As Rebar = TryCast(m_activeDoc.GetElement(rebarElemId), Rebar)
                If rebarElem Is Nothing Then
                    Continue For
                End If

                Dim hostElemId As ElementId = rebarElem.GetHostId
                ' Only rebars whose host is one of the selected elements are kept visible; rebars
                ' hosted elsewhere stay in the hide list.
                If selElemIds.Contains(hostElemId) Then
                    showList.Add(rebarElemId)
                End If
            Next
        End If

        '如果钢筋显示了，需要把钢筋从隐藏列表中删除掉
        If showList.Count <> 0 Then
            hideElems = collector.Excluding(showList).ToElementIds
        End If

        '过滤尺寸标注、组、参照平面等类型
        Dim grouFilter As New ElementClassFilter(GetType(Group))
        Dim referenceFilter As New ElementCategoryFilter(BuiltInCategory.OST_CLines)
        bbAllfilter = New LogicalOrFilter(grouFilter, referenceFilter)
        ' Groups and the OST_CLines category are gathered from the whole view, not just the
        ' region, and taken off the hide list.
        Dim managedViewData As ICollection(Of ElementId) = New FilteredElementCollector(m_activeDoc, m_view.Id).WherePasses(bbAllfilter).ToElementIds
        If managedViewData.Count <> 0 Then
            hideElems = collector.Excluding(managedViewData).ToElementIds
        End If

        Dim hList As New List(Of ElementId)
        For Each elemId As ElementId In hideElems
            Dim ele As Element = m_activeDoc.GetElement(elemId)
            ' Only elements this view allows to be hidden are passed on, and the hide call is
            ' skipped when none remain.
            If ele.CanBeHidden(m_view) Then
                hList.Add(elemId)
            End If
        Next
        If hList.Count <> 0 Then
            RevitLibIxreVik.RevitClass.HideElements(m_activeDoc, m_view, hList)
        End If

        '设置 截断区域
        If Not existRebars Then
            boundBox.Min = boundBox.Min + translations
            boundBox.Max = boundBox.Max - translations
        End If
        m_view.Parameter(BuiltInParameter.VIEWER_BOUND_OFFSET_FAR).Set(1)
        m_view.SetSectionBox(boundBox)

        m_view.DisplayStyle = DisplayStyle.Shading
        m_view.DetailLevel = ViewDetailLevel.Fine

        '设置钢筋的显示效果
        For Each elemId In rebars
            Dim rebarElem = m_activeDoc.GetElement(elemId)
            CType(rebarElem, Rebar).SetSolidInView(m_view, True)
            CType(rebarElem, Rebar).SetUnobscuredInView(m_view, True)
        Next

        '切换到区域三维视图
        m_uiapp.ActiveUIDocument.ActiveView = m_view
    End Sub
End Class
