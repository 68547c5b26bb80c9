' Converts a table drawn in a linked CAD drawing into editable rows inside Revit. PickBoxChange
' extracts the content of each import instance inside a picked box. PickBoxData turns the
' overlapping polylines and texts into cells through RebarChange.ComTableServer, and DoTable snaps
' those cells onto shared grid lines and keys them by row and column in xtable. Loadgrdsrc shows
' the cells in grdSrcData, whose drop-down headers map each source column to a header name of the
' type chosen in ComboBoxLX, and Loadgrddest or LoadGrddestBySpecialTable copies the mapped
' columns into grddestData. Each result row keeps its source row index in the Tag of its first
' cell, which LoadGrddestByModification, grddestData_CellClick and btnDelete use to keep the grids
' in step. headers and headerValue must be set, by Int or the combo change, before either grid's
' columns are built.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DataGridViewDropList
Imports Autodesk.Revit.DB
Imports CADIntoLibIxreVik.CADChangeBase
Imports Autodesk.Revit.DB.Architecture
Imports RebarChange
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports GraphicsMathLib
Imports CadLib

''' <summary>
''' BaseFormInterFace members take the picked box (PickBoxChange), the class label and the ChangZD
''' conversion, while IModelChangeUpdata.ChangeModel runs document edits inside Revit transactions.
''' </summary>
Public Class TableChangeForm
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Cells of the current pick. Int stores the raw cells from PickBoxData, and DoTable replaces
    ''' them with split cells that carry RowIndex and ColumnIndex. ClearData resets it to Nothing,
    ''' which makes Loadgrdsrc and DoTable return early.
    ''' </summary>
    Private listCells As List(Of Cell) = Nothing
    ''' <summary>
    ''' Built by DoTable. For a horizontal table its outer key is the drawn column number and its
    ''' inner key the grid column, so Loadgrdsrc reads it the same way in both modes.
    ''' </summary>
    Private xtable As Collection = Nothing '格式[行键][列键] 值：CELL对象
    ''' <summary>
    ''' Only the vertical branch of DoTable puts cells into it; in the horizontal branch it is left
    ''' as an empty Collection.
    ''' </summary>
    Private ytable As Collection = Nothing '格式[列键][行键] 值：CELL对象
    '表抬头数组
    Private headers() As String
    ''' <summary>
    ''' Parallel to headers: entry i is a comma-separated list of cell texts that identify header i.
    ''' InitData expands it into a keyword map used for header guessing in GetHeaderColumn and
    ''' header-row detection in DataExclude.
    ''' </summary>
    Private headerValue() As String
    ''' <summary>
    ''' Collections of CAD elements from the last drawing extraction; PickBoxData walks each inner
    ''' collection. Init replaces it after each pick and ClearData sets it to Nothing.
    ''' </summary>
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Number of data columns shown in grdSrcData. DoTable derives it as merged x-line count minus
    ''' one, or y-line count minus one for a horizontal table, and InitdgvColumn creates that many
    ''' drop-down columns after the two fixed ones.
    ''' </summary>
    Private XMaxColumnCount As Integer = 0   '最大列数
    ''' <summary>
    ''' Counterpart of XMaxColumnCount for the other axis; DoTable swaps the two when the table is
    ''' read horizontally.
    ''' </summary>
    Private YMaxColumnCount As Integer = 0   '最大行数
    ''' <summary>
    ''' Source row indexes, taken from result-row Tags, of result rows removed with btnDelete.
    ''' LoadGrddestByModification skips these indexes, so a checkbox toggle or header change does
    ''' not bring the deleted rows back. ClearData empties it.
    ''' </summary>
    Private tagList As New List(Of Integer)
    ''' <summary>
    ''' Set by SpecialTable from the share of cells whose tab-separated first part names a beam
    ''' type; PickBoxChange reads it to choose LoadGrddestBySpecialTable over Loadgrddest.
    ''' </summary>
    Private isSpecialTable As Boolean = False '是否梁表
    ''' <summary>
    ''' Next Tag for a header drop-down list. AddGrdSrcColumns stamps it and increments it for each
    ''' created column, so HeaderChangeToTableData can find the column whose list fired by comparing
    ''' Tags. ClearData restarts it at 1.
    ''' </summary>
    Private tagCount As Integer = 1

    '构造函数
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Optional owner forms. On close, the first non-Nothing one among PoleForm, BeamForm and
    ''' MCDForm gets SetCache; with none set, a Cache event is raised instead.
    ''' </summary>
    Public PoleForm As PoleForm = Nothing
    Public BeamForm As GirderChangleForm = Nothing
    Public MCDForm As ChangleMCDForm = Nothing

    ''' <summary>
    ''' Takes the element collections extracted for the current pick. PickBoxChange calls it with
    ''' RevitDwgClass.AllLayerCol right after TiquAllByBoundbox, so PickBoxData reads fresh data.
    ''' </summary>
    Public Sub Init(AllLayerCol As Collection, _
                    FormName As String)
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' Fixed label (table conversion), which PickBoxChange also passes to Init.
    ''' </summary>
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "表转化"
        End Get
    End Property

    ''' <summary>
    ''' At load the source grid stays empty, because Loadgrdsrc returns while listCells is Nothing
    ''' and Initgrddest returns while headers is Nothing. Setting ComboBoxLX.SelectedIndex raises
    ''' ComboBoxLX_SelectedIndexChanged when the index changes, and that handler sets headers and
    ''' builds the columns.
    ''' </summary>
    Private Sub TableDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loadgrdsrc(XMaxColumnCount + 2)
        Initgrddest()
        ComboBoxLX.SelectedIndex = 0
        rbVTableCheck.Checked = True
        Panel1.Location = New System.Drawing.Point(124, 2)
        ' Registers this form with the shared Revit handler before raising event 1. ChangeModel
        ' handles the value 1 by loading the CX door and window families inside a transaction.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    ''' <summary>
    ''' Handles the box picked in Revit: extract the drawing content in the box, rebuild the cells
    ''' and both grids, then fill the result grid by the path isSpecialTable selects. The order is
    ''' required because Int sets headers and XMaxColumnCount, which Loadgrdsrc and Initgrddest
    ''' read.
    ''' </summary>
    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Picks whose diagonal is shorter than 1 are ignored; PickBoxData later builds a line from
        ' the same two corners.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Exit Sub
        ' Only import instances in the active view are considered. With none, the user is asked to
        ' link the drawing first and nothing changes.
        Dim tcol As IList(Of Element) = New FilteredElementCollector(m_doc,
                                                                     m_doc.ActiveView.Id) _
        .OfClass(GetType(ImportInstance)).ToElements
        If tcol.Count = 0 Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "请先链接需要转化的图纸")
            Exit Sub
        End If
        ' Each import instance is extracted against the same box; the results are read back
        ' through RevitDwgClass.AllLayerCol in the next step.
        For i As Integer = 0 To tcol.Count - 1
            RevitDwgClass.TiquAllByBoundbox(tcol(i), pickBox.Max, pickBox.Min, True, True)
        Next
        '更新数据
        Init(RevitDwgClass.AllLayerCol, Me.ClassName)
        '获取数据
        Dim list As List(Of Cell) = PickBoxData(pickBox)
        ' Int chooses headers for the current table type and runs DoTable, which sets xtable and
        ' XMaxColumnCount for the next call.
        Int(list)
        ' The +2 leaves room for the sequence and delete columns in the row array Loadgrdsrc
        ' builds. Example: four merged x-lines give cells with ColumnIndex 2 to 4 and
        ' XMaxColumnCount 3, so the grid has columns 0 to 4 and each cell lands directly on its
        ' ColumnIndex.
        Loadgrdsrc(XMaxColumnCount + 2)
        Initgrddest()
        If Not isSpecialTable Then
            Loadgrddest()
        Else
            LoadGrddestBySpecialTable()
        End If
        AnalogButton.AnalogButton.SetOk()
    End Sub

    ''' <summary>
    ''' Stores the picked cells and selects the header set matching the ComboBoxLX text: foundation
    ''' rebar, door/window/opening, column or beam table. It then rebuilds the table model. Any
    ''' other text leaves headers and headerValue as they were.
    ''' </summary>
    Public Sub Int(list As List(Of Cell))
        '提取表数据
        listCells = list
        Select Case ComboBoxLX.Text
            Case "基础钢筋表"
                headers = GJDLCTHeadColumn.ColumnHeaders
                headerValue = GJDLCTHeadColumn.RegularColumnValues
            Case "门窗洞表"
                headers = MCDHeadColumn.ColumnHeaders
                headerValue = MCDHeadColumn.RegularColumnValues
            Case "柱表"
                headers = PoleHeadColumn.ColumnHeaders
                headerValue = PoleHeadColumn.RegularColumnValues
            Case "梁表"
                headers = GirderHeadColumn.ColumnHeaders
                headerValue = GirderHeadColumn.RegularColumnValues
        End Select
        ' The fields are passed ByRef, so DoTable replaces xtable and ytable with new collections.
        DoTable(xtable, ytable)
    End Sub

    '读取表的位置和数据
    'xtable[行键][列键] 值：CELL对象
    'ytable[列键][行键] 值：CELL对象
    Private Sub DoTable(ByRef Xtable As Collection, ByRef Ytable As Collection)
        ' Turns free-floating cells into a regular grid. It collects every distinct cell edge and
        ' sorts and merges them into x-lines and y-lines. It splits each cell spanning several
        ' intervals into one cell per interval, numbers rows and columns from the lines under the
        ' right and top edges, and keys the cells into Xtable and Ytable. With no cells it returns
        ' and leaves the old tables and counts in place.
        If Me.listCells Is Nothing OrElse Me.listCells.Count = 0 Then Exit Sub
        Dim xline() As Double = Nothing
        Dim yline() As Double = Nothing
        Dim pt0Xcol As New Collection
        Dim pt0Ycol As New Collection
        '获取第一列和第一行的位置
        For i As Integer = 0 To Me.listCells.Count - 1
            ' The first pass takes right and top edges and the second pass left and bottom edges,
            ' so both sides of each cell become candidate lines.
            Dim cellitem As Cell = Me.listCells(i)
            ' The key text from ComponentMath.CTDbl with 1 serves as the duplicate check. The same
            ' text is stored into the Double array through implicit conversion, so two edges count
            ' as one line only when their key texts are equal.
            Dim xkey As String = ComponentMath.CTDbl(cellitem.Union.DblMbr.XMax, 1)
            Dim ykey As String = ComponentMath.CTDbl(cellitem.Union.DblMbr.YMax, 1)
            If Not pt0Xcol.Contains(xkey) Then
                pt0Xcol.Add(xkey, xkey)
                If xline Is Nothing Then
                    ReDim xline(0)
                Else
                    ReDim Preserve xline(xline.Length)
                End If
                xline(xline.Length - 1) = xkey
            End If
            '
            If Not pt0Ycol.Contains(ykey) Then
                pt0Ycol.Add(ykey, ykey)
                If yline Is Nothing Then
                    ReDim yline(0)
                Else
                    ReDim Preserve yline(yline.Length)
                End If
                yline(yline.Length - 1) = ykey
            End If
        Next
        For i As Integer = 0 To Me.listCells.Count - 1
            Dim cellitem As Cell = Me.listCells(i)
            Dim xkey As String = ComponentMath.CTDbl(cellitem.Union.DblMbr.XMin, 1)
            Dim ykey As String = ComponentMath.CTDbl(cellitem.Union.DblMbr.YMin, 1)
            If Not pt0Xcol.Contains(xkey) Then
                pt0Xcol.Add(xkey, xkey)
                If xline Is Nothing Then
                    ReDim xline(0)
                Else
                    ReDim Preserve xline(xline.Length)
                End If
                xline(xline.Length - 1) = xkey
            End If
            '
            If Not pt0Ycol.Contains(ykey) Then
                pt0Ycol.Add(ykey, ykey)
                If yline Is Nothing Then
                    ReDim yline(0)
                Else
                    ReDim Preserve yline(yline.Length)
                End If
                yline(yline.Length - 1) = ykey
            End If
        Next
        '按顺序排列
        For i As Integer = 0 To xline.Length - 2
            ' Exchange sort ascending, so x-lines run left to right and column numbers grow to the
            ' right.
            For j As Integer = i + 1 To xline.Length - 1
                If xline(i) > xline(j) Then
                    Dim t As Double = xline(i)
                    xline(i) = xline(j)
                    xline(j) = t
                End If
            Next
        Next
        ' y-lines sort descending, so index 0 is the highest line and row 1 is the top row of the
        ' drawn table; for example {0, 500, 1000} becomes {1000, 500, 0}.
        For i As Integer = 0 To yline.Length - 2
            For j As Integer = i + 1 To yline.Length - 1
                If yline(i) < yline(j) Then
                    Dim t As Double = yline(i)
                    yline(i) = yline(j)
                    yline(j) = t
                End If
            Next
        Next
        '有相近坐标，合并
        CheckOrderValues(xline)
        ' Merging must follow sorting, because CheckOrderValues compares each value only with the
        ' last one kept; a run of lines closer than 10 collapses onto its first value.
        CheckOrderValues(yline)

        '切割单元格
        Dim deviation As Integer = 10
        ' deviation uses the same 10-unit tolerance as the merge, so any edge within 10 of a kept
        ' line counts as lying on it. celllist1 collects the cells split on x-lines.
        Dim celllist1 As New List(Of Cell) '按X切割
        For i As Integer = 0 To Me.listCells.Count - 1
            Dim cellitem As Cell = Me.listCells(i)
            '按X坐标分割
            For j As Integer = 0 To xline.Length - 1
                ' A cell is split only when its right edge lies on some line j and, scanning
                ' leftwards, its left edge lies on an earlier line k. A cell whose edges match no
                ' line yields nothing and drops out of the table.
                If Math.Abs(cellitem.Union.DblMbr.XMax - xline(j)) < deviation Then
                    '被切割
                    Dim IsCorss = False
                    For k As Integer = j - 1 To 0 Step -1
                        If Math.Abs(cellitem.Union.DblMbr.XMin - xline(k)) < deviation Then
                            ' One copy is made per interval from k to j, each keeping the original
                            ' text and objects, so a merged cell repeats its text in every column
                            ' it covers. Example: lines {0, 1000, 2000} and a cell from 0 to 2000
                            ' give j = 2, k = 0 and two cells, [0,1000] and [1000,2000].
                            For m = k To j - 1
                                Dim celltmp As New Cell
                                celltmp.Text = cellitem.Text
                                celltmp.tObjs = cellitem.tObjs
                                celltmp.Union = New UnionBlock
                                celltmp.Union.DblMbr.YMax = cellitem.Union.DblMbr.YMax
                                celltmp.Union.DblMbr.YMin = cellitem.Union.DblMbr.YMin
                                celltmp.Union.DblMbr.XMin = xline(m)
                                celltmp.Union.DblMbr.XMax = xline(m + 1)
                                celllist1.Add(celltmp)
                            Next
                            IsCorss = True
                        End If
                    Next
                    ' Once a split has been made for one right-edge line, later lines are not
                    ' tried for the same cell.
                    If IsCorss Then Exit For
                End If
            Next
        Next
        Dim celllist2 As New List(Of Cell) '按Y切割
        For i As Integer = 0 To celllist1.Count - 1
            Dim cellitem As Cell = celllist1(i)
            '按Y坐标分割
            For j As Integer = 0 To yline.Length - 1
                ' Same split on y. The bottom edge picks line j, and the top edge must match a
                ' line k with a smaller index, which is higher because the lines are descending.
                ' Example: lines {1000, 500, 0} and a cell from 0 to 1000 give [500,1000] and
                ' [0,500].
                If Math.Abs(cellitem.Union.DblMbr.YMin - yline(j)) < deviation Then
                    '被切割
                    Dim IsCorss = False
                    For k As Integer = j - 1 To 0 Step -1
                        If Math.Abs(cellitem.Union.DblMbr.YMax - yline(k)) < deviation Then
                            For m = k To j - 1
                                Dim celltmp As New Cell
                                celltmp.Text = cellitem.Text
                                celltmp.tObjs = cellitem.tObjs
                                celltmp.Union = New UnionBlock
                                celltmp.Union.DblMbr.XMax = cellitem.Union.DblMbr.XMax
                                celltmp.Union.DblMbr.XMin = cellitem.Union.DblMbr.XMin
                                celltmp.Union.DblMbr.YMin = yline(m + 1)
                                celltmp.Union.DblMbr.YMax = yline(m)
                                celllist2.Add(celltmp)
                            Next
                            IsCorss = True
                        End If
                    Next
                    If IsCorss Then Exit For
                End If
            Next
        Next
        ' From here listCells holds only the split cells; the original picked cells are discarded.
        Me.listCells = celllist2
        '赋值行列号
        For i As Integer = 0 To Me.listCells.Count - 1
            ' ColumnIndex is one more than the index of the line under the right edge, and
            ' RowIndex is one more than the index of the line under the top edge. A split cell's
            ' right edge is xline(m + 1), so ColumnIndex starts at 2, the first data column after
            ' sequence and delete; RowIndex starts at 1.
            Dim cellitem As Cell = Me.listCells(i)
            For j As Integer = 0 To xline.Length - 1
                If Math.Abs(cellitem.Union.DblMbr.XMax - xline(j)) < deviation Then
                    cellitem.ColumnIndex = j + 1
                    Exit For
                End If
            Next
            For j As Integer = 0 To yline.Length - 1
                If Math.Abs(cellitem.Union.DblMbr.YMax - yline(j)) < deviation Then
                    cellitem.RowIndex = j + 1
                    Exit For
                End If
            Next
        Next

        '排序
        Xtable = New Collection
        ' Vertical table (horizontal option not checked): Xtable is keyed row then column and
        ' Ytable column then row. When two cells share a slot the first one wins, which drops
        ' duplicates made by edges lying near two lines.
        Ytable = New Collection
        If Not Me.rbHTableCheck.Checked Then
            For i As Integer = 0 To Me.listCells.Count - 1
                Dim cellItem As Cell = Me.listCells(i)
                Dim tmpCol As Collection = Nothing
                If Xtable.Contains(cellItem.RowIndex.ToString) Then
                    tmpCol = Xtable(cellItem.RowIndex.ToString)
                Else
                    tmpCol = New Collection
                    Xtable.Add(tmpCol, cellItem.RowIndex.ToString)
                End If
                If tmpCol.Contains(cellItem.ColumnIndex.ToString) Then
                    Continue For
                End If
                tmpCol.Add(cellItem, cellItem.ColumnIndex.ToString)
            Next
            For i As Integer = 0 To Me.listCells.Count - 1
                Dim cellItem As Cell = Me.listCells(i)
                Dim tmpCol As Collection = Nothing
                If Ytable.Contains(cellItem.ColumnIndex.ToString) Then
                    tmpCol = Ytable(cellItem.ColumnIndex.ToString)
                Else
                    tmpCol = New Collection
                    Ytable.Add(tmpCol, cellItem.ColumnIndex.ToString)
                End If
                If tmpCol.Contains(cellItem.RowIndex.ToString) Then
                    Continue For
                End If
                tmpCol.Add(cellItem, cellItem.RowIndex.ToString)
            Next
            ' Counts follow from the line arrays: n merged x-lines give n - 1 data columns.
            Me.XMaxColumnCount = xline.Length - 1
            Me.YMaxColumnCount = yline.Length - 1
        Else
            ' Horizontal table: the drawing is transposed. The outer key is ColumnIndex - 1, so a
            ' drawn column becomes a grid row; the inner key is RowIndex + 1, so a drawn row
            ' becomes a grid column from 2 up. The cell's own indexes are overwritten to match.
            ' Example: RowIndex 2, ColumnIndex 5 goes under row key 4, column key 3.
            For i As Integer = 0 To Me.listCells.Count - 1
                Dim cellItem As Cell = Me.listCells(i)
                Dim tmpCol As Collection = Nothing
                If Xtable.Contains((cellItem.ColumnIndex - 1).ToString) Then
                    tmpCol = Xtable((cellItem.ColumnIndex - 1).ToString)
                Else
                    tmpCol = New Collection
                    Xtable.Add(tmpCol, (cellItem.ColumnIndex - 1).ToString)
                End If
                If tmpCol.Contains((cellItem.RowIndex + 1).ToString) Then
                    Continue For
                End If
                Dim x = cellItem.ColumnIndex - 1
                Dim y = cellItem.RowIndex + 1
                cellItem.RowIndex = x
                cellItem.ColumnIndex = y
                tmpCol.Add(cellItem, y.ToString)
            Next
            ' The counts swap with the axes in this mode.
            Me.XMaxColumnCount = yline.Length - 1
            Me.YMaxColumnCount = xline.Length - 1
        End If
    End Sub
    ''' <summary>
    ''' Merges sorted coordinates by dropping each value within 10 of the last kept one. Example:
    ''' {0, 3, 8, 15, 2000} becomes {0, 15, 2000}, since 3 and 8 lie within 10 of 0 while 15 does
    ''' not. Nothing returns at once, and an empty array comes back as Nothing.
    ''' </summary>
    Private Sub CheckOrderValues(ByRef Ordervalues() As Double)
        If Ordervalues Is Nothing Then Exit Sub
        Dim alist() As Double = Nothing
        For i As Integer = 0 To Ordervalues.Length - 1
            If alist Is Nothing Then
                ReDim alist(0)
                alist(alist.Length - 1) = Ordervalues(i)
            Else
                If Math.Abs(alist(alist.Length - 1) - Ordervalues(i)) < 10 Then
                    Continue For
                End If
                ReDim Preserve alist(alist.Length)
                alist(alist.Length - 1) = Ordervalues(i)
            End If
        Next
        Ordervalues = alist
    End Sub
    ''' <summary>
    ''' Fills grdSrcData from xtable, one grid row per row key from 1 upward, then guesses headers,
    ''' removes duplicate rows and ticks header-like rows. maxColumn sizes the row array; column 0
    ''' gets the current row count as text, and column 1 starts unticked.
    ''' </summary>
    Private Sub Loadgrdsrc(maxColumn As Integer)
        If Me.listCells Is Nothing Then Exit Sub
        If Me.xtable Is Nothing OrElse Me.xtable.Count = 0 Then Exit Sub
        InitdgvColumn(headers, XMaxColumnCount)
        ' Keys absent from xtable are skipped, so a row key with no cells produces no grid row.
        For i As Integer = 1 To Me.xtable.Count
            If Not Me.xtable.Contains(i.ToString) Then Continue For
            Dim col As Collection = Me.xtable(i.ToString)
            Dim arr(maxColumn) As Object
            arr(0) = grdSrcData.Rows.Count.ToString '0列
            arr(1) = False '1列
            ' Each cell text goes to the grid column equal to its ColumnIndex; slots with no cell
            ' stay Nothing, which later steps treat as empty.
            For j As Integer = 1 To col.Count
                arr(CType(col(j), Cell).ColumnIndex) = CType(col(j), Cell).Text
            Next
            grdSrcData.Rows.Add(arr)
        Next
        ' Order matters: SetColumnHeader strips tabs before headers are guessed,
        ' DeleteRepetitionData then compares the stripped text, and DataExclude marks header-like
        ' rows last.
        SetColumnHeader()
        DeleteRepetitionData()
        DataExclude(headerValue, headers)
    End Sub
    ''' <summary>
    ''' Ticks the delete box of each row holding at least two header-like cells. A cell counts when,
    ''' with spaces removed, it is a header keyword from InitData, or when it contains 类型 (type) or
    ''' 编号 (number). Example: a row with 门窗编号 and 门窗类型 reaches two and is marked, while a row with
    ''' one such cell is kept.
    ''' </summary>
    Private Sub DataExclude(RegularColumnValues() As String, ColumnHeaders() As String)
        Dim Col As New Collection
        InitData(RegularColumnValues, ColumnHeaders, Col)
        For i As Integer = 0 To grdSrcData.RowCount - 1
            Dim count As Integer = 0
            For k As Integer = 2 To grdSrcData.ColumnCount - 1
                If grdSrcData.Rows(i).Cells(k).Value Is Nothing Then Continue For
                Dim strName As String = grdSrcData.Rows(i).Cells(k).Value.ToString
                strName = strName.Replace(" ", "")
                If Col.Contains(strName) Then
                    count += 1
                Else
                    If strName.Contains("类型") OrElse strName.Contains("编号") Then
                        count += 1
                    End If
                End If
                If count >= 2 Then
                    grdSrcData.Rows(i).Cells(1).Value = True
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Removes later rows equal to an earlier one in every column from 2 on; the sequence and
    ''' delete columns are ignored, and two empty cells count as equal.
    ''' </summary>
    Private Sub DeleteRepetitionData()
        Dim repetitionRowIndex As Integer = 0
        While repetitionRowIndex <= grdSrcData.Rows.Count - 1
            Dim isTrue = False
            For i As Integer = repetitionRowIndex + 1 To grdSrcData.Rows.Count - 1
                Dim k As Integer = 0
                For k = 2 To grdSrcData.Columns.Count - 1
                    Dim name1 = grdSrcData.Rows(repetitionRowIndex).Cells(k).Value
                    Dim name2 = grdSrcData.Rows(i).Cells(k).Value
                    If name1 Is Nothing AndAlso name2 Is Nothing Then
                        Continue For
                    End If
                    If name1 Is Nothing AndAlso Not name2 Is Nothing Then
                        Exit For
                    End If
                    If Not name1 Is Nothing AndAlso name2 Is Nothing Then
                        Exit For
                    End If
                    If name1.ToString <> name2.ToString Then
                        Exit For
                    End If
                Next
                ' A full match lets the For loop finish, leaving k one past the last column; an
                ' early Exit For leaves it inside the range. Example: with 6 columns a full match
                ' ends with k = 6, greater than 5, so row i is removed.
                If k > grdSrcData.Columns.Count - 1 Then
                    grdSrcData.Rows.RemoveAt(i)
                    isTrue = True
                    Exit For
                End If
            Next
            ' After a removal the same row is compared again against the rows that moved up, and
            ' the index advances only when no duplicate remains.
            If isTrue Then
            Else
                repetitionRowIndex = repetitionRowIndex + 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Decides whether the source grid looks like a beam table written as tab-separated entries.
    ''' total counts non-empty cells, and count counts those that split on tab into several parts
    ''' whose first part GetGirderTypes recognises. Both counters start at 1, so 7 matches out of 9
    ''' cells give 8 / 10 = 0.8, at least 0.7, which sets isSpecialTable.
    ''' </summary>
    Private Sub SpecialTable()
        Dim ColClass As New Collection
        InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, ColClass)
        isSpecialTable = False
        Dim count = 1
        Dim total = 1

        For rowIndext As Integer = 0 To grdSrcData.Rows.Count - 1
            For columnIndex As Integer = 2 To grdSrcData.Columns.Count - 1
                Dim name = grdSrcData.Rows(rowIndext).Cells(columnIndex).Value
                If name Is Nothing OrElse String.IsNullOrEmpty(name.ToString) Then Continue For
                total = total + 1
                Dim values() As String = name.ToString.Split(vbTab)
                If values.Length = 1 Then Continue For

                ' The first tab part is upper-cased before matching, so a lower-case name such as
                ' kl1 is recognised.
                Dim levelNum1 As String = GetGirderTypes(values(0).ToUpper, ColClass)
                If String.IsNullOrEmpty(levelNum1) Then Continue For
                count = count + 1
            Next
        Next
        If count / total >= 0.7 Then
            isSpecialTable = True
        End If
    End Sub
    ''' <summary>
    '''初始化列
    ''' </summary>
    Private Sub InitdgvColumn(columnNames() As String, ColumnCount As Integer)
        ' When the grid already has columns they are reused for the new header set. For positions
        ' 0 to ColumnCount + 1, each missing column is appended and each existing drop-down list
        ' is refilled with -无- and the new names, and the method returns there. Columns beyond
        ' that range are left as they are.
        If Me.grdSrcData.ColumnCount > 0 Then
            For i As Integer = 0 To ColumnCount + 1
                If i > grdSrcData.Columns.Count - 1 Then
                    AddGrdSrcColumns(columnNames)
                    Continue For
                End If
                Dim col As DataGridViewColumn = grdSrcData.Columns(i)
                If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(col.HeaderCell, DataGridViewDropListColumnHeader)
                    colHeader.dropDownListBox.Items.Clear()
                    colHeader.dropDownListBox.Items.Add("-无-")
                    For j As Integer = 0 To columnNames.Length - 1
                        colHeader.dropDownListBox.Items.Add(columnNames(j))
                    Next
                End If
            Next
            Exit Sub
        Else
            Me.grdSrcData.Columns.Clear()
        End If
        ' A fresh grid gets a read-only sequence column, the delete checkbox column and
        ' ColumnCount drop-down columns; ColumnCount 0 builds nothing.
        If ColumnCount = 0 Then Exit Sub
        Dim col0 As New DataGridViewTextBoxColumn()
        col0.HeaderText = "序号"
        col0.Width = 40
        col0.ReadOnly = True
        Me.grdSrcData.Columns.Add(col0)
        Dim col1 As New DataGridViewCheckBoxColumn()
        col1.HeaderText = "删除"
        col1.Width = 40
        Me.grdSrcData.Columns.Add(col1)
        ' 创建所有列并且加入DataGridView控件。
        For i As Integer = 0 To ColumnCount - 1
            AddGrdSrcColumns(columnNames)
        Next

    End Sub

    ''' <summary>
    ''' Adds one source data column whose header drop-down lists -无- followed by the given header
    ''' names. The list's Tag gets tagCount, and its SelectedIndexChanged is routed to
    ''' SelectedIndexChanged, which turns a pick in the list into a header change.
    ''' </summary>
    Private Sub AddGrdSrcColumns(columnNames() As String)
        Dim col2 As New DataGridViewDropListTextBoxColumn()
        If TypeOf col2.HeaderCell Is DataGridViewDropListColumnHeader Then
            Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(col2.HeaderCell, DataGridViewDropListColumnHeader)
            colHeader.dropDownListBox.Items.Add("-无-")
            For j As Integer = 0 To columnNames.Length - 1
                colHeader.dropDownListBox.Items.Add(columnNames(j))
            Next

            '添加标记
            colHeader.dropDownListBox.Tag = tagCount
            colHeader.dropDownListBox.ScrollAlwaysVisible = False
            '添加处理函数SelectedIndexChanged
            AddHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
        End If
        ' Incremented even when the header cell is not a drop-down header, so Tags stay tied to
        ' the order in which columns are created.
        tagCount += 1
        col2.HeaderText = "-无-"
        col2.Width = 100
        Me.grdSrcData.Columns.Add(col2)
    End Sub
    ''' <summary>
    ''' Guesses a header for each source data column. Cell tabs are removed first, then
    ''' GetHeaderColumn maps a column to the header whose keyword appears in one of its cells. Each
    ''' column's header text and drop-down selection are set to that name, or to -无- when none was
    ''' found.
    ''' </summary>
    Private Sub SetColumnHeader()
        Dim col As New Collection
        '去除空白字符
        For j As Integer = 0 To grdSrcData.Rows.Count - 1
            For k As Integer = 2 To grdSrcData.Columns.Count - 1
                Dim value = grdSrcData.Rows(j).Cells(k).Value
                If value Is Nothing OrElse String.IsNullOrEmpty(value.ToString) Then Continue For
                ' Tabs are deleted rather than turned into spaces, so keyword matching in
                ' GetHeaderColumn sees the joined text.
                grdSrcData.Rows(j).Cells(k).Value = value.ToString.Replace(vbTab, "")
            Next
        Next
        GetHeaderColumn(headerValue, headers, grdSrcData, col)
        For j As Integer = 2 To Me.grdSrcData.ColumnCount - 1
            Dim ColumnDgv As DataGridViewColumn = grdSrcData.Columns(j)
            If col.Contains(j.ToString) Then
                CType(grdSrcData.Columns(j), DataGridViewTextBoxColumn).HeaderText = col(j.ToString).ToString
                If TypeOf ColumnDgv.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(ColumnDgv.HeaderCell, DataGridViewDropListColumnHeader)
                    colHeader.dropDownListBox.SelectedItem = col(j.ToString).ToString
                End If
            Else
                CType(grdSrcData.Columns(j), DataGridViewTextBoxColumn).HeaderText = "-无-"
                If TypeOf ColumnDgv.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(ColumnDgv.HeaderCell, DataGridViewDropListColumnHeader)
                    colHeader.dropDownListBox.SelectedItem = "-无-"
                End If
            End If
        Next
        LoadColumHeader()
    End Sub
    ''' <summary>
    ''' Rebuilds the result grid columns for the current table type: a sequence column followed by
    ''' the columns from AddComboBoxColum. When the door/window/opening table is chosen and columns
    ''' already exist, only the last column is swapped for a fresh type combo column.
    ''' </summary>
    Private Sub Initgrddest()
        If headers Is Nothing Then Exit Sub
        If grddestData.Columns.Count > 0 AndAlso ComboBoxLX.Text = "门窗洞表" Then
            grddestData.Columns.RemoveAt(grddestData.Columns.Count - 1)
            AddComboBoxTypeColum()
        Else
            grddestData.Columns.Clear()
            Dim col0 As New DataGridViewTextBoxColumn
            col0.HeaderText = "序号"
            col0.SortMode = DataGridViewColumnSortMode.NotSortable
            grddestData.Columns.Add(col0)
            AddComboBoxColum()
        End If

    End Sub

    ''' <summary>
    ''' For the door/window/opening table, 宽 (width) and 高 (height) get no column of their own. Both
    ''' are written into the 尺寸 (size) column, labelled mm by mm, and 门窗洞底高 (sill height) is
    ''' labelled in mm. Loadgrddest and LoadGrddestByModification strip these suffixes to map back
    ''' to header names. Other table types get one text column per header.
    ''' </summary>
    Private Sub AddComboBoxColum()
        Select Case ComboBoxLX.Text
            Case "门窗洞表"
                For i As Integer = 0 To headers.Length - 1
                    If headers(i) = "宽" OrElse headers(i) = "高" Then Continue For
                    Dim dgCol As New DataGridViewTextBoxColumn
                    Dim header As String = headers(i)
                    If header = "尺寸" Then
                        header = header & "(mmxmm)"
                    ElseIf header = "门窗洞底高" Then
                        header = header & "(mm)"
                    End If
                    dgCol.HeaderText = header
                    dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
                    grddestData.Columns.Add(dgCol)
                Next
            Case "柱表"
                For i As Integer = 0 To headers.Length - 1
                    Dim dgCol As New DataGridViewTextBoxColumn
                    dgCol.HeaderText = headers(i)
                    dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
                    grddestData.Columns.Add(dgCol)
                Next
            Case "梁表"
                For i As Integer = 0 To headers.Length - 1
                    Dim dgCol As New DataGridViewTextBoxColumn
                    dgCol.HeaderText = headers(i)
                    dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
                    grddestData.Columns.Add(dgCol)
                Next
            Case Else
                For i As Integer = 0 To headers.Length - 1
                    Dim dgCol As DataGridViewColumn = New DataGridViewTextBoxColumn
                    dgCol.HeaderText = headers(i)
                    dgCol.SortMode = DataGridViewColumnSortMode.NotSortable
                    grddestData.Columns.Add(dgCol)
                Next
        End Select
        ' Only the door/window/opening table gets the component-type combo column from this path.
        If ComboBoxLX.Text = "门窗洞表" Then
            AddComboBoxTypeColum()
        End If
    End Sub

    ''' <summary>
    ''' Appends a combo column named 构件类型 (component type) with the choices for the table type:
    ''' door, window or opening; frame, constructional or wall column; frame, coupling, secondary,
    ''' independent or foundation beam. The fixed Name lets Loadgrddest address the cell by name.
    ''' </summary>
    Private Sub AddComboBoxTypeColum()
        Select Case ComboBoxLX.Text
            Case "门窗洞表"
                Dim combCol As New DataGridViewComboBoxColumn
                combCol.Items.Add("门")
                combCol.Items.Add("窗")
                combCol.Items.Add("洞")
                combCol.Name = "构件类型"
                combCol.HeaderText = "构件类型"
                grddestData.Columns.Add(combCol)
            Case "柱表"
                Dim combCol As New DataGridViewComboBoxColumn
                combCol.Items.Add("框架柱")
                combCol.Items.Add("构造柱")
                combCol.Items.Add("墙柱")
                combCol.Name = "构件类型"
                combCol.HeaderText = "构件类型"
                grddestData.Columns.Add(combCol)
            Case "梁表"
                Dim combCol As New DataGridViewComboBoxColumn
                combCol.Items.Add("框架梁")
                combCol.Items.Add("连梁")
                combCol.Items.Add("次梁")
                combCol.Items.Add("独立梁")
                combCol.Items.Add("基础梁")
                combCol.Name = "构件类型"
                combCol.HeaderText = "构件类型"
                grddestData.Columns.Add(combCol)
        End Select
    End Sub

    ''' <summary>
    ''' Collects family symbols of one category and keys each family by its name with the last
    ''' bracketed part removed. Door(900) and Door(1200) thus share the key Door, and the first
    ''' family found is kept; entries already in dataCol are not replaced. The result is rebuilt
    ''' with keys containing CX inserted first, then replaces dataCol through ByRef.
    ''' </summary>
    Public Sub GetMCDTypeData(ByRef dataCol As Dictionary(Of String, Element),
                              category As BuiltInCategory)
        Dim col As IList(Of Element) = New FilteredElementCollector(m_doc) _
         .OfClass(GetType(FamilySymbol)) _
         .OfCategory(category).ToElements()
        Dim tmpcol As New Dictionary(Of String, Element)
        For Each item As FamilySymbol In col
            Dim family As Family = item.Family
            Dim itemFamily As Family = Nothing
            Dim key As String = family.Name
            '去除族名字括号
            If key.Contains("(") Then
                Dim index As Integer = key.LastIndexOf("("c)
                key = key.Substring(0, index)
            End If
            If dataCol.ContainsKey(key) Then
                itemFamily = dataCol(key)
            Else
                itemFamily = family
                dataCol.Add(key, itemFamily)
            End If
        Next
        '排序，CX在后
        For i As Integer = dataCol.Count - 1 To 0 Step -1
            ' Walking from the end lets Remove run without shifting the indexes still to be
            ' visited; the CX keys therefore enter tmpcol in reverse of their order in dataCol.
            Dim kv As KeyValuePair(Of String, Element) = dataCol.ElementAt(i)
            If kv.Key.Contains("CX") Then
                tmpcol.Add(kv.Key, kv.Value)
                dataCol.Remove(kv.Key)
            End If
        Next

        ' The remaining keys follow in their existing order.
        For Each item As KeyValuePair(Of String, Element) In dataCol
            If Not tmpcol.ContainsKey(item.Key) Then
                tmpcol.Add(item.Key, item.Value)
            End If
        Next
        dataCol = tmpcol
    End Sub

    ''' <summary>
    ''' Fills grddestData from grdSrcData for the non-special path: one result row per kept source
    ''' row, then the mapped source columns are copied with per-type rules. The last source row is
    ''' left out of every pass. Each pass filters rows through IsNeedRow in the same order, so
    ''' numRow advances in step with the rows created first.
    ''' </summary>
    Private Sub Loadgrddest()
        If Me.grdSrcData.Rows Is Nothing Then Exit Sub
        Dim col As New Collection
        ' Header name to result column index, starting at 1 because column 0 is the sequence
        ' column; the door, beam and column branches replace this map below.
        For i As Integer = 0 To headers.Length - 1
            col.Add(i + 1, headers(i))
        Next

        grddestData.Rows.Clear()
        ' Source columns from 2 whose header is set to a name rather than -无-.
        Dim selectColkeyIndexcol As New Collection
        For i As Integer = 2 To grdSrcData.ColumnCount - 1
            Dim value As String = grdSrcData.Columns(i).HeaderText
            If value.Length > 0 AndAlso value <> "-无-" Then
                selectColkeyIndexcol.Add(i)
            End If
        Next
        Dim index As Integer = 1
        ' Creates the result rows with their sequence numbers before any values are copied.
        For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
            If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
            grddestData.Rows.Add(index.ToString)
            index = index + 1
        Next

        '获取层号及其对象Key
        Dim floorNumCol As Collection = Nothing
        Dim levelstr() As String = Nothing
        ' When a source column is mapped to 层号 (floor number), the floor texts are read and passed
        ' to PiPeiClass.GetFloorNumCol. GetFloorLevels re-reads them with Revit floor elevations
        ' appended, and, since floorNumCol is a Collection, the label-to-floor-number overload of
        ' OrderByLeve runs. GetLevelstrs also writes empty strings into blank floor cells, which
        ' the ToString calls on 层号 below rely on.
        For j As Integer = 1 To selectColkeyIndexcol.Count
            Dim columnindex As Integer = selectColkeyIndexcol(j)
            Dim value As String = grdSrcData.Columns(columnindex).HeaderText
            If value = "层号" Then
                GetLevelstrs(grdSrcData, levelstr)
                Dim pp As New PiPeiClass
                pp.GetFloorNumCol(levelstr, floorNumCol)
                GetFloorLevels(grdSrcData, levelstr)
                OrderByLeve(levelstr, floorNumCol)
                Exit For
            End If
        Next
        Dim numRow As Integer = 0
        '对应门窗洞表
        If ComboBoxLX.Text.Contains("门窗洞表") Then
            ' Result header to 0-based result column for the door table. The size column answers
            ' to 尺寸, 宽 and 高, and (mm) is removed so 门窗洞底高 maps to its column.
            col = New Collection
            For i As Integer = 0 To grddestData.Columns.Count - 1
                If grddestData.Columns(i).HeaderText.Contains("尺寸") Then
                    col.Add(i, "尺寸")
                    col.Add(i, "宽")
                    col.Add(i, "高")
                Else
                    col.Add(i, grddestData.Columns(i).HeaderText.Replace("(mm)", ""))
                End If
            Next

            ' Keyword-to-class map for door, window and opening, used by GetMCDTypes.
            Dim ColClass As New Collection
            InitData(MCDHeadColumn.ClassTypeKeys, MCDHeadColumn.ClassTypes, ColClass)

            For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
                Dim bFirstValue As Boolean = True
                If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
                For j As Integer = 1 To selectColkeyIndexcol.Count
                    Dim columnindex As Integer = selectColkeyIndexcol(j)
                    Dim value As String = grdSrcData.Columns(columnindex).HeaderText
                    If Not col.Contains(value) Then Continue For
                    ' Width and height share the size cell: width is written before a * and height
                    ' after it, whatever order the columns come in. Example: width 900 then height
                    ' 2100 gives 900* and then 900*2100; height first gives *2100 and then
                    ' 900*2100.
                    If value = "宽" Or value = "高" Then
                        Dim v1 As Object = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                        Dim str1 As String = ""
                        If v1 IsNot Nothing Then
                            str1 = v1.ToString
                        End If
                        Dim v2 As Object = grddestData.Rows(numRow).Cells(col(value)).Value
                        Dim str2 As String = ""
                        If v2 IsNot Nothing Then
                            str2 = v2.ToString
                        End If
                        Dim str3 As String = ""
                        If str2 = "" Then
                            If value = "宽" Then
                                str3 = str1 & "*"
                            Else
                                str3 = "*" & str1
                            End If
                        Else
                            If (value = "宽") Then
                                str3 = str1 & str2
                            Else
                                str3 = str2 & str1
                            End If
                        End If
                        grddestData.Rows(numRow).Cells(col(value)).Value = str3
                        ' The source row index is stored once per result row, on the first mapped
                        ' value, and links the two grids for CellClick, btnDelete and
                        ' LoadGrddestByModification.
                        If bFirstValue Then
                            grddestData.Rows(numRow).Cells(0).Tag = i '第一行行号
                            bFirstValue = False
                        End If

                    ElseIf value = "门窗洞底高" Then
                        ' Sill height waits for the second pass, because its default depends on
                        ' the component type, which is set only after the row's values are copied.
                        Continue For
                    Else
                        If bFirstValue Then
                            grddestData.Rows(numRow).Cells(0).Tag = i '第一行行号
                            bFirstValue = False
                        End If
                        ' Floor numbers are copied as text.
                        If value = "层号" Then
                            Dim v1 As String = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                            grddestData.Rows(numRow).Cells(col(value)).Value = v1
                            Continue For
                        End If
                        grddestData.Rows(numRow).Cells(col(value)).Value = _
                            grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                    End If
                Next
                ' The component type comes from result column 1, the first header column, through
                ' GetMCDTypes; a row without that value gets no type.
                If grddestData.Rows(numRow).Cells(1).Value Is Nothing Then
                    numRow += 1
                Else
                    Dim v As String = GetMCDTypes(grddestData.Rows(numRow).Cells(1).Value.ToString,
                                                  ColClass)
                    grddestData.Rows(numRow).Cells("构件类型").Value = v
                    numRow += 1
                End If

            Next

            ' Second pass over the same kept rows fills sill height. A blank source value becomes
            ' 0 for a row typed 门 (door) and 800 for any other type; otherwise the source value is
            ' copied.
            numRow = 0
            For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
                Dim bFirstValue As Boolean = True
                If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
                For j As Integer = 1 To selectColkeyIndexcol.Count
                    Dim columnindex As Integer = selectColkeyIndexcol(j)
                    Dim value As String = grdSrcData.Columns(columnindex).HeaderText
                    If Not col.Contains(value) Then Continue For
                    If value = "门窗洞底高" Then
                        Dim ss As Object = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                        If ss Is Nothing Then
                            If grddestData.Rows(numRow).Cells(col("构件类型")).Value.ToString = "门" Then
                                grddestData.Rows(numRow).Cells(col(value)).Value = "0"
                            Else
                                grddestData.Rows(numRow).Cells(col(value)).Value = "800"
                            End If
                        Else
                            grddestData.Rows(numRow).Cells(col(value)).Value = _
                            grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                        End If
                    End If
                Next
                numRow += 1
            Next

        ElseIf ComboBoxLX.Text.Contains("梁表") Then
            ' Beam table: mapped values are copied by header name into 0-based result columns, and
            ' floor numbers are copied as text.
            Dim ColClass As New Collection
            InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, ColClass)
            col = New Collection
            For i As Integer = 0 To grddestData.Columns.Count - 1
                col.Add(i, grddestData.Columns(i).HeaderText)
            Next
            For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
                Dim bFirstValue As Boolean = True
                If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
                For j As Integer = 1 To selectColkeyIndexcol.Count
                    Dim columnindex As Integer = selectColkeyIndexcol(j)
                    Dim value As String = grdSrcData.Columns(columnindex).HeaderText
                    If Not col.Contains(value) Then Continue For

                    If bFirstValue Then
                        grddestData.Rows(numRow).Cells(0).Tag = i '第一行行号
                        bFirstValue = False
                    End If
                    If value = "层号" Then
                        Dim v1 As String = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                        grddestData.Rows(numRow).Cells(col(value)).Value = v1
                    Else
                        grddestData.Rows(numRow).Cells(col(value)).Value = _
                            grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                    End If
                Next
                If grddestData.Rows(numRow).Cells(1).Value Is Nothing Then
                    numRow += 1
                Else
                    numRow += 1
                End If
            Next
        ElseIf ComboBoxLX.Text.Contains("柱表") Then
            ' Column table: same copy rule as the beam table.
            col = New Collection
            For i As Integer = 0 To grddestData.Columns.Count - 1
                col.Add(i, grddestData.Columns(i).HeaderText)
            Next

            Dim ColClass As New Collection
            InitData(PoleHeadColumn.ClassTypeKeys, PoleHeadColumn.ClassTypes, ColClass)

            For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
                Dim bFirstValue As Boolean = True
                If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
                For j As Integer = 1 To selectColkeyIndexcol.Count
                    Dim columnindex As Integer = selectColkeyIndexcol(j)
                    Dim value As String = grdSrcData.Columns(columnindex).HeaderText
                    If Not col.Contains(value) Then Continue For

                    If bFirstValue Then
                        grddestData.Rows(numRow).Cells(0).Tag = i '第一行行号
                        bFirstValue = False
                    End If
                    If value = "层号" Then
                        Dim v1 As String = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                        grddestData.Rows(numRow).Cells(col(value)).Value = v1
                    Else
                        grddestData.Rows(numRow).Cells(col(value)).Value = _
                            grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                    End If
                Next
                If grddestData.Rows(numRow).Cells(1).Value Is Nothing Then
                    numRow += 1
                Else
                    numRow += 1
                End If
            Next
        Else
            ' Any other table type, including the foundation rebar table. Columns are looked up in
            ' the 1-based header map built at the start, with special handling for side bars and
            ' middle bars.
            For i As Integer = 0 To Me.grdSrcData.Rows.Count - 2
                Dim bFirstValue As Boolean = True
                If Not IsNeedRow(Me.grdSrcData.Rows(i), selectColkeyIndexcol) Then Continue For
                For j As Integer = 1 To selectColkeyIndexcol.Count
                    Dim columnindex As Integer = selectColkeyIndexcol(j)
                    Dim value As String = grdSrcData.Columns(columnindex).HeaderText
                    If Not col.Contains(value) Then Continue For

                    If bFirstValue Then
                        grddestData.Rows(numRow).Cells(0).Tag = i '第一行行号
                        bFirstValue = False
                    End If
                    If value = "层号" Then
                        Dim v1 As String = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                        grddestData.Rows(numRow).Cells(col(value)).Value = v1
                    Else
                        If value = "腰筋" Then
                            ' A 腰筋 (side bar) value with @ and neither G nor N gets G prefixed in
                            ' the source cell, and the common copy below then carries the prefixed
                            ' text across. Example: 4C12@200 becomes G4C12@200. Writing the source
                            ' cell also raises grdSrcData_CellValueChanged.
                            If grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value IsNot Nothing AndAlso
                        grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString.Contains("@") AndAlso
                        Not grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString.Contains("G") AndAlso
                        Not grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString.Contains("N") Then
                                '中部筋前面添加腰筋
                                grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value =
                                    "G" & grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                            End If
                        ElseIf value = "H边中部筋" OrElse value = "B边中部筋" Then
                            ' Middle-bar values for the H and B sides are normalised by ChangeStr.
                            ' When they contain a bracket, the bracket text is extracted; an empty
                            ' source cell leaves the result cell untouched.
                            If grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value Is Nothing Then Continue For
                            Dim valueStr = grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value.ToString
                            ChangeStr(valueStr)
                            If valueStr.Contains("(") Then
                                ' The greedy pattern keeps what lies between the last ( and the
                                ' closing ): 5C25(2C20) yields 2C20.
                                Dim str As String = System.Text.RegularExpressions.Regex.Replace(valueStr,
                                                                        "(.*\()(.*)(\).*)", "$2")
                                '判断字符串中是否包含汉字
                                If IsChinese(str) Then
                                    ' Bracket text containing Chinese characters is treated as a
                                    ' note: every bracketed part is removed and the rest is used,
                                    ' so 2C20(角部) becomes 2C20.
                                    Dim Tmpstr As String = System.Text.RegularExpressions.Regex.Replace(valueStr,
                                                                        "\([^\(]*\)", "")
                                    grddestData.Rows(numRow).Cells(col(value)).Value = Tmpstr
                                    Continue For
                                End If
                                '判断str是否含有数字A数字52B20或者36E24/36这样的形式
                                Dim regularStr As Regex = New Regex("\d{1,}(A|B|C|E|U|M|K|T|R)\d{1,}")
                                ' Bracket text of the digits-letter-digits form replaces the whole
                                ' value; otherwise the normalised full text is written.
                                If regularStr.IsMatch(str) Then
                                    grddestData.Rows(numRow).Cells(col(value)).Value = str
                                    Continue For
                                End If
                            End If
                            grddestData.Rows(numRow).Cells(col(value)).Value = valueStr
                            Continue For
                        End If

                        grddestData.Rows(numRow).Cells(col(value)).Value = _
                            grdSrcData.Rows(i).Cells(selectColkeyIndexcol(j)).Value
                    End If
                Next


                numRow += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Beam-table path for cells holding several tab-separated entries. Each source cell whose
    ''' first entry names a beam type becomes its own result row, holding the name, the floor number
    ''' of the active view's level and the fields sorted out by GetGjColByData. Result columns are
    ''' addressed through the 1-based header map.
    ''' </summary>
    Private Sub LoadGrddestBySpecialTable()
        grddestData.Rows.Clear()
        Dim col As New Collection
        For i As Integer = 0 To headers.Length - 1
            col.Add(i + 1, headers(i))
        Next


        '获取层号所在列
        Dim listFloors As List(Of FloorDefinition) = New List(Of FloorDefinition)
        ' The floor number is the Number of the floor definition whose element id equals the level
        ' RevitCPUClass.GetFloorLevel returns for the active view. With no match curLevelNum stays
        ' Nothing and the floor cell is left empty.
        listFloors = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(m_doc)
        Dim curLevel As Level = RevitCPUClass.GetFloorLevel(m_doc,
                                                             m_doc.ActiveView.GenLevel)
        Dim curLevelNum As String = Nothing
        For Each floor In listFloors
            If floor.mElementId.IntegerValue = curLevel.Id.IntegerValue Then
                curLevelNum = floor.Number
            End If
        Next


        Dim ColClass As New Collection
        InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, ColClass)


        For i As Integer = 0 To Me.grdSrcData.Rows.Count - 1

            For j As Integer = 2 To Me.grdSrcData.Columns.Count - 1
                Dim name = grdSrcData.Rows(i).Cells(j).Value
                If name Is Nothing OrElse String.IsNullOrEmpty(name.ToString) Then Continue For
                Dim values() As String = name.ToString.Split(vbTab)
                ' Single-entry cells are skipped, as are cells whose first entry GetGirderTypes
                ' does not recognise.
                If values.Length = 1 Then Continue For

                Dim girderType1 As String = GetGirderTypes(values(0).ToUpper, ColClass)
                If String.IsNullOrEmpty(girderType1) Then Continue For
                '
                grddestData.Rows.Add(New DataGridViewRow())
                ' The new row's sequence number is the row count right after adding it.
                grddestData.Rows(grddestData.Rows.Count - 1).Cells(0).Value = grddestData.Rows.Count
                grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("名称")).Value = values(0)
                grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("层号")).Value = curLevelNum

                '获取各属性
                For Each itemValue As String In values
                    ' Each entry, the name included, goes to GetGjColByData, which writes the
                    ' matching field into the last row.
                    GetGjColByData(itemValue, col)
                Next
            Next
        Next
    End Sub


    ''' <summary>
    ''' True when some name contains value, upper-cased, and that first occurrence is not followed
    ''' by a letter or digit. Example: with names KL10 and KL1 and value kl1, KL10 fails because 0
    ''' follows, and KL1 succeeds because the match ends the string. Names in the list are not
    ''' upper-cased.
    ''' </summary>
    Private Function IsExistFamilySymbol(beamNameList As List(Of String), value As String) As Boolean
        Dim valuestr = value.ToUpper
        Dim regularstr As Regex = New Regex("[A-Za-z0-9]")
        For Each item As String In beamNameList
            Dim str = item.ToString
            If str.Contains(valuestr) Then
                Dim index As Integer = str.IndexOf(valuestr)
                Dim nextindex As Integer = index + valuestr.Length
                If str.Length = nextindex Then
                    Return True
                Else
                    Dim strnext As String = str(nextindex)
                    If regularstr.IsMatch(strnext) Then
                        Continue For
                    End If
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sorts one tab entry into a field of the last result row. The entry goes to the first of 腰筋
    ''' (side bars), 箍筋 (stirrups) and 尺寸 (size) whose pattern it matches, and otherwise to the
    ''' longitudinal bars; an entry matching none is dropped.
    ''' </summary>
    Private Sub GetGjColByData(value As String, col As Collection)
        If regularYaoJin.IsMatch(value) Then
            value = regularYaoJin.Match(value).Value
            grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("腰筋")).Value = value
        ElseIf regularHGJ.IsMatch(value) Then
            grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("箍筋")).Value = value
        ElseIf regularSize.IsMatch(value) Then
            ' Size separators *, X and × become x before the size match is taken, so 300*700 is
            ' normalised to 300x700.
            value = value.ToString.Replace("*", "x")
            value = value.ToString.Replace("X", "x")
            value = value.ToString.Replace("×", "x")
            value = regularSize.Match(value).Value
            grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("尺寸")).Value = value
        Else
            ' Full-width semicolons become ASCII ones. Text before the first ; goes to 上部纵筋 (top
            ' bars) and the next part to 下部纵筋 (bottom bars), each only when it matches the
            ' longitudinal pattern; without a semicolon the match goes to the top bars.
            value = value.Replace("；", ";")
            If value.Contains(";") Then
                Dim values() As String = value.Split(";")
                If regularVGJ.IsMatch(values(0)) Then
                    values(0) = regularVGJ.Match(values(0)).Value
                    grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("上部纵筋")).Value = values(0)
                End If
                If regularVGJ.IsMatch(values(1)) Then
                    values(1) = regularVGJ.Match(values(1)).Value
                    grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("下部纵筋")).Value = values(1)
                End If
            Else
                If regularVGJ.IsMatch(value) Then
                    value = regularVGJ.Match(value).Value
                    grddestData.Rows(grddestData.Rows.Count - 1).Cells(col("上部纵筋")).Value = value
                End If
            End If
        End If
    End Sub

    '选择复选按钮
    Private Sub LoadGrddestByModification(Optional HeaderDic As Dictionary(Of Integer,
                                                    Integer) = Nothing,
                                          Optional item As FilterListBox = Nothing)

        ' Keeps grddestData in step with grdSrcData in three modes. HeaderDic set (a source cell
        ' edited) copies the edited value to linked rows. item set (a header pick) pushes the
        ' changed column and reconciles rows. Neither (a delete toggle) reconciles rows and clears
        ' unmapped columns. Source-grid handlers are detached first so the writes here do not
        ' re-enter, and AddHandlerCell reattaches them at the end of both branches.
        If Me.grdSrcData.Rows Is Nothing Then Exit Sub
        Dim headerChange As String = ""
        ' headerChange is the text picked in the drop-down. With no item it stays the empty
        ' string, which HeaderChangeWithData treats as a request to clear unmapped result columns.
        If item IsNot Nothing Then              '复选按钮（item）根据cellType选择数据转化成表源的数据格式
            Dim selectedIndexValue = item.SelectedIndex
            headerChange = item.Items(selectedIndexValue)
        End If
        '去除事件
        RemoveHandler Me.grdSrcData.CellValueChanged, AddressOf grdSrcData_CellValueChanged
        ' Detaches SelectedIndexChanged from every header drop-down.
        For i As Integer = 0 To Me.grdSrcData.Columns.Count - 1
            Dim colItem As DataGridViewColumn = grdSrcData.Columns(i)
            If TypeOf colItem.HeaderCell Is DataGridViewDropListColumnHeader Then
                Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(colItem.HeaderCell, DataGridViewDropListColumnHeader)
                RemoveHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
            End If
        Next
        RemoveHandler Me.grdSrcData.CellMouseUp, AddressOf grdSrcData_CellMouseUp

        ' Header name to result column. For the door table it comes from the result column labels,
        ' with the size column answering to 尺寸, 宽 and 高 and the mm suffix removed from sill
        ' height; for other tables it comes from headers, starting at 1.
        Dim col1 As Collection = New Collection
        If ComboBoxLX.Text = "门窗洞表" Then
            For i As Integer = 0 To Me.grddestData.Columns.Count - 1
                If grddestData.Columns(i).HeaderText = "尺寸(mmxmm)" Then
                    col1.Add(i, "尺寸")
                    col1.Add(i, "宽")
                    col1.Add(i, "高")
                ElseIf grddestData.Columns(i).HeaderText = "门窗洞底高(mm)" Then
                    col1.Add(i, "门窗洞底高")
                Else
                    col1.Add(i, grddestData.Columns(i).HeaderText)
                End If
            Next
        Else
            For i As Integer = 0 To headers.Length - 1
                col1.Add(i + 1, headers(i))
            Next
        End If


        ' Mapped source columns, the same set Loadgrddest uses.
        Dim col As New Collection
        For i As Integer = 2 To Me.grdSrcData.ColumnCount - 1
            Dim value As String = grdSrcData.Columns(i).HeaderText
            If value.Length > 0 AndAlso value <> "-无-" Then
                col.Add(i)
            End If
        Next
        ' Source rows whose delete box is not ticked, in ascending order and leaving out the last
        ' row; Nothing when all are ticked.
        Dim selectindex() As Integer = Nothing
        For i As Integer = 0 To grdSrcData.Rows.Count - 2
            If Not CBool(grdSrcData.Rows(i).Cells(1).Value) Then
                If selectindex Is Nothing Then
                    ReDim selectindex(0)
                Else
                    ReDim Preserve selectindex(selectindex.Length)
                End If
                selectindex(selectindex.Length - 1) = i
            End If
        Next
        '对原源表进行列头修改
        HeaderChangeWithData(headerChange, col1, col, selectindex)
        '
        Dim resultRowIndex() As Integer = Nothing
        ' The source row index of each result row, read from its Tag, in result row order. Rows
        ' without a numeric Tag, such as those added by btnAdd or btnCopy, are not listed.
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            If IsNumeric(grddestData.Rows(i).Cells(0).Tag) Then
                If resultRowIndex Is Nothing Then
                    ReDim resultRowIndex(0)
                Else
                    ReDim Preserve resultRowIndex(resultRowIndex.Length)
                End If
                resultRowIndex(resultRowIndex.Length - 1) = Me.grddestData.Rows(i).Cells(0).Tag
            End If
        Next
        '
        If HeaderDic IsNot Nothing Then
            ' Cell-edit mode: for each edited mapped column, result rows whose source index equals
            ' the edited row receive the new value.
            If resultRowIndex IsNot Nothing Then
                '如过结果行中有源表行索引，进行数据填入
                For Each colKey As Integer In col
                    If Not HeaderDic.ContainsKey(colKey) Then Continue For
                    For i = 0 To resultRowIndex.Length - 1
                        If Not HeaderDic.ContainsValue(resultRowIndex(i)) Then Continue For
                        Dim value = grdSrcData.Columns(colKey).HeaderText
                        grddestData.Rows(i).Cells(col1(value)).Value = _
                            grdSrcData.Rows(resultRowIndex(i)).Cells(colKey).Value
                    Next
                Next
            End If
            '重新添加事件
            AddHandlerCell()
        Else
            '列头修改的情况
            '比较已有的行索引和源数据中已有的行索引，可能出现添加行和删除行
            If resultRowIndex IsNot Nothing Then
                ' Backwards over the linked rows, a result row whose source row is no longer kept
                ' is removed; going backwards keeps the indexes still to be visited valid.
                For i As Integer = resultRowIndex.Length - 1 To 0 Step -1
                    If selectindex Is Nothing Then
                        grddestData.Rows.RemoveAt(0)
                        Exit For
                    End If
                    If selectindex.Contains(resultRowIndex(i)) Then Continue For
                    '删除
                    grddestData.Rows.RemoveAt(i)
                Next
            End If
            '添加行
            If selectindex IsNot Nothing Then
                ' Kept source rows not yet shown are added back, unless the user deleted them from
                ' the result (tagList) or IsNeedRow rejects them.
                For Each i In selectindex
                    '添加行
                    If resultRowIndex IsNot Nothing AndAlso resultRowIndex.Contains(i) Then Continue For
                    If tagList.Contains(i) Then Continue For
                    If Not IsNeedRow(Me.grdSrcData.Rows(i), col) Then Continue For

                    ' A source index beyond the largest one shown is appended at the end.
                    ' Otherwise the row is inserted before the first shown row with a larger
                    ' source index. Example: shown sources {0, 2, 5} and restored row 3 give an
                    ' insert at position 2, before the row for 5, and 3 is appended to
                    ' resultRowIndex.
                    Dim resultIndex As Integer = -1
                    '
                    If resultRowIndex Is Nothing OrElse resultRowIndex.Max < i Then
                        '添加到最后

                        grddestData.Rows.Add(New DataGridView)
                        resultIndex = grddestData.Rows.Count - 1
                        If resultRowIndex Is Nothing Then
                            ReDim resultRowIndex(0)
                        Else
                            ReDim Preserve resultRowIndex(resultRowIndex.Length)
                        End If
                        resultRowIndex(resultRowIndex.Length - 1) = i
                    Else
                        Array.Sort(resultRowIndex)
                        For t As Integer = 0 To resultRowIndex.Length - 1
                            If i < resultRowIndex(t) Then
                                grddestData.Rows.Insert(t, New Object() {})
                                resultIndex = t
                                ReDim Preserve resultRowIndex(resultRowIndex.Length)
                                resultRowIndex(resultRowIndex.Length - 1) = i
                                Exit For
                            End If
                        Next
                    End If
                    '开始设置
                    If resultIndex = -1 Then Continue For
                    ' The new row is filled by the table-type rule; the foundation rebar table
                    ' uses BaseTableDataChange.
                    Select Case ComboBoxLX.Text
                        Case "门窗洞表", "柱表", "梁表"
                            ElemnetTableDataChange(headerChange, col1, col, i, resultIndex)
                        Case "基础钢筋表"
                            BaseTableDataChange(col1, col, i, resultIndex)
                    End Select
                Next
            End If
            '源表的列菜单修改
            HeaderChangeToTableData(item, headerChange)

            ' Sequence numbers are rewritten after rows were removed or inserted.
            For i As Integer = 0 To Me.grddestData.Rows.Count - 1
                grddestData.Rows(i).Cells(0).Value = i + 1
            Next

            '重新添加事件
            AddHandlerCell()
        End If

    End Sub

    '复选按钮赋（1序号\0删除状态）值
    Private Sub HeaderChangeToTableData(item As FilterListBox, headerChange As String)
        ' Applies a header pick to the source grid: the column whose drop-down Tag equals the
        ' picking list's Tag gets the new name as header and selection. If the name is one of
        ' headers, the first other column already carrying it is reset to -无-. The result column
        ' with that header is then refilled from the picked column, row by row position.
        Dim selectColumnIndex As Integer = -1
        If Not String.IsNullOrEmpty(headerChange) Then
            '列修改
            For i As Integer = 0 To Me.grdSrcData.Columns.Count - 1
                Dim col As DataGridViewColumn = grdSrcData.Columns(i)
                If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(col.HeaderCell, DataGridViewDropListColumnHeader)
                    ' SelectedIndexChanged is detached while the selection is set in code, so this
                    ' does not fire another header change.
                    If CType(colHeader.dropDownListBox.Tag, Integer) = CType(item.Tag, Integer) Then
                        '源表的列菜单修改
                        RemoveHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        colHeader.dropDownListBox.SelectedItem = headerChange
                        col.HeaderText = headerChange


                        AddHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        If headers.Contains(headerChange) Then

                            selectColumnIndex = i
                        End If
                        Exit For
                    End If
                End If
            Next

            If selectColumnIndex <> -1 Then
                Dim issetbyme As Boolean = False
                For i As Integer = 0 To Me.grdSrcData.Columns.Count - 1
                    Dim col As DataGridViewColumn = grdSrcData.Columns(i)
                    '将其他同名的已有名称置为无
                    If col.HeaderText = headerChange AndAlso selectColumnIndex <> i Then
                        If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                            Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(col.HeaderCell, DataGridViewDropListColumnHeader)
                            RemoveHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged

                            grdSrcData.Columns(i).HeaderText = "-无-"
                            colHeader.dropDownListBox.SelectedItem = "-无-"
                            AddHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                            issetbyme = True
                            Exit For
                        End If
                    End If
                Next

                '如果已有改数据的程序产生，更新目标数据
                If issetbyme Then
                    '修改table值
                    RemoveHandler Me.grddestData.CellValueChanged, AddressOf grddestData_CellValueChanged
                    ' grddestData_CellValueChanged is detached while values are copied, so the
                    ' size normalisation does not run on each write.
                    For j As Integer = 0 To Me.grddestData.Columns.Count - 1
                        Dim col As DataGridViewColumn = Me.grddestData.Columns(j)
                        If col.HeaderText <> headerChange Then Continue For
                        For k As Integer = 0 To Me.grddestData.Rows.Count - 1
                            ' Row k of the result takes row k of the source; result rows past the
                            ' end of the source grid are left alone.
                            If k > Me.grdSrcData.Rows.Count - 1 Then
                                Exit For
                            End If
                            Me.grddestData.Rows(k).Cells(j).Value = grdSrcData.Rows(k).Cells(selectColumnIndex).Value
                        Next
                        Exit For
                    Next
                    AddHandler Me.grddestData.CellValueChanged, AddressOf grddestData_CellValueChanged
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one re-mapped source column into the result grid. When no source column carries
    ''' headerChange, it blanks result columns whose header is no longer mapped. For a checkbox
    ''' toggle headerChange is the empty string, which passes the Nothing test here but fails the
    ''' IsNullOrEmpty test below, so the blanking branch runs.
    ''' </summary>
    Private Sub HeaderChangeWithData(headerChange As String, col As Collection, columnIndxCol As Collection, selectIndex() As Integer)
        Dim selectdestIndex() As Integer = Nothing
        If headerChange IsNot Nothing Then
            '列修改
            For k As Integer = 0 To Me.grddestData.Rows.Count - 1
                If IsNumeric(grddestData.Rows(k).Cells(0).Tag) Then
                    If selectdestIndex Is Nothing Then
                        ReDim selectdestIndex(0)
                    Else
                        ReDim Preserve selectdestIndex(selectdestIndex.Length)
                    End If
                    selectdestIndex(selectdestIndex.Length - 1) = grddestData.Rows(k).Cells(0).Tag
                End If
            Next
            '获取源表列头对应
            Dim datasrccol As New Dictionary(Of String, Integer)
            ' Source header name to the first column carrying it.
            For Each key As Integer In columnIndxCol
                Dim name = grdSrcData.Columns(key).HeaderText
                If Not datasrccol.ContainsKey(name) Then
                    datasrccol.Add(name, key)
                End If
            Next
            Dim SelectSrcColumnIndex As Integer = -1
            If Not String.IsNullOrEmpty(headerChange) AndAlso datasrccol.TryGetValue(headerChange, SelectSrcColumnIndex) Then
                ' With linked rows, the kept source rows are walked in order and rows not shown in
                ' the result are skipped. Values go to result rows 0, 1, 2 and on in turn, and the
                ' walk stops when the result rows run out.
                If selectdestIndex IsNot Nothing Then
                    Dim t As Integer = 0
                    For i As Integer = 0 To selectIndex.Length - 1
                        If t = Me.grddestData.Rows.Count Then Exit For
                        If Not selectdestIndex.Contains(selectIndex(i)) Then Continue For
                        If headerChange = "宽" Or headerChange = "高" Then
                            Dim v1 As Object = grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                            Dim str1 As String = ""
                            If v1 IsNot Nothing Then
                                str1 = v1.ToString
                            End If
                            Dim v2 As Object = grddestData.Rows(t).Cells(col(headerChange)).Value
                            Dim str2 As String = ""
                            If v2 IsNot Nothing Then
                                str2 = v2.ToString
                            End If
                            Dim str3 As String = ""
                            Dim index = -1
                            '获取长宽数组
                            Dim regularXlist As List(Of String) = str2.Split("X").ToList
                            ' Width and height are merged around an X. Width 900 into an empty
                            ' cell gives 900X, into X2100 gives 900X2100, and into 800X2100 gives
                            ' 900X2100. Height 2100 into 900X gives 900X2100, into 900X2000 gives
                            ' 900X2100, and into an empty cell gives X2100.
                            For j As Integer = regularXlist.Count - 1 To 0 Step -1
                                If String.IsNullOrEmpty(regularXlist(j)) Then
                                    regularXlist.RemoveAt(j)
                                End If
                            Next
                            If headerChange = "宽" Then
                                If str2.Contains("X") Then
                                    index = str2.LastIndexOf("X")
                                End If
                                If regularXlist.Count < 2 Then
                                    If index <> -1 AndAlso
                                        Not String.IsNullOrEmpty(str2) Then
                                        If index = 0 Then
                                            str3 = str1 & str2
                                        Else
                                            str3 = str1 & "X"
                                        End If
                                    Else
                                        str3 = str1 & "X"
                                    End If
                                ElseIf regularXlist.Count = 2 Then
                                    If index <> 0 AndAlso index <> str2.Length - 1 Then
                                        str3 = str1 & "X" & regularXlist(1)
                                    Else
                                        str3 = str1 & "X"
                                    End If
                                Else
                                    str3 = str1 & "X"
                                End If
                            ElseIf headerChange = "高" Then
                                If str2.Contains("X") Then
                                    index = str2.IndexOf("X")
                                End If
                                If regularXlist.Count < 2 Then
                                    If index <> -1 AndAlso
                                        Not String.IsNullOrEmpty(str2) Then
                                        If index = str2.Length - 1 Then
                                            str3 = str2 & str1
                                        Else
                                            str3 = "X" & str1
                                        End If
                                    Else
                                        str3 = "X" & str1
                                    End If
                                ElseIf regularXlist.Count = 2 Then
                                    If index <> 0 AndAlso index <> str2.Length - 1 Then
                                        str3 = regularXlist(0) & "X" & str1
                                    Else
                                        str3 = "X" & str1
                                    End If
                                Else
                                    str3 = "X" & str1
                                End If
                            End If
                            ' Nothing is written when both the source value and the current size
                            ' text are empty.
                            If str1 <> "" OrElse str2 <> "" Then
                                grddestData.Rows(t).Cells(col(headerChange)).Value = str3
                            End If
                            t = t + 1
                            Continue For
                        ElseIf headerChange = "门窗洞底高" Then
                            ' Sill height: a blank or empty source becomes 0 for a row typed 门
                            ' (door) and 800 otherwise.
                            Dim ss As Object = grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                            If ss Is Nothing OrElse String.IsNullOrEmpty(ss.ToString) Then
                                If grddestData.Rows(t).Cells(col("构件类型")).Value.ToString = "门" Then
                                    grddestData.Rows(t).Cells(col(headerChange)).Value = "0"
                                Else
                                    grddestData.Rows(t).Cells(col(headerChange)).Value = "800"
                                End If
                            Else
                                grddestData.Rows(t).Cells(col(headerChange)).Value = _
                                    grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                            End If
                            t = t + 1
                            Continue For
                        End If
                        grddestData.Rows(t).Cells(col(headerChange)).Value = _
                                grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                        t = t + 1
                    Next
                Else
                    ' Without linked rows, result row i takes the i-th kept source row by
                    ' position, until either list runs out.
                    For i As Integer = 0 To Me.grddestData.Rows.Count - 1
                        If i > selectIndex.Length - 1 Then
                            Exit For
                        End If
                        If headerChange = "宽" Or headerChange = "高" Then
                            Dim v1 As Object = grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                            Dim str1 As String = ""
                            If v1 IsNot Nothing Then
                                str1 = v1.ToString
                            End If
                            Dim v2 As Object = grddestData.Rows(i).Cells(col(headerChange)).Value
                            Dim str2 As String = ""
                            If v2 IsNot Nothing Then
                                str2 = v2.ToString
                            End If
                            Dim str3 As String = ""
                            Dim index = -1
                            '获取长宽数组
                            Dim regularXlist As List(Of String) = str2.Split("X").ToList
                            For j As Integer = regularXlist.Count - 1 To 0 Step -1
                                If String.IsNullOrEmpty(regularXlist(j)) Then
                                    regularXlist.RemoveAt(j)
                                End If
                            Next
                            If headerChange = "宽" Then
                                If str2.Contains("X") Then
                                    index = str2.LastIndexOf("X")
                                End If
                                If regularXlist.Count < 2 Then
                                    If index <> -1 AndAlso
                                        Not String.IsNullOrEmpty(str2) Then
                                        If index = 0 Then
                                            str3 = str1 & str2
                                        Else
                                            str3 = str1 & "X"
                                        End If
                                    Else
                                        str3 = str1 & "X"
                                    End If
                                ElseIf regularXlist.Count = 2 Then
                                    If index <> 0 AndAlso index <> str2.Length - 1 Then
                                        str3 = str1 & "X" & regularXlist(1)
                                    Else
                                        str3 = str1 & "X"
                                    End If
                                Else
                                    str3 = str1 & "X"
                                End If
                            ElseIf headerChange = "高" Then
                                If str2.Contains("X") Then
                                    index = str2.IndexOf("X")
                                End If

                                If regularXlist.Count < 2 Then
                                    If index <> -1 AndAlso
                                        Not String.IsNullOrEmpty(str2) Then
                                        If index = str2.Length - 1 Then
                                            str3 = str2 & str1
                                        Else
                                            str3 = "X" & str1
                                        End If
                                    Else
                                        str3 = "X" & str1
                                    End If
                                ElseIf regularXlist.Count = 2 Then
                                    If index <> 0 AndAlso index <> str2.Length - 1 Then
                                        str3 = regularXlist(0) & "X" & str1
                                    Else
                                        str3 = "X" & str1
                                    End If
                                Else
                                    str3 = "X" & str1
                                End If
                            End If
                            If str1 = "" AndAlso str2 = "" Then
                                Continue For
                            End If
                            grddestData.Rows(i).Cells(col(headerChange)).Value = str3
                        Else
                            grddestData.Rows(i).Cells(col(headerChange)).Value = _
                            grdSrcData.Rows(selectIndex(i)).Cells(SelectSrcColumnIndex).Value
                        End If

                    Next
                End If
            Else
                '清空该列数据
                For i As Integer = 0 To headers.Length - 1
                    ' Blanking: each header with no mapped source column has its result column
                    ' cleared. 宽 and 高 are exempt when the table has a 尺寸 header, and 尺寸 is exempt
                    ' when both 宽 and 高 are mapped.
                    If datasrccol.ContainsKey(headers(i)) Then
                        Continue For
                    End If
                    If headers.Contains("尺寸") AndAlso (headers(i) = "宽" OrElse headers(i) = "高") Then
                        Continue For
                    Else
                        If headers(i) = "尺寸" AndAlso datasrccol.ContainsKey("宽") AndAlso datasrccol.ContainsKey("高") Then
                            Continue For
                        End If
                        For t As Integer = 0 To Me.grddestData.Rows.Count - 1
                            Me.grddestData.Rows(t).Cells(col(headers(i))).Value = Nothing
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    '按cadtype将支持转换为LxCADType格式文法数据
    Private Sub ElemnetTableDataChange(headerChange As String, col As Collection, columnIndxCol As Collection, sindex As Integer, rowindex As Integer)
        ' Fills one result row (rowindex) from one source row (sindex) for the door, beam and
        ' column tables. The class map of the selected type is used at the end to set the
        ' component type from the first header column.
        Dim classTypeKeys() As String = Nothing '用来分类类型

        Dim ColClass As Collection = Nothing
        '初始化分类的类型
        If ComboBoxLX.Text.Contains("门窗洞表") Then
            classTypeKeys = MCDHeadColumn.ClassTypeKeys
            InitData(MCDHeadColumn.ClassTypeKeys, MCDHeadColumn.ClassTypes, ColClass)
        ElseIf ComboBoxLX.Text.Contains("梁表") Then
            classTypeKeys = GirderHeadColumn.ClassTypeKeys
            InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, ColClass)
        ElseIf ComboBoxLX.Text.Contains("柱表") Then
            classTypeKeys = PoleHeadColumn.ClassTypeKeys
            InitData(PoleHeadColumn.ClassTypeKeys, PoleHeadColumn.ClassTypes, ColClass)
        End If
        Dim bFirstValue As Boolean = True
        For j As Integer = 1 To columnIndxCol.Count
            Dim columnindex As Integer = columnIndxCol(j)
            Dim value As String = grdSrcData.Columns(columnindex).HeaderText
            If Not col.Contains(value) Then Continue For
            '行号只有第一行更新一次
            If bFirstValue Then
                ' The source row index is stored on the first mapped value, so the new row stays
                ' linked.
                grddestData.Rows(rowindex).Cells(0).Tag = sindex '第一行行号
                bFirstValue = False
            End If
            If ComboBoxLX.Text.Contains("门窗洞表") Then
                ' Door-table width or height is merged into the size cell with the same X rules as
                ' HeaderChangeWithData; headerChange selects the width or height rule.
                If value = "宽" Or value = "高" Then
                    Dim v1 As Object = grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value
                    Dim str1 As String = ""
                    If v1 IsNot Nothing Then
                        str1 = v1.ToString
                    End If
                    Dim v2 As Object = grddestData.Rows(rowindex).Cells(col(value)).Value
                    Dim str2 As String = ""
                    If v2 IsNot Nothing Then
                        str2 = v2.ToString
                    End If
                    Dim str3 As String = ""
                    Dim index = -1
                    '获取长宽数组
                    Dim regularXlist As List(Of String) = str2.Split("X").ToList
                    For j2 As Integer = regularXlist.Count - 1 To 0 Step -1
                        If String.IsNullOrEmpty(regularXlist(j2)) Then
                            regularXlist.RemoveAt(j2)
                        End If
                    Next
                    If headerChange = "宽" Then
                        If str2.Contains("X") Then
                            index = str2.LastIndexOf("X")
                        End If
                        If regularXlist.Count < 2 Then
                            If index <> -1 AndAlso
                                Not String.IsNullOrEmpty(str2) Then
                                If index = 0 Then
                                    str3 = str1 & str2
                                Else
                                    str3 = str1 & "X"
                                End If
                            Else
                                str3 = str1 & "X"
                            End If
                        ElseIf regularXlist.Count = 2 Then
                            If index <> 0 AndAlso index <> str2.Length - 1 Then
                                str3 = str1 & "X" & regularXlist(1)
                            Else
                                str3 = str1 & "X"
                            End If
                        Else
                            str3 = str1 & "X"
                        End If
                    ElseIf headerChange = "高" Then
                        If str2.Contains("X") Then
                            index = str2.IndexOf("X")
                        End If
                        If regularXlist.Count < 2 Then
                            If index <> -1 AndAlso
                                Not String.IsNullOrEmpty(str2) Then
                                If index = str2.Length - 1 Then
                                    str3 = str2 & str1
                                Else
                                    str3 = "X" & str1
                                End If
                            Else
                                str3 = "X" & str1
                            End If
                        ElseIf regularXlist.Count = 2 Then
                            If index <> 0 AndAlso index <> str2.Length - 1 Then
                                str3 = regularXlist(0) & "X" & str1
                            Else
                                str3 = "X" & str1
                            End If
                        Else
                            str3 = "X" & str1
                        End If
                    End If
                    grddestData.Rows(rowindex).Cells(col(value)).Value = str3
                    Continue For
                End If
            ElseIf value = "门窗洞底高" Then
                ' A Nothing source value becomes 0 when the row's component type is 门 and 800
                ' otherwise.
                Dim ss As Object = grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value
                If ss Is Nothing Then
                    If grddestData.Rows(rowindex).Cells(col("构件类型")).Value.ToString = "门" Then
                        grddestData.Rows(rowindex).Cells(col(value)).Value = "0"
                    Else
                        grddestData.Rows(rowindex).Cells(col(value)).Value = "800"
                    End If
                Else
                    grddestData.Rows(rowindex).Cells(col(value)).Value = _
                        grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value
                End If

                Continue For
            End If
            If value = "层号" Then
                Dim v1 As String = grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString
                grddestData.Rows(rowindex).Cells(col(value)).Value = v1
                Continue For
            Else
                grddestData.Rows(rowindex).Cells(col(value)).Value = _
                    grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value
            End If
        Next
        ' GetTypes returns the class of the first key in classTypeKeys found in the name, and the
        ' result goes to the last result column.
        If grddestData.Rows(rowindex).Cells(1).Value IsNot Nothing Then
            grddestData.Rows(rowindex).Cells(grddestData.ColumnCount - 1).Value = GetTypes(grddestData.Rows(rowindex).Cells(1).Value.ToString,
                                          ColClass, classTypeKeys)
        End If

    End Sub
    ''' <summary>
    ''' Fills one result row from one source row for the foundation rebar table, with the same
    ''' side-bar and middle-bar handling as the last branch of Loadgrddest. Middle-bar text always
    ''' goes through the bracket extraction. Regex.Replace returns its input when the pattern does
    ''' not match, so a value without brackets is written unchanged.
    ''' </summary>
    Private Sub BaseTableDataChange(col As Collection, columnIndxCol As Collection, sindex As Integer, rowindex As Integer)
        Dim bFirstValue As Boolean = True
        For j As Integer = 1 To columnIndxCol.Count
            Dim columnindex As Integer = columnIndxCol(j)
            Dim value As String = grdSrcData.Columns(columnindex).HeaderText
            If Not col.Contains(value) Then Continue For
            '行号只有第一行更新一次
            If bFirstValue Then
                grddestData.Rows(rowindex).Cells(0).Tag = sindex '第一行行号
                bFirstValue = False
            End If
            If value = "层号" Then
                Dim v1 As String = grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString
                grddestData.Rows(rowindex).Cells(col(value)).Value = v1
            Else
                ' G is prefixed in the source cell, and the copy at the end of the loop carries it
                ' to the result.
                If value = "腰筋" Then
                    If grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value IsNot Nothing AndAlso
                        grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString.Contains("@") AndAlso
                        Not grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString.Contains("G") AndAlso
                        Not grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString.Contains("N") Then
                        '中部筋前面添加腰筋
                        grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value =
                            "G" & grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString
                    End If
                ElseIf value = "H边中部筋" OrElse value = "B边中部筋" Then
                    If grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value Is Nothing Then Continue For
                    Dim valueStr = grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value.ToString
                    ChangeStr(valueStr)
                    Dim str As String = System.Text.RegularExpressions.Regex.Replace(valueStr,
                                                                    "(.*\()(.*)(\).*)", "$2")
                    '判断字符串中是否包含汉字
                    If IsChinese(str) Then
                        Dim Tmpstr As String = System.Text.RegularExpressions.Regex.Replace(valueStr,
                                                            "\([^\(]*\)", "")
                        grddestData.Rows(rowindex).Cells(col(value)).Value = Tmpstr
                        Continue For
                    End If
                    '判断str是否含有数字A数字52B20或者36E24/36这样的形式
                    Dim regularStr As Regex = New Regex("\d{1,}(A|B|C|E|U|M|K|T|R)\d{1,}")
                    If regularStr.IsMatch(str) Then
                        grddestData.Rows(rowindex).Cells(col(value)).Value = str
                        Continue For
                    Else
                        grddestData.Rows(rowindex).Cells(col(value)).Value = str
                        Continue For
                    End If
                End If
                grddestData.Rows(rowindex).Cells(col(value)).Value = _
                    grdSrcData.Rows(sindex).Cells(columnIndxCol(j)).Value
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reattaches the handlers LoadGrddestByModification detached: source cell edits,
    ''' SelectedIndexChanged on each header drop-down, and the mouse-up on the delete column.
    ''' </summary>
    Private Sub AddHandlerCell()
        AddHandler Me.grdSrcData.CellValueChanged, AddressOf grdSrcData_CellValueChanged
        For i As Integer = 0 To Me.grdSrcData.Columns.Count - 1
            Dim col As DataGridViewColumn = grdSrcData.Columns(i)
            If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                Dim colHeader As DataGridViewDropListColumnHeader = DirectCast(col.HeaderCell, DataGridViewDropListColumnHeader)
                AddHandler colHeader.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
            End If
        Next
        AddHandler Me.grdSrcData.CellMouseUp, AddressOf grdSrcData_CellMouseUp
    End Sub

    ''' <summary>
    ''' A row is used unless its delete box is ticked; a blank checkbox value converts to False and
    ''' counts as kept. With no mapped columns, no row is used.
    ''' </summary>
    Private Function IsNeedRow(row As DataGridViewRow,
                               columnIndxCol As Collection) As Boolean
        If CBool(row.Cells(1).Value) Then Return False '行删除状态
        If columnIndxCol Is Nothing OrElse columnIndxCol.Count = 0 Then Return False '过滤没有选中的行
        Return True
    End Function

    ''' <summary>
    ''' Maps full-width parentheses, square brackets and angle brackets to ASCII parentheses, so the
    ''' bracket patterns in the middle-bar handling see one form. Example: 2C20[4C22] becomes
    ''' 2C20(4C22).
    ''' </summary>
    Private Sub ChangeStr(ByRef strName As String)
        strName = strName.Replace("（", "(")
        strName = strName.Replace("）", ")")
        strName = strName.Replace("[", "(")
        strName = strName.Replace("]", ")")
        strName = strName.Replace("<", "(")
        strName = strName.Replace(">", ")")
    End Sub
    ''' <summary>
    ''' True when any character falls in the CJK range U+4E00 to U+9FA5; an empty string gives
    ''' False.
    ''' </summary>
    Private Function IsChinese(ByVal str_chinese As String) As Boolean
        Dim str_result As Boolean = False
        For i As Integer = 0 To str_chinese.Length - 1
            Dim reg As Regex = New Regex("[\u4e00-\u9fa5]")
            If (reg.IsMatch(str_chinese(i).ToString())) Then
                str_result = True
                Exit For
            End If
        Next
        Return str_result
    End Function
    ''' <summary>
    ''' Looks up the class of a door, window or opening name by the first of M, C and D it contains,
    ''' so a name with both M and C is classed by M. It returns an empty string for Nothing or when
    ''' none occurs.
    ''' </summary>
    Private Function GetMCDTypes(mcdName As String, mcdCol As Collection) As String
        If mcdName Is Nothing Then
            Return ""
        Else
            If mcdName.Contains("M") Then
                Return mcdCol("M").ToString
            ElseIf mcdName.Contains("C") Then
                Return mcdCol("C").ToString
            ElseIf mcdName.Contains("D") Then
                Return mcdCol("D").ToString
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' LL and KL are tested before DL and L because each of these codes contains L; KL2 maps
    ''' through KL and L3 through L.
    ''' </summary>
    Private Function GetGirderTypes(GirderName As String, GirderCol As Collection) As String
        If GirderName Is Nothing Then
            Return ""
        Else
            If GirderName.Contains("LL") Then
                Return GirderCol("LL").ToString
            ElseIf GirderName.Contains("KL") Then
                Return GirderCol("KL").ToString
            ElseIf GirderName.Contains("DL") Then
                Return GirderCol("DL").ToString
            ElseIf GirderName.Contains("L") Then
                Return GirderCol("L").ToString
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Column classes are looked up by KZ, GZ and GBZ in that order; GBZ does not contain GZ, so
    ''' the order does not hide it.
    ''' </summary>
    Private Function GetPoleTypes(PoleName As String, PoleCol As Collection) As String
        If PoleName Is Nothing Then
            Return ""
        Else
            If PoleName.Contains("KZ") Then
                Return PoleCol("KZ").ToString
            ElseIf PoleName.Contains("GZ") Then
                Return PoleCol("GZ").ToString
            ElseIf PoleName.Contains("GBZ") Then
                Return PoleCol("GBZ").ToString
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Generic lookup: the first key of ClassTypeKeys found in the name, in array order, selects
    ''' the class.
    ''' </summary>
    Private Function GetTypes(strName As String, typeCol As Collection, ClassTypeKeys() As String) As String
        If strName Is Nothing Then
            Return ""
        Else
            For Each key In ClassTypeKeys
                If strName.Contains(key) Then
                    Return typeCol(key).ToString
                End If
            Next
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Handler for every header drop-down; sender is the FilterListBox whose Tag identifies its
    ''' column.
    ''' </summary>
    Private Sub SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim item As FilterListBox = DirectCast(sender, FilterListBox)

        ' 忽略这次修改单元格内容的行为
        If item.SelectedItem Is Nothing Then
            Return
        End If
        ' Header-change mode of LoadGrddestByModification.
        LoadGrddestByModification(, item)

    End Sub

    Private Sub LoadColumHeader()

    End Sub
    ''' <summary>
    ''' Switching the table type resets headers and headerValue, refills the drop-down lists of
    ''' existing source columns, rebuilds the result columns and re-guesses source headers. The
    ''' result rows are not refilled here.
    ''' </summary>
    Public Sub ComboBoxLX_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxLX.SelectedIndexChanged
        Select Case ComboBoxLX.Text
            Case "基础钢筋表"
                headers = GJDLCTHeadColumn.ColumnHeaders
                headerValue = GJDLCTHeadColumn.RegularColumnValues
            Case "门窗洞表"
                headers = MCDHeadColumn.ColumnHeaders
                headerValue = MCDHeadColumn.RegularColumnValues
            Case "柱表"
                headers = PoleHeadColumn.ColumnHeaders
                headerValue = PoleHeadColumn.RegularColumnValues
            Case "梁表"
                headers = GirderHeadColumn.ColumnHeaders
                headerValue = GirderHeadColumn.RegularColumnValues
        End Select
        InitdgvColumn(headers, XMaxColumnCount)
        Initgrddest()
        SetColumnHeader()
    End Sub

    ''' <summary>
    ''' Picks the Revit writer for the table type, hands it this form through InitUI and calls
    ''' SaveInRevit; the foundation rebar table has no writer here.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Select Case ComboBoxLX.Text
            Case "门窗洞表"
                Dim chChange As New TableMCDChangeClass
                chChange.InitUI(Me)
                chChange.SaveInRevit()


            Case "柱表"
                Dim chChange As New TablePoleChangeClass
                chChange.InitUI(Me)
                chChange.SaveInRevit()

            Case "梁表"
                Dim chChange As New TableGriderChangeClass
                chChange.InitUI(Me)
                chChange.SaveInRevit()

        End Select
    End Function
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad

    End Sub

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    ''' <summary>
    ''' Collects what lies in the picked box and asks RebarChange.ComTableServer for the table
    ''' cells. Each element from AllLayerCol is converted to a graphics block, kept when its
    ''' bounding rectangle overlaps the box, and sorted into polylines or texts.
    ''' </summary>
    Private Function PickBoxData(pickBox As Autodesk.Revit.UI.Selection.PickedBox) As List(Of Cell)
        '文字图元对象
        Dim CmtCol As New List(Of TextObjectBlock)
        Dim CadObjCol As New List(Of PolyLineBlock)
        Dim satrtPT As XYZ = pickBox.Min
        Dim endPT As XYZ = pickBox.Max
        Dim boxLine As Line = Line.CreateBound(satrtPT, endPT)
        ' The box diagonal as a line yields a bounding rectangle in the same form as the drawing
        ' blocks, for the overlap test.
        Dim bklinemove As MBRDoubleVar = CADConvertClass.GetGraphyByElem(boxLine).DblMbr
        '
        For Each col As Collection In AllLayerCol
            For Each elem As Object In col
                Dim block As GraphicsBlock = CADConvertClass.GetGraphyByGJElem(elem)
                If block Is Nothing Then Continue For
                If Not OverlayClass.IsMbrOver(block.DblMbr, bklinemove) Then Continue For
                If TypeOf block Is PolyLineBlock Then
                    CadObjCol.Add(block)
                ElseIf TypeOf (block) Is TextObjectBlock Then
                    Dim cblock As TextObjectBlock = block
                    ' Text points are moved before the duplicate test, so texts are compared by
                    ' placed position; Replaced converts special symbols.
                    ChangeTextPtToCenter(cblock)
                    Replaced(cblock) '特殊符号转换
                    '过滤重复块
                    Dim isRepeated As Boolean = False
                    ' A text is dropped when one already kept has the same string and lies within
                    ' 2 units in both X and Y, which removes stacked copies of one label.
                    For Each textblock As TextObjectBlock In CmtCol
                        If textblock.TextStr = cblock.TextStr AndAlso
                            Math.Abs(textblock.X - cblock.X) < 2 AndAlso
                            Math.Abs(textblock.Y - cblock.Y) < 2 Then
                            isRepeated = True
                        End If
                    Next
                    If Not isRepeated Then
                        CmtCol.Add(cblock)
                    End If
                End If
            Next
        Next

        '
        Dim comtable As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, CadObjCol, CmtCol)
        ' These are the raw cells that DoTable later splits and numbers.
        Dim Cells As List(Of Cell) = comtable.GetAllTextCells()
        Return Cells
    End Function
    ''' <summary>
    ''' Builds the text's rectangle from its insertion point and angle, using MBR.XMax and MBR.YMax
    ''' as width and height. The text point moves to the point ComponentMath.GetOriginPtByMbr gives
    ''' for that rectangle's bounds; if no graphic can be built, the point is left as it was.
    ''' </summary>
    Private Sub ChangeTextPtToCenter(ByRef comtext As TextObjectBlock)
        Dim xlength As Double = comtext.MBR.XMax
        Dim ylength As Double = comtext.MBR.YMax
        Dim pts(4) As PointDouble
        pts(0) = New PointDouble(comtext.X, comtext.Y)
        pts(1) = ComponentMath.GetExtendPt(pts(0), comtext.Angle, xlength)
        pts(2) = ComponentMath.GetExtendPt(pts(1), comtext.Angle + 90, ylength)
        pts(3) = ComponentMath.GetExtendPt(pts(0), comtext.Angle + 90, ylength)
        pts(4) = pts(0)

        Dim gph As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts)
        If gph Is Nothing Then Exit Sub
        Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(gph.DblMbr)
        comtext.X = pt.X
        comtext.Y = pt.Y
    End Sub

    '按楼层关系排序 并 获取对应的楼层信息
    Private Sub OrderByLeve(levelstr() As String,
                            ByRef floorNumCol As Collection)
        ' Builds floorNumCol, mapping each floor label to a relative floor number. Labels split on
        ' ~ keep both ends of a range. Single labels containing 高 are skipped, and one containing
        ' 号 sets every result to -1. Labels are ordered by value, with 基础 or 地下室 (foundation or
        ' basement) at -100, 屋面 (roof) at 500 and other text at 0.
        floorNumCol = New Collection
        If levelstr Is Nothing Then Exit Sub
        Dim levelnums() As String = Nothing
        Dim isFinalRule As Boolean = False
        Dim ValueCol As New Collection
        Dim orderNums() As Double
        For i As Integer = 0 To levelstr.Length - 1
            Dim key As String = levelstr(i)
            Dim keys() As String = key.Split("~")
            Dim indexByKey() As Integer = Nothing
            ' A single label that contains neither 高 nor 号 and appears again is skipped, so each
            ' label is listed once.
            If keys.Length = 1 Then
                If keys(0).Contains("高") Then
                    Continue For
                ElseIf keys(0).Contains("号") Then
                    isFinalRule = True
                Else
                    If ValueCol.Contains(keys(0)) Then
                        Continue For
                    End If
                    ValueCol.Add(keys(0), keys(0))
                    If levelnums Is Nothing Then
                        ReDim levelnums(0)
                    Else
                        ReDim Preserve levelnums(levelnums.Length)
                    End If
                    levelnums(levelnums.Length - 1) = keys(0)
                End If
            ElseIf keys.Length = 2 Then
                If Not ValueCol.Contains(keys(0)) Then
                    ValueCol.Add(keys(0), keys(0))
                    If levelnums Is Nothing Then
                        ReDim levelnums(0)
                    Else
                        ReDim Preserve levelnums(levelnums.Length)
                    End If
                    levelnums(levelnums.Length - 1) = keys(0)
                End If
                If ValueCol.Contains(keys(1)) Then
                    Continue For
                End If
                ValueCol.Add(keys(1), keys(1))
                If levelnums Is Nothing Then
                    ReDim levelnums(0)
                Else
                    ReDim Preserve levelnums(levelnums.Length)
                End If
                levelnums(levelnums.Length - 1) = keys(1)
            End If
        Next

        If levelnums Is Nothing OrElse levelnums.Length = 0 Then Exit Sub
        ReDim orderNums(levelnums.Length - 1)
        ' A numeric label uses its own value as its order.
        For i As Integer = 0 To levelnums.Length - 1
            Dim itemstr As String = levelnums(i)
            Dim orderNum As Double = 0
            If IsNumeric(itemstr) Then
                orderNum = CDbl(itemstr)
            Else
                If itemstr.Contains("基础") OrElse itemstr.Contains("地下室") Then
                    orderNum = -100
                ElseIf itemstr.Contains("屋面") Then
                    orderNum = 500
                End If
            End If
            orderNums(i) = orderNum
        Next
        '排序
        For i As Integer = 0 To orderNums.Length - 2
            ' Exchange sort that moves each label together with its order value.
            For j As Integer = i To orderNums.Length - 1
                If orderNums(i) > orderNums(j) Then
                    Dim t As Double = orderNums(i)
                    orderNums(i) = orderNums(j)
                    orderNums(j) = t

                    Dim tstr As String = levelnums(i)
                    levelnums(i) = levelnums(j)
                    levelnums(j) = tstr
                End If
            Next
        Next

        Dim ints() As Integer = Nothing
        ReDim ints(orderNums.Length - 1)
        ' Relative numbers start at 1 on the first label with a non-negative order and rise by one
        ' for each new value, with values within 0.001 sharing a number. Example: labels 1~3, 基础
        ' and 屋面 sort to 基础, 1, 3, 屋面 with orders -100, 1, 3, 500, giving -1, 1, 2, 3.
        For i As Integer = 0 To orderNums.Length - 1
            If orderNums(i) < 0 Then
                Continue For
            End If
            Dim intIndex As Integer = 1
            ints(i) = intIndex
            If i > 0 Then
                For j As Integer = i - 1 To 0
                    If Math.Abs(orderNums(j + 1) - orderNums(j)) < 0.001 Then
                        ints(j) = intIndex
                    Else
                        intIndex = intIndex - 1
                        If intIndex = 0 Then
                            intIndex = -1
                        End If
                        ints(j) = intIndex
                    End If
                Next
            End If


            intIndex = 1
            For j As Integer = i + 1 To orderNums.Length - 1
                If Math.Abs(orderNums(j - 1) - orderNums(j)) < 0.001 Then
                    ints(j) = intIndex
                Else
                    intIndex = intIndex + 1
                    ints(j) = intIndex
                End If
            Next
            Exit For
        Next
        ' With a 号 label present, every label gets -1.
        If isFinalRule Then
            For i As Integer = 0 To ints.Length - 1
                ints(i) = -1
            Next
        End If

        ' Labels are unique keys here because ValueCol admitted each only once.
        For i As Integer = 0 To levelnums.Length - 1
            floorNumCol.Add(ints(i), levelnums(i))
        Next
    End Sub
    '获取层号
    Private Sub GetLevelstrs(grd As DataGridView, ByRef levelstrs() As String)
        ' Reads the text of the column headed 层号 for rows 0 to RowCount - 2 into levelstrs,
        ' writing an empty string into each blank cell on the way. With no such column or fewer
        ' than two rows, levelstrs is left as passed in.
        If grd Is Nothing OrElse grd.RowCount = 0 Then Exit Sub
        Dim selectLevelIndex As Integer = -1
        For i As Integer = 0 To grd.ColumnCount - 1
            If grd.Columns(i).HeaderText = "层号" Then
                selectLevelIndex = i
                Exit For
            End If
        Next
        If selectLevelIndex = -1 Then Exit Sub
        If grd.RowCount < 2 Then Exit Sub
        ReDim levelstrs(grd.RowCount - 2)
        For i As Integer = 0 To grd.RowCount - 2
            If grd.Rows(i).Cells(selectLevelIndex).Value Is Nothing Then
                grd.Rows(i).Cells(selectLevelIndex).Value = ""
            End If
            levelstrs(i) = grd.Rows(i).Cells(selectLevelIndex).Value.ToString
        Next
        If levelstrs Is Nothing OrElse levelstrs.Length = 0 Then

        End If
    End Sub
    ''' <summary>
    ''' Reads the 层号 texts as GetLevelstrs does, then appends Revit floor elevations in metres. If
    ''' the drawing's lowest label is a foundation or basement and its next label lies above Revit's
    ''' lowest elevation, elevations whose text differs from that lowest one are appended; otherwise
    ''' all of them are.
    ''' </summary>
    Private Sub GetFloorLevels(grd As DataGridView, ByRef levelstrs() As String)
        If grd Is Nothing OrElse grd.RowCount = 0 Then Exit Sub
        Dim selectLevelIndex As Integer = -1
        For i As Integer = 0 To grd.ColumnCount - 1
            If grd.Columns(i).HeaderText = "层号" Then
                selectLevelIndex = i
                Exit For
            End If
        Next
        If selectLevelIndex = -1 Then Exit Sub
        If grd.RowCount < 2 Then Exit Sub
        ReDim levelstrs(grd.RowCount - 2)
        For i As Integer = 0 To grd.RowCount - 2
            If grd.Rows(i).Cells(selectLevelIndex).Value Is Nothing Then
                grd.Rows(i).Cells(selectLevelIndex).Value = ""
            End If
            levelstrs(i) = grd.Rows(i).Cells(selectLevelIndex).Value.ToString
        Next
        If levelstrs Is Nothing OrElse levelstrs.Length = 0 Then Exit Sub
        '获取楼层信息
        Dim floorNums() As String = Nothing
        Dim listFloor As List(Of RevitLibIxreVik.FloorDefinition) = New List(Of FloorDefinition)
        listFloor = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(m_doc)
        Dim floorLevels() As Integer = Nothing
        For Each floorItem As RevitLibIxreVik.FloorDefinition In listFloor
            Dim levelItem As Level = m_doc.GetElement(floorItem.mElementId)
            ' Level.Elevation is in feet; multiplying by 304.8 gives millimetres and dividing by
            ' 1000 gives metres, so 10 feet becomes 3.048.
            Dim mElev = levelItem.Elevation
            mElev = mElev * 304.8 / 1000
            If floorNums Is Nothing Then
                ReDim floorNums(0)
            Else
                ReDim Preserve floorNums(floorNums.Length)
            End If
            ' Elevations are kept as text from ComponentMath.CTDbl, so they can be appended to the
            ' label list.
            floorNums(floorNums.Length - 1) = ComponentMath.CTDbl(mElev)
        Next
        '排序
        Dim orderLevelStr() As Double = Nothing
        ' The Double overload of OrderByLeve returns only the sorted order values.
        OrderByLeve(levelstrs, orderLevelStr)
        Dim orderFloorStr() As Double = Nothing
        OrderByLeve(floorNums, orderFloorStr)
        Dim OutOfCadLevelStr() As String = Nothing
        If orderLevelStr IsNot Nothing AndAlso orderLevelStr(0) = -100 Then
            If orderFloorStr IsNot Nothing Then
                If orderLevelStr(1) > orderFloorStr(0) Then
                    For i As Integer = 0 To floorNums.Length - 1
                        If floorNums(i) = orderFloorStr(0).ToString Then Continue For
                        If OutOfCadLevelStr Is Nothing Then
                            ReDim OutOfCadLevelStr(0)
                        Else
                            ReDim Preserve OutOfCadLevelStr(OutOfCadLevelStr.Length)
                        End If
                        OutOfCadLevelStr(OutOfCadLevelStr.Length - 1) = floorNums(i)
                    Next
                End If
            End If
        End If
        If OutOfCadLevelStr IsNot Nothing Then
            For j As Integer = 0 To OutOfCadLevelStr.Length - 1
                ReDim Preserve levelstrs(levelstrs.Length)
                levelstrs(levelstrs.Length - 1) = OutOfCadLevelStr(j)
            Next
        Else
            If floorNums IsNot Nothing Then
                For j As Integer = 0 To floorNums.Length - 1
                    ReDim Preserve levelstrs(levelstrs.Length)
                    levelstrs(levelstrs.Length - 1) = floorNums(j)
                Next
            End If
        End If

    End Sub
    '获取Levelstr的排序
    Private Sub OrderByLeve(levelstr() As String,
                            ByRef orderNums() As Double)
        ' Same label parsing and ordering as the Collection overload, returning the ascending
        ' order values; labels that are not numbers and name no foundation, basement or roof count
        ' as 0. Example: 2 and 基础 give {-100, 2}.
        If levelstr Is Nothing Then Exit Sub
        Dim levelnums() As String = Nothing
        Dim isFinalRule As Boolean = False
        Dim ValueCol As New Collection
        For i As Integer = 0 To levelstr.Length - 1
            Dim key As String = levelstr(i)
            Dim keys() As String = key.Split("~")
            Dim indexByKey() As Integer = Nothing
            If keys.Length = 1 Then
                If keys(0).Contains("高") Then
                    Continue For
                ElseIf keys(0).Contains("号") Then
                    isFinalRule = True
                Else
                    If ValueCol.Contains(keys(0)) Then
                        Continue For
                    End If
                    ValueCol.Add(keys(0), keys(0))
                    If levelnums Is Nothing Then
                        ReDim levelnums(0)
                    Else
                        ReDim Preserve levelnums(levelnums.Length)
                    End If
                    levelnums(levelnums.Length - 1) = keys(0)
                End If
            ElseIf keys.Length = 2 Then
                If Not ValueCol.Contains(keys(0)) Then
                    ValueCol.Add(keys(0), keys(0))
                    If levelnums Is Nothing Then
                        ReDim levelnums(0)
                    Else
                        ReDim Preserve levelnums(levelnums.Length)
                    End If
                    levelnums(levelnums.Length - 1) = keys(0)
                End If
                If ValueCol.Contains(keys(1)) Then
                    Continue For
                End If
                ValueCol.Add(keys(1), keys(1))
                If levelnums Is Nothing Then
                    ReDim levelnums(0)
                Else
                    ReDim Preserve levelnums(levelnums.Length)
                End If
                levelnums(levelnums.Length - 1) = keys(1)
            End If
        Next

        If levelnums Is Nothing OrElse levelnums.Length = 0 Then Exit Sub
        ReDim orderNums(levelnums.Length - 1)
        For i As Integer = 0 To levelnums.Length - 1
            Dim itemstr As String = levelnums(i)
            Dim orderNum As Double = 0
            If IsNumeric(itemstr) Then
                orderNum = CDbl(itemstr)
            Else
                If itemstr.Contains("基础") OrElse itemstr.Contains("地下室") Then
                    orderNum = -100
                ElseIf itemstr.Contains("屋面") Then
                    orderNum = 500
                End If
            End If
            orderNums(i) = orderNum
        Next
        '排序
        For i As Integer = 0 To orderNums.Length - 2
            For j As Integer = i To orderNums.Length - 1
                If orderNums(i) > orderNums(j) Then
                    Dim t As Double = orderNums(i)
                    orderNums(i) = orderNums(j)
                    orderNums(j) = t

                    Dim tstr As String = levelnums(i)
                    levelnums(i) = levelnums(j)
                    levelnums(j) = tstr
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Turns parallel arrays into a keyword map: each RegularColumnValues entry is split on commas,
    ''' and each part becomes a key for the header at the same index. Example: values a,b and c with
    ''' headers H1 and H2 give a and b to H1 and c to H2. Keywords must be unique across all
    ''' entries, since Collection.Add throws on a duplicate key.
    ''' </summary>
    Private Sub InitData(RegularColumnValues() As String, ColumnHeaders() As String,
                               ByRef Col As Collection)
        Col = New Collection
        For i As Integer = 0 To RegularColumnValues.Length - 1
            Dim value As String = RegularColumnValues(i)
            Dim keys() As String = value.Split(",")
            For j As Integer = 0 To keys.Length - 1
                Col.Add(ColumnHeaders(i), keys(j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each source data column, scans rows top down and takes the header of the first cell
    ''' whose text, with spaces removed, is a keyword; later matches in that column are ignored.
    ''' HeaderCol is keyed by column index as text, and columns with no match get no entry.
    ''' </summary>
    Private Sub GetHeaderColumn(RegularColumnValues() As String, ColumnHeaders() As String, grd As DataGridView,
              ByRef HeaderCol As Collection)
        Dim HeaderCheckCol As New Collection
        HeaderCol = New Collection
        InitData(RegularColumnValues, ColumnHeaders, HeaderCheckCol)

        Dim headerColName = ""
        For j As Integer = 2 To grd.ColumnCount - 1
            For i As Integer = 0 To grd.RowCount - 1
                If grd.Rows(i).Cells(j).Value Is Nothing Then Continue For
                Dim value As String = grd.Rows(i).Cells(j).Value.ToString
                value = value.Replace(" ", "")
                If HeaderCheckCol.Contains(value) Then
                    If HeaderCol.Contains(j.ToString) Then
                        Continue For
                    End If
                    HeaderCol.Add(HeaderCheckCol(value), j.ToString)
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' On close, cached state is handed to the first owner form set, in the order pole, beam,
    ''' door/window; with none set, a Cache event is raised on the shared handler.
    ''' </summary>
    Private Sub TableChangeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not Me.PoleForm Is Nothing Then
            Me.PoleForm.SetCache()
        ElseIf Not Me.BeamForm Is Nothing Then
            Me.BeamForm.SetCache()
        ElseIf Not Me.MCDForm Is Nothing Then
            Me.MCDForm.SetCache()
        Else
            FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.Cache)
        End If
    End Sub

    Private Sub btnReplace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        ' Reuses the open search-and-replace form found by name and restores its window. Otherwise
        ' a new one is bound to grdSrcData and shown with this form as owner.
        Dim SearchAndReplaceFm As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Item("SearchAndReplaceForm")
        If (SearchAndReplaceFm Is Nothing) OrElse SearchAndReplaceFm.IsDisposed Then
            Dim startForm As New SearchAndReplaceForm
            startForm.gridViewControl = Me.grdSrcData
            startForm.Init()
            Dim hwndAutoCAD As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            startForm.StartPosition = FormStartPosition.CenterScreen
            startForm.Show(Me)
        Else
            SearchAndReplaceFm.Activate()
            SearchAndReplaceFm.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Conversion is requested only when the result grid has rows; the form is passed to the shared
    ''' handler before the event is raised.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChange.Click
        If Me.grddestData Is Nothing OrElse Me.grddestData.RowCount = 0 Then Exit Sub
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.CadChangeRevit)

    End Sub

    Private Sub btnAreaAdd_Click(sender As Object, e As EventArgs) Handles btnAreaAdd.Click
        ' Requests another table area through the shared handler with this form attached.
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.TableAdd)
    End Sub

    ''' <summary>
    ''' Adds an empty result row numbered by the row count; it has no Tag, so it is not linked to
    ''' any source row.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        grddestData.Rows.Add(New DataGridViewRow())
        grddestData.Rows(grddestData.Rows.Count - 1).Cells(0).Value = grddestData.Rows.Count
    End Sub
    Private Sub btnAllClear_Click(sender As Object, e As EventArgs) Handles btnAllClear.Click
        ClearData()
    End Sub

    ''' <summary>
    ''' Resets the source grid, the result rows and the picked model. tagCount restarts at 1 and
    ''' tagList is emptied, so a new pick inherits no deleted rows or drop-down tags; headers and
    ''' the result columns are kept.
    ''' </summary>
    Private Sub ClearData()
        grdSrcData.Columns.Clear()
        grddestData.Rows.Clear()
        Me.listCells = Nothing
        Me.xtable = Nothing
        Me.ytable = Nothing
        tagCount = 1
        AllLayerCol = Nothing
        tagList = New List(Of Integer)
    End Sub
    ''' <summary>
    ''' Deletes every result row with at least one selected cell. Row indexes are gathered in
    ''' ascending order and removed from last to first so earlier indexes stay valid. Each removed
    ''' row's Tag goes into tagList so LoadGrddestByModification does not restore it, and the
    ''' remaining rows are renumbered.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If grddestData.ColumnCount <= 0 Or grddestData.RowCount <= 0 Then
            Exit Sub
        End If

        If grddestData.CurrentCell.ColumnIndex = -1 Or grddestData.CurrentCell.RowIndex = -1 Then
            Exit Sub

        End If
        Dim selectIndex() As Integer = Nothing
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            For j As Integer = 0 To Me.grddestData.Columns.Count - 1
                If Not grddestData.Rows(i).Cells(j).Selected Then Continue For
                If (selectIndex IsNot Nothing) AndAlso (selectIndex.Contains(i)) Then
                    Continue For
                End If
                If selectIndex Is Nothing Then
                    ReDim selectIndex(0)
                Else
                    ReDim Preserve selectIndex(selectIndex.Length)
                End If
                selectIndex(selectIndex.Length - 1) = i
                Exit For
            Next
        Next
        If selectIndex Is Nothing Then
            Exit Sub
        End If

        '删除行
        For j As Integer = selectIndex.Length - 1 To 0 Step -1
            tagList.Add(CType(grddestData.Rows(selectIndex(j)).Cells(0).Tag, Integer))
            grddestData.Rows.RemoveAt(selectIndex(j))
        Next
        If grddestData.Rows.Count <= 0 Then Exit Sub
        For k = 0 To grddestData.Rows.Count - 1
            grddestData.Rows(k).Cells(0).Value = k + 1
        Next
    End Sub

    Private Sub grdSrcData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdSrcData.KeyDown
        ' Ctrl+V with Control as the only modifier writes the whole clipboard text into every
        ' selected source cell; the text is not split across cells. Each write raises
        ' grdSrcData_CellValueChanged.
        If (e.Modifiers.CompareTo(Keys.Control) = 0) AndAlso (e.KeyCode = Keys.V) Then
            Dim str = Clipboard.GetText
            If String.IsNullOrEmpty(str) Then Exit Sub

            For i As Integer = 0 To Me.grdSrcData.RowCount - 1

                For j As Integer = 0 To Me.grdSrcData.ColumnCount - 1
                    If Not grdSrcData.Rows(i).Cells(j).Selected Then Continue For
                    grdSrcData.Rows(i).Cells(j).Value = str


                Next
            Next
        End If
    End Sub

    Private Sub grddestData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grddestData.KeyDown

        ' Same paste for the result grid; pasting into a column headed 尺寸 runs its separator
        ' normalisation.
        If (e.Modifiers.CompareTo(Keys.Control) = 0) AndAlso (e.KeyCode = Keys.V) Then
            Dim str = Clipboard.GetText
            If String.IsNullOrEmpty(str) Then Exit Sub
            For i As Integer = 0 To Me.grddestData.RowCount - 1

                For j As Integer = 0 To Me.grddestData.ColumnCount - 1
                    If Not grddestData.Rows(i).Cells(j).Selected Then Continue For
                    grddestData.Rows(i).Cells(j).Value = str
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clicks on the delete column toggle the checkbox of each selected delete cell, clear that
    ''' selection and commit the display. LoadGrddestByModification then reconciles the result rows
    ''' in checkbox mode. CellValueChanged is detached meanwhile, so the toggles are not treated as
    ''' cell edits.
    ''' </summary>
    Private Sub grdSrcData_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdSrcData.CellMouseUp

        If e.ColumnIndex <> 1 Then Return
        RemoveHandler Me.grdSrcData.CellValueChanged, AddressOf grdSrcData_CellValueChanged
        Dim AllRowIndex As New List(Of Integer)
        Dim SelectedIndex As New List(Of Integer)
        For i As Integer = 0 To Me.grdSrcData.RowCount - 1
            If grdSrcData.Rows(i).Cells(1).Selected Then
                Dim diccheckbox As DataGridViewCheckBoxCell = grdSrcData.Rows(i).Cells(1)
                If CBool(diccheckbox.Value) Then
                    diccheckbox.Value = False
                    AllRowIndex.Add(i)
                Else
                    diccheckbox.Value = True
                    AllRowIndex.Add(i)
                End If
            End If
        Next
        If SelectedIndex.Count = 1 Then
            Dim diccheckbox As DataGridViewCheckBoxCell = grdSrcData.Rows(SelectedIndex(0)).Cells(1)
            diccheckbox.Value = False
        End If
        For Each c In AllRowIndex
            grdSrcData.Rows(c).Cells(1).Selected = False
        Next


        grdSrcData.RefreshEdit()
        grdSrcData.Update()
        '源表的列菜单数据与目标表列菜单修改
        LoadGrddestByModification()
        AddHandler Me.grdSrcData.CellValueChanged, AddressOf grdSrcData_CellValueChanged

    End Sub

    Private Sub BtnSlip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSlip.Click
        ' The button text shows the panel state: ∧ when collapsed and ∨ when shown.
        Me.SplitContainer1.Panel2Collapsed = Not Me.SplitContainer1.Panel2Collapsed
        If Me.SplitContainer1.Panel2Collapsed Then
            Me.BtnSlip.Text = "∧"
        Else
            Me.BtnSlip.Text = "∨"
        End If
    End Sub

    Private Sub grdSrcData_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSrcData.CellValueChanged

        ' A source cell edit passes its column and row as a one-entry dictionary, so
        ' LoadGrddestByModification copies just that value into the linked result row; header-row
        ' events are ignored.
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        Dim HeaderDic As New Dictionary(Of Integer, Integer)
        HeaderDic.Add(e.ColumnIndex, e.RowIndex)
        LoadGrddestByModification(HeaderDic)
    End Sub

    Private Sub grddestData_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grddestData.CellValueChanged
        If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then Exit Sub
        ' In a column headed exactly 尺寸, the separators *, x and × become X, so 300*700 is stored
        ' as 300X700; other columns are left alone.
        If grddestData.Columns(e.ColumnIndex).HeaderText = "尺寸" Then
            Dim str = grddestData.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            If str IsNot Nothing Then
                str = str.ToString.Replace("*", "X")
                str = str.ToString.Replace("x", "X")
                str = str.ToString.Replace("×", "X")
            End If
            grddestData.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = str
        Else

        End If
    End Sub
    ''' <summary>
    ''' Clicking a result row selects the source row whose index is stored in the row's Tag and
    ''' scrolls it into view; a row without a Tag does nothing.
    ''' </summary>
    Private Sub grddestData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grddestData.CellClick
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        Me.grdSrcData.ClearSelection()
        Dim closeParAboveRowIndex = grddestData.Rows(e.RowIndex).Cells(0).Tag
        If closeParAboveRowIndex Is Nothing Then Exit Sub
        For i As Integer = 0 To Me.grdSrcData.Rows.Count - 1
            If CType(closeParAboveRowIndex, Integer) <> grdSrcData.Rows(i).Index Then Continue For
            grdSrcData.Rows(i).Selected = True
            '设置控件为可视
            grdSrcData.FirstDisplayedScrollingRowIndex = i
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Copies the values of the current result row into a new row inserted at the current index,
    ''' just above it. Tags are not copied, so the copy is not linked to a source row.
    ''' </summary>
    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        If grddestData.ColumnCount <= 0 Or grddestData.RowCount <= 0 Then
            Exit Sub
        End If

        If grddestData.CurrentCell.ColumnIndex = -1 Or grddestData.CurrentCell.RowIndex = -1 Then
            Exit Sub

        End If
        Dim newRow As New DataGridViewRow
        newRow.CreateCells(Me.grddestData)
        For j As Integer = 0 To Me.grddestData.Columns.Count - 1
            newRow.Cells(j).Value = grddestData.Rows(grddestData.CurrentCell.RowIndex).Cells(j).Value
        Next
        grddestData.Rows.Insert(grddestData.CurrentCell.RowIndex, newRow)
    End Sub

    ''' <summary>
    ''' Runs document changes on request: 1 loads the CX door and CX window families, and 2 calls
    ''' RevitDwgClass.SetSelectedDwgVisible(True). Each runs in its own transaction; exceptions
    ''' inside are caught and discarded, and Commit runs from the Finally block.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CType(obj, Integer) = 1 Then
            Dim trans As New Transaction(PubModule.m_doc, "get family")
            Try
                Try
                    trans.Start()
                    CreateDetailElement.GetFamily(m_doc, "CX门")
                    CreateDetailElement.GetFamily(m_doc, "CX窗")
                Catch ex As Exception

                End Try
            Finally
                trans.Commit()
            End Try
        ElseIf CType(obj, Integer) = 2 Then
            Dim trans As New Transaction(PubModule.m_doc, "visible")
            Try
                Try
                    trans.Start()
                    RevitDwgClass.SetSelectedDwgVisible(True)
                Catch ex As Exception
                End Try
            Finally
                trans.Commit()
            End Try
        End If
    End Sub
End Class
