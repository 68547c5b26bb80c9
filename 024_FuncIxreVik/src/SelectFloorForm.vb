' Shows a Windows Forms dialog that lists the floor levels of the active Revit document and opens
' the floor plan view of the level the user picks. init must run first. It stores the document,
' collects every ViewPlan into elemList, and fills the grid, sorted by elevation, with only the
' levels that a floor plan is generated from. CheckBox1 switches the grid between those levels and
' all Level elements. The open button and a double-click both match the row's second cell, the
' level name, against each floor plan's generating level, make that view active and close the
' form.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Public Class SelectFloorForm
    Dim doc As Document
    Dim uiDoc As UIDocument
    ''' <summary>
    ''' Holds every ViewPlan of the document once init has run; both open handlers and the checkbox
    ''' filter scan it.
    ''' </summary>
    Dim elemList As IList(Of Element) = New List(Of Element)
    ''' <summary>
    ''' Levels currently shown when filtered; init and the checked branch of CheckBox1 narrow it in
    ''' place.
    ''' </summary>
    Public m_levels As IList(Of Level)

    Public Sub init(uiApp As UIApplication)
        Me.uiDoc = uiApp.ActiveUIDocument
        Me.doc = uiDoc.Document
        ' Collects all ViewPlan elements, including non-floor-plan types such as ceiling plans,
        ' which the later tests skip.
        Me.elemList = New FilteredElementCollector(Me.doc).OfClass(GetType(ViewPlan)).ToElements
        Dim lstViewID = New List(Of ElementId)
        For i As Integer = 0 To Me.elemList.Count - 1
            Dim vp = CType(Me.elemList(i), ViewPlan)
            ' A view counts only when it is a floor plan and has a generating level; its level Id
            ' marks that level as having a plan.
            Dim flg = (vp.ViewType = ViewType.FloorPlan) AndAlso (vp.GenLevel IsNot Nothing)
            If flg Then
                lstViewID.Add(vp.GenLevel.Id)
            End If
        Next
        ' 获取楼层标高，如果标高没有平面，则删除
        Me.m_levels = RevitFloorClass.GetFloorLevels(doc)
        ' Walks backwards so RemoveAt does not shift indices still to be visited; for example,
        ' removing index 3 of 5 leaves 0 to 2 unchanged.
        For i As Integer = Me.m_levels.Count - 1 To 0 Step -1
            If Not lstViewID.Contains(Me.m_levels(i).Id) Then
                Me.m_levels.RemoveAt(i)
            End If
        Next
        Me.LevelOnDGV(Me.m_levels)
        '隐藏列名
        Me.DGVLevel.ColumnHeadersVisible = False
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        ' Closing with Cancel tells the caller no view was opened.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnOpen_Click(sender As Object, e As EventArgs) Handles BtnOpen.Click
        If DGVLevel.SelectedRows.Count = 0 Then
            MsgBox("请先选中楼层", , "提示")
            Return
        End If
        ' A negative index would mean no real data row, so nothing is opened.
        If DGVLevel.SelectedRows(0).Index < 0 Then
            Return
        End If

        ' Views are tested in collector order, and the first floor plan whose level name matches
        ' becomes active.
        For Each elem As ViewPlan In Me.elemList
            If elem Is Nothing Then
                Return
            End If
            ' Compares the hidden level name with the generating level's name of each floor plan view.
            If elem.ViewType = ViewType.FloorPlan AndAlso elem.GenLevel IsNot Nothing AndAlso Me.DGVLevel.SelectedRows(0).Cells(1).Value.ToString = elem.GenLevel.Name Then
                Me.uiDoc.ActiveView = elem
                Me.DialogResult = DialogResult.OK
                Exit For
            End If
        Next
        ' Close runs whether or not a view matched; DialogResult is set to OK only on a match.
        Me.Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' The handler can fire before init has stored a document, so it does nothing then.
        If Me.doc Is Nothing Then
            Return
        End If
        Dim lstLevelInfos = New List(Of LevelInfo)
        ' The grid is emptied first, so if the level list turns out empty, LevelOnDGV returns
        ' early and the grid stays blank.
        Me.DGVLevel.Rows.Clear()
        If Me.CheckBox1.Checked = True Then
            ' As in init, levels without a floor plan are removed here.
            Me.m_levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(Me.doc)
            For i As Integer = Me.m_levels.Count - 1 To 0 Step -1
                Dim hasPlan = False
                For Each vp As ViewPlan In Me.elemList
                    If vp.ViewType = ViewType.FloorPlan AndAlso vp.GenLevel IsNot Nothing AndAlso vp.GenLevel.Id.Equals(Me.m_levels(i).Id) Then
                        hasPlan = True
                        Exit For
                    End If
                Next
                If Not hasPlan Then
                    Me.m_levels.RemoveAt(i)
                End If
            Next
            Me.LevelOnDGV(Me.m_levels)
        Else
            ' The unchecked state lists every Level in the document, whether or not a floor plan
            ' exists for it.
            Dim allLevels = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElements
            Dim levels = New List(Of Level)
            If allLevels IsNot Nothing AndAlso allLevels.Count > 0 Then
                For i As Integer = 0 To allLevels.Count - 1
                    levels.Add(CType(Me.doc.GetElement(allLevels(i).Id), Level))
                Next
            End If
            Me.LevelOnDGV(levels)
        End If
    End Sub

    ''' <summary>
    ''' Builds the rows by insertion-sorting levels by ascending elevation, then writing a label and
    ''' the level name into each row.
    ''' </summary>
    Private Sub LevelOnDGV(ByRef levels As List(Of Level))
        If levels Is Nothing OrElse levels.Count = 0 Then
            Return
        End If
        Dim lstLevelInfos = New List(Of LevelInfo)
        For Each lvl As Level In levels
            Dim info = New LevelInfo
            info.Name = lvl.Name
            info.Hight = lvl.Elevation
            '根据楼层高度排序
            If lstLevelInfos.Count = 0 Then
                lstLevelInfos.Add(info)
            Else
                ' The loop runs one past the end so that a level higher than all earlier ones is
                ' appended; for elevations 10, 0, 5 the list grows [10], [0,10], [0,5,10].
                For j As Integer = 0 To lstLevelInfos.Count
                    If j = lstLevelInfos.Count Then
                        lstLevelInfos.Add(info)
                        Exit For
                    Else
                        ' The strict less-than inserts a new level before any existing level of
                        ' equal elevation.
                        If lstLevelInfos(j).Hight < info.Hight Then
                            Continue For
                        Else
                            lstLevelInfos.Insert(j, info)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If lstLevelInfos.Count = 0 Then
            Return
        End If
        ' Setting RowCount creates exactly one row per level before the cells are written.
        DGVLevel.RowCount = lstLevelInfos.Count
        For i As Integer = 0 To lstLevelInfos.Count - 1
            ' The top level has no level above it, so its label shows a single elevation; every
            ' other row shows the range up to the next level.
            If i = lstLevelInfos.Count - 1 Then
                ' Elevation is in Revit internal feet, so multiplying by 304.8 and dividing by
                ' 1000 gives metres; for example, 10 ft shows as 3.048m.
                DGVLevel.Rows(i).Cells(0).Value = _
                    "楼层平面: " & lstLevelInfos(i).Name & " (" & Format(lstLevelInfos(i).Hight * 304.8 / 1000, "#0.000") & "m)"
            Else
                DGVLevel.Rows(i).Cells(0).Value = _
                    "楼层平面: " & lstLevelInfos(i).Name & " (" & Format(lstLevelInfos(i).Hight * 304.8 / 1000, "#0.000") & "m~" & _
                    Format(lstLevelInfos(i + 1).Hight * 304.8 / 1000, "#0.000") & "m)"
            End If
            ' The second cell keeps the bare level name, which the open handlers compare with each
            ' view's generating level name.
            DGVLevel.Rows(i).Cells(1).Value = lstLevelInfos(i).Name
        Next
    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVLevel.CellDoubleClick
        ' A row index of -1 is the column header, which is not a level.
        If e.RowIndex < 0 Then
            Return
        End If
        For Each elem As ViewPlan In Me.elemList
            If elem Is Nothing OrElse elem.GenLevel Is Nothing Then
                Continue For
            End If
            ' Matches on the generating level's name, so the first floor plan view on that level,
            ' in collector order, is opened.
            If elem.ViewType = ViewType.FloorPlan AndAlso Me.DGVLevel.Rows(e.RowIndex).Cells(1).Value.ToString = elem.GenLevel.Name Then
                Me.uiDoc.ActiveView = elem
                Me.DialogResult = DialogResult.OK
                Exit For
            End If
        Next
        ' The form closes even when no view matched, leaving DialogResult unchanged.
        Me.Close()
    End Sub

End Class

''' <summary>
''' Carries one level's name and elevation while LevelOnDGV sorts and labels the rows.
''' </summary>
Public Class LevelInfo
    Public Name As String
    ''' <summary>
    ''' Elevation copied from Level.Elevation, in feet.
    ''' </summary>
    Public Hight As Double
    Public Number As String
End Class
