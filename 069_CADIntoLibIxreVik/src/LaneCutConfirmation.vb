' Lists parking areas in a grid so the user can tick the ones to act on, then runs either an area
' split or an area merge on the matching Revit elements. The mode depends on Button2's caption:
' with the split caption it uses the LaneCut form, and otherwise it uses the AreaMerge form, so
' the matching `form` or `form1` must be assigned before the dialog is used. Button2 collects the
' detail components whose type names match the ticked area names. It registers this form as
' `m_RevitHandler.mIObj` and raises the event with that list, so the handler calls `ChangeModel`
' back with the elements. Closing makes the parent form visible again.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADIntoLibIxreVik.LaneCut
Imports DevExpress.XtraGrid.Columns
Imports FuncIxreVik
Imports FuncIxreVik.PubModule

Public Class LaneCutConfirmation : Implements IModelChangeUpdata
    ''' <summary>
    ''' Cleared and refilled on each Button2 click with the names of ticked rows, and used as the
    ''' set of element type names to collect.
    ''' </summary>
    Public NameList As New List(Of String)
    Public DataList As New List(Of LaneCut.ParkingArea)
    Public form As LaneCut = Nothing
    Public form1 As AreaMerge = Nothing

    ''' <summary>
    ''' Callback for the raised Revit event: in split mode `obj` goes straight to `LaneCutting` with
    ''' the two combo box texts, and in merge mode it is treated as a `List(Of Element)`.
    ''' </summary>
    Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If Button2.Text = "区域分割" Then
            BaseControlLib.Progress.MarqueeProgress.Start()
            BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在分割区域")
            Try
                form.LaneCutting(obj, form.ComboBoxEdit1.Text, form.ComboBoxEdit2.Text)
            Finally
                BaseControlLib.Progress.MarqueeProgress.close()
            End Try
            ' `LaneCut.IsMessage` is shared state set during cutting; it is reset after the notice
            ' so the next run does not repeat the notice.
            If LaneCut.IsMessage = True Then
                MsgBox("存在长宽小于输入数值的区域。", MsgBoxStyle.Information, "提示")
                LaneCut.IsMessage = False
            End If
            Close()
        Else
            BaseControlLib.Progress.MarqueeProgress.Start()
            BaseControlLib.Progress.MarqueeProgress.SetTipInfo("正在合并区域")
            ' Groups elements by type name so each group is merged separately; for example, types
            ' A, A, B, A, B give A with 3 elements and B with 2, so `AreaMerging` runs twice.
            Dim EleDic As New Dictionary(Of String, List(Of Element))
            For Each ele As Element In CType(obj, List(Of Element))
                Dim TypeName As String = m_doc.GetElement(ele.GetTypeId()).Name
                If EleDic.ContainsKey(TypeName) Then
                    EleDic(TypeName).Add(ele)
                Else
                    EleDic.Add(TypeName, {ele}.ToList)
                End If
            Next
            For Each item As KeyValuePair(Of String, List(Of Element)) In EleDic
                form1.AreaMerging(item.Value)
            Next
            BaseControlLib.Progress.MarqueeProgress.close()
            Close()
        End If

    End Sub
    ''' <summary>
    ''' Ticks every row, then refreshes so the grid shows the changed objects.
    ''' </summary>
    Private Sub BtnDrawParking_Click(sender As Object, e As EventArgs) Handles BtnDrawParking.Click
        For Each ParkingArea As ParkingArea In GridControl1.DataSource
            ParkingArea.IsSelection = True
        Next
        GridControl1.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Clears the tick on every row.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        For Each ParkingArea As ParkingArea In GridControl1.DataSource
            ParkingArea.IsSelection = False
        Next
        GridControl1.RefreshDataSource()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '区域分割
        NameList.Clear()
        For Each obView In GridControl1.DataSource
            Dim ParkingArea As ParkingArea = obView
            If ParkingArea.IsSelection Then
                ' A ticked row with no area name is skipped, since it could never match a type
                ' name.
                If String.IsNullOrEmpty(ParkingArea.AreaName) Then
                    Continue For
                End If
                Dim AreaName As String = ParkingArea.AreaName
                NameList.Add(ParkingArea.AreaName)
            End If
        Next
        If NameList.Count > 0 Then
            ' Takes only detail component instances in the active view whose type name is one of
            ' the ticked area names.
            Dim fens = (New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfCategory(BuiltInCategory.OST_DetailComponents).WhereElementIsNotElementType().ToElements.Where(Function(x) NameList.Contains(m_doc.GetElement(x.GetTypeId).Name)).ToList
            ' If nothing matches, no event is raised and the dialog stays open.
            If fens.Count = 0 Then
                Exit Sub
            End If
            ' The target must be set before raising, because the handler delivers `fens` to
            ' `ChangeModel` on this object.
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(fens)
        End If
    End Sub

    Private Sub LaneCutConfirmation_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If Button2.Text = "区域分割" Then
            form.Visible = True
        Else
            form1.Visible = True
        End If
    End Sub

    Private Sub LaneCutConfirmation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
    End Sub
    ''' <summary>
    ''' True while Shift or Ctrl is held in the grid, so clicks that extend a multi-row selection do
    ''' not also toggle the tick box.
    ''' </summary>
    Public noSet As Boolean = False
    Private Sub GridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles GridView1.KeyDown
        If e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey Then
            noSet = True
        End If
    End Sub

    Private Sub GridView1_KeyUp(sender As Object, e As KeyEventArgs) Handles GridView1.KeyUp
        If e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey Then
            noSet = False
        End If
    End Sub

    Private Sub GridView1_RowCellClick(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView1.RowCellClick
        If noSet = True Then
            Exit Sub
        End If
        ' Sets every selected row to the opposite of the first selected row's tick; for example,
        ' if three rows are selected and the first is ticked, all three become unticked whatever
        ' their own values were.
        If e.Column.FieldName = "IsSelection" Then
            Dim rows = GridView1.GetSelectedRows
            Dim index = rows(0)

            Dim roww = GridView1.GetRow(index)
            Dim value As Boolean = False
            ' For `DataRowView` rows the tick value is read from column 0 of the data row.
            If TypeOf roww Is System.Data.DataRowView Then
                value = CType(roww, System.Data.DataRowView).Row(0)
            Else
                value = CType(roww, ParkingArea).IsSelection
            End If
            For Each item In rows
                Dim row = GridView1.GetRow(item)
                If TypeOf row Is System.Data.DataRowView Then
                    CType(row, System.Data.DataRowView).Row(0) = Not value
                Else
                    CType(row, ParkingArea).IsSelection = Not value
                End If
            Next
            GridControl1.RefreshDataSource()
        End If
    End Sub
End Class
