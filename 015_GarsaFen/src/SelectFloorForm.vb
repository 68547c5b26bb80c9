' Dialog that lists levels sorted by elevation, each showing its elevation range up to the next
' level, and opens the floor plan view of the chosen level. init must run first: it sets the
' document references, fills the grid from RevitFloorClass.GetFloorLevels and caches every
' ViewPlan in elemList. The checkbox switches the grid between those levels and all Level
' elements, and LevelOnDGV renders both cases with display text in column 0 and the level name in
' column 1. The open button and a row double-click both match column 1 against each cached plan's
' GenLevel name, activate the first floor plan that matches, and close the form.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Public Class SelectFloorForm
    Private doc As Document
    Private uiDoc As UIDocument
    ''' <summary>
    ''' Snapshot of all plan views taken in init; both open handlers search only this list.
    ''' </summary>
    Private elemList As IList(Of Element) = New List(Of Element)
    Public m_levels As IList(Of Level)

    Public Sub init(uiApp As UIApplication)
        uiDoc = uiApp.ActiveUIDocument
        doc = uiDoc.Document
        m_levels = RevitFloorClass.GetFloorLevels(doc)
        Me.LevelOnDGV(m_levels)
        ' Column 1 holds only the level name used for matching, so headers add nothing to the
        ' display.
        Me.DGVLevel.ColumnHeadersVisible = False

        Dim flt As New FilteredElementCollector(doc)
        flt.OfClass(GetType(ViewPlan))
        elemList = flt.ToElements()

    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnOpen_Click(sender As Object, e As EventArgs) Handles BtnOpen.Click
        Dim currentIndex As Integer
        If DGVLevel.SelectedRows.Count = 0 Then
            MsgBox("请先选中楼层", 0, "提示")
            Return
        End If
        ' Only the first selected row is used, even if several are selected.
        currentIndex = DGVLevel.SelectedRows.Item(0).Index
        If currentIndex < 0 Then
            Return
        End If
        For Each vp As ViewPlan In elemList
            ' This empty branch skips views that have no generating level, so GenLevel.Name below
            ' is never read on Nothing.
            If vp Is Nothing OrElse vp.GenLevel Is Nothing Then
            ElseIf vp IsNot Nothing Then
                ' Matched by level name from the hidden second column; the first floor plan view on that
                ' level opens. Without a match the form still closes, without OK.
                If vp.ViewType = ViewType.FloorPlan AndAlso DGVLevel.SelectedRows.Item(0).Cells(1).Value.ToString = vp.GenLevel.Name Then
                    uiDoc.ActiveView = vp
                    DialogResult = Windows.Forms.DialogResult.OK
                    Exit For
                End If
            End If
        Next
        ' Closes even when no view matched, in which case DialogResult is never set to OK here.
        Me.Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        '本段代码用于，如果复选框选中之后只显示哪些勾选”是“标高信息的平面视图
        '复选框没选中之后则显示所有平面视图
        '处理时机
        '1.初次启动，
        '2.复选框切换

        If doc Is Nothing Then Return
        Dim levelList As New List(Of LevelInfo)
        ' The grid is cleared first because LevelOnDGV returns early on an empty list, which
        ' leaves the grid blank instead of stale.
        Me.DGVLevel.Rows.Clear()
        If Me.CheckBox1.Checked Then    'Checkbox复选框选中之后，
            m_levels = RevitFloorClass.GetFloorLevels(doc) 'revitAPI没有直接的方法判断标高是否被勾选成平面视图
            Me.LevelOnDGV(m_levels)        'levels & levelInfo
        Else
            ' Every Level in the document, in collector order; LevelOnDGV does the sorting.
            Dim levelsInDoc As IList(Of Element) = New FilteredElementCollector(doc) _
                    .OfClass(GetType(Level)).ToElements()
            Dim levels As List(Of Level) = New List(Of Level)
            If (Not levelsInDoc Is Nothing) AndAlso levelsInDoc.Count > 0 Then
                For row = 0 To levelsInDoc.Count - 1
                    levels.Add(doc.GetElement(levelsInDoc(row).Id))
                Next row
            End If
            LevelOnDGV(levels)        'levels & levelInfo
        End If

    End Sub

    ''' <summary>
    ''' Insertion sort by elevation into levelList, then one grid row per level. Example with
    ''' elevations 3, 0, 6: the list starts as [3]; 0 is inserted before 3 to give [0,3]; 6 passes
    ''' both and is appended to give [0,3,6]. A level equal to an existing one is inserted before
    ''' it, so ties come out in reverse input order.
    ''' </summary>
    Private Sub LevelOnDGV(ByRef levels As List(Of Level))
        '按根据传入的 revit level list，在datagridview 中填写楼层信息
        If levels Is Nothing OrElse levels.Count = 0 Then Return
        Dim levelList As New List(Of LevelInfo)
        For Each i In levels
            Dim levelInfo As New LevelInfo
            levelInfo.Name = i.Name
            levelInfo.Hight = i.Elevation
            If levelList.Count = 0 Then '第一个插入
                levelList.Add(levelInfo)
                Continue For
            End If
            ' The loop runs to Count inclusive, so j = Count is the append case after every stored
            ' height is lower.
            For j As Integer = 0 To levelList.Count
                If j = levelList.Count Then '大于所有的高度，添加到最后一个
                    levelList.Add(levelInfo)
                    Exit For
                ElseIf levelList(j).Hight >= levelInfo.Hight Then '二楼(3m)大于地上1层(0m)
                    levelList.Insert(j, levelInfo)
                    Exit For
                Else
                    Continue For
                End If
            Next
        Next

        If levelList.Count = 0 Then
            Return
        End If

        ' Sizes the grid in one step so rows can be filled by index below.
        Me.DGVLevel.RowCount = levelList.Count
        For i As Integer = 0 To levelList.Count - 1 '注意，不要用建筑楼层的概念理解标高的
            '标高数值其实就是一个独立的概念
            '建筑中平整的一面也分为上，下。
            '同样标高的也有上下之分，Z索引上标高数值大，下标高数值小.可以理解成楼层上底面，楼层下底面。

            '建筑中任何Z轴向的构建自然有上下边，高低。
            '而表达的时候，按照习惯，用上下底标高名称用“~”表达=标高（上）~标高

            If i = levelList.Count - 1 Then
                ' Elevation is in Revit's internal feet; multiplying by 304.8 gives millimetres
                ' and dividing by 1000 gives metres, so 10 ft shows as 3.048m. The highest level
                ' has no level above it and shows only its own elevation.
                DGVLevel.Rows(i).Cells(0).Value = "楼层平面: " + levelList(i).Name + " (" + Format(levelList(i).Hight * 304.8 / 1000, "#0.000") + "m)"
                DGVLevel.Rows(i).Cells(1).Value = levelList(i).Name
                Continue For
            End If
            ' For a level at 0 ft followed by one at 10 ft, the text ends in "(0.000m~3.048m)".
            DGVLevel.Rows(i).Cells(0).Value = "楼层平面: " + levelList(i).Name + " (" + Format(levelList(i).Hight * 304.8 / 1000, "#0.000") + "m~" +
                Format(levelList(i + 1).Hight * 304.8 / 1000, "#0.000") + "m)"
            DGVLevel.Rows(i).Cells(1).Value = levelList(i).Name
        Next


    End Sub

    ''' <summary>
    ''' Same matching as the open button, but a double-click on the header row gives RowIndex -1,
    ''' which is ignored without closing the form.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVLevel.CellDoubleClick
        Dim currentIndex As Integer
        currentIndex = e.RowIndex
        If currentIndex >= 0 Then
            For Each vp As ViewPlan In elemList
                If vp Is Nothing OrElse vp.GenLevel Is Nothing Then
                ElseIf vp IsNot Nothing Then
                    If vp.ViewType = ViewType.FloorPlan AndAlso DGVLevel.Rows(currentIndex).Cells(1).Value.ToString = vp.GenLevel.Name Then
                        uiDoc.ActiveView = vp
                        DialogResult = Windows.Forms.DialogResult.OK
                        Exit For
                    End If
                End If
            Next
            Me.Close()
        End If
    End Sub
End Class
