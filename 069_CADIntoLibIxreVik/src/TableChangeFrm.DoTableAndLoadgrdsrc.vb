' Turns a list of cells with bounding rectangles into a grid and loads it into grdSrcData. Int
' picks the header set for the ComboBoxLX table type and calls DoTable. DoTable finds the grid
' lines, splits merged cells into unit cells and indexes them in Xtable and Ytable. Loadgrdsrc
' then writes Xtable rows into the grid, names the columns from the chosen headers, and flags
' duplicate or header-like rows. Int must run first, because Loadgrdsrc reads the headers, Xtable
' and XMaxColumnCount that it leaves behind.
Imports CadLib
Imports DataGridViewDropList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports FuncIxreVik
Imports GraphicsMathLib.ComponentMath

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata

    ''' <summary>
    ''' Read by DoTable: when checked, the table is built transposed, so each source column becomes
    ''' a grid row and the row and column counts are swapped.
    ''' </summary>
    Friend WithEvents rbHTableCheck As RadioButton

    ''' <summary>
    ''' Vertical grid-line x coordinates, sorted ascending and merged within 10 units; a unit cell
    ''' whose right edge matches xValues(j) gets ColumnIndex j+1.
    ''' </summary>
    Dim xValues() As Double
    ''' <summary>
    ''' Horizontal grid-line y coordinates, sorted descending, so RowIndex 1 is the top row.
    ''' </summary>
    Dim yValues() As Double
    Dim headers() As String '显示的表头
    Dim headerValue() As String '正则表头
    ''' <summary>
    ''' Int sets these for the column and beam rebar tables only; the foundation case leaves the
    ''' previous value in place.
    ''' </summary>
    Dim FieldNames() As String

    ''' <summary>
    ''' Stores the cells, picks the header arrays matching the ComboBoxLX text, then rebuilds Xtable
    ''' and Ytable; text that matches no case keeps whatever header arrays were set before.
    ''' </summary>
    Public Sub Int(ByVal list As List(Of RebarChange.Cell))
        ListCells = list
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                headers = GJPoleHeadColumn.ColumnHeaders_
                headerValue = GJPoleHeadColumn.RegularColumnValues_
                FieldNames = GJPoleHeadColumn.ColumnHeaderFieldNames
            Case "梁钢筋表"
                headers = GJGiderHeadColumn.ColumnHeaders_
                headerValue = GJGiderHeadColumn.RegularColumnValues_
                FieldNames = GJGiderHeadColumn.ColumnHeaderFieldNames
            Case "基础钢筋表"
                headers = GJDLCTHeadColumn.ColumnHeaders
                headerValue = GJDLCTHeadColumn.RegularColumnValues
        End Select

        DoTable(ListCells, Xtable, Ytable)
    End Sub

    ''' <summary>
    ''' Builds the table in four phases: collect grid lines, split merged cells, index unit cells,
    ''' then group them by row and column. Because the parameters are ByRef, the caller's list and
    ''' tables receive the rebuilt values; a Nothing or empty list returns with them unchanged.
    ''' </summary>
    Private Sub DoTable(ByRef ListCells As List(Of RebarChange.Cell), ByRef Xtable As Collection, ByRef Ytable As Collection)
        If ListCells Is Nothing OrElse ListCells.Count = 0 Then Return
        Dim ordervalue As Integer = 1
        xValues = Nothing
        yValues = Nothing
        Dim xOrder As New Collection
        Dim yOrder As New Collection
        ' The XMax and YMax edges are collected first, then a second pass adds the XMin and YMin
        ' edges; the rounded string keys in xOrder and yOrder stop the same edge being added
        ' twice.
        For index = 0 To ListCells.Count - 1
            Dim cell = ListCells(index)
            Dim xmax As String = CTDbl(cell.Union.DblMbr.XMax, 1)
            Dim ymax As String = CTDbl(cell.Union.DblMbr.YMax, 1)
            ' Each new distinct value grows the array by one slot through ReDim Preserve and is
            ' written to the last index.
            If Not xOrder.Contains(xmax) Then
                xOrder.Add(xmax, xmax)
                If xValues Is Nothing Then
                    ReDim xValues(0)
                Else
                    ReDim Preserve xValues(xValues.Length)
                End If
                xValues(xValues.Length - 1) = xmax
            End If
            If Not yOrder.Contains(ymax) Then
                yOrder.Add(ymax, ymax)
                If yValues Is Nothing Then
                    ReDim yValues(0)
                Else
                    ReDim Preserve yValues(yValues.Length)
                End If
                yValues(yValues.Length - 1) = ymax
            End If
        Next
        For index = 0 To ListCells.Count - 1
            Dim cell = ListCells(index)
            Dim xmin As String = CTDbl(cell.Union.DblMbr.XMin, 1)
            Dim ymin As String = CTDbl(cell.Union.DblMbr.YMin, 1)
            If Not xOrder.Contains(xmin) Then
                xOrder.Add(xmin, xmin)
                If xValues Is Nothing Then
                    ReDim xValues(0)
                Else
                    ReDim Preserve xValues(xValues.Length)
                End If
                xValues(xValues.Length - 1) = xmin
            End If
            If Not yOrder.Contains(ymin) Then
                yOrder.Add(ymin, ymin)
                If yValues Is Nothing Then
                    ReDim yValues(0)
                Else
                    ReDim Preserve yValues(yValues.Length)
                End If
                yValues(yValues.Length - 1) = ymin
            End If
        Next
        ' Exchange sort, ascending for x, so column numbers run left to right.
        For indexo = 0 To xValues.Length - 2
            For indexi = indexo + 1 To xValues.Length - 1
                If xValues(indexo) > xValues(indexi) Then
                    Dim value = xValues(indexo)
                    xValues(indexo) = xValues(indexi)
                    xValues(indexi) = value
                End If
            Next
        Next
        ' Descending for y, so row numbers run top to bottom.
        For indexo = 0 To yValues.Length - 2
            For indexi = indexo + 1 To yValues.Length - 1
                If yValues(indexo) < yValues(indexi) Then
                    Dim value = yValues(indexo)
                    yValues(indexo) = yValues(indexi)
                    yValues(indexi) = value
                End If
            Next
        Next
        ' Sorting must come first, because CheckOrderValues only compares each value with the last
        ' value it kept.
        CheckOrderValues(xValues)
        CheckOrderValues(yValues)

        ' Tolerance for matching a cell edge to a grid line; it equals the 10-unit merge gap in
        ' CheckOrderValues, so each edge matches at most about one line.
        Dim align = 10
        Dim newlistCell = New List(Of RebarChange.Cell)()


        ' Splits cells spanning several columns into one piece per column, each carrying the full
        ' text. Example: with xValues {0,100,250,400}, a cell from 100 to 400 matches XMax at
        ' index 3 and XMin at index 1, giving pieces 100–250 and 250–400.
        For index = 0 To ListCells.Count - 1
            Dim cell = ListCells(index)
            For xIndex = 0 To xValues.Length - 1
                If Math.Abs(cell.Union.DblMbr.XMax - xValues(xIndex)) < align Then
                    Dim hasXMax = False
                    For xIndex2 = xIndex - 1 To 0 Step -1
                        If Math.Abs(cell.Union.DblMbr.XMin - xValues(xIndex2)) < align Then
                            For xIndexlist = xIndex2 To xIndex - 1
                                Dim newcell As New RebarChange.Cell()
                                newcell.Text = cell.Text
                                newcell.tObjs = cell.tObjs
                                newcell.Union = New CadLib.UnionBlock()
                                newcell.Union.DblMbr.YMax = cell.Union.DblMbr.YMax
                                newcell.Union.DblMbr.YMin = cell.Union.DblMbr.YMin
                                newcell.Union.DblMbr.XMin = xValues(xIndexlist)
                                newcell.Union.DblMbr.XMax = xValues(xIndexlist + 1)
                                newlistCell.Add(newcell)
                            Next
                            hasXMax = True
                        End If
                    Next
                    ' Once a cell's right edge has matched a line and been split, later lines are
                    ' not tried.
                    If hasXMax Then Exit For
                End If
            Next
        Next
        ' Same split along y on the column pieces. With yValues {300,200,100,0}, a piece with YMax
        ' 200 and YMin 0 matches YMin at index 3 and YMax at index 1, giving pieces 200–100 and
        ' 100–0.
        Dim newlistCell2 = New List(Of RebarChange.Cell)()
        For index = 0 To newlistCell.Count - 1
            Dim cell = newlistCell(index)
            For yIndex = 0 To yValues.Length - 1
                If Math.Abs(cell.Union.DblMbr.YMin - yValues(yIndex)) < align Then
                    Dim hasmax = False
                    For yIndex2 = yIndex - 1 To 0 Step -1
                        If Math.Abs(cell.Union.DblMbr.YMax - yValues(yIndex2)) < align Then
                            For yIndexlist = yIndex2 To yIndex - 1
                                Dim newcell As New RebarChange.Cell()
                                newcell.Text = cell.Text
                                newcell.tObjs = cell.tObjs
                                newcell.Union = New CadLib.UnionBlock()
                                newcell.Union.DblMbr.XMax = cell.Union.DblMbr.XMax
                                newcell.Union.DblMbr.XMin = cell.Union.DblMbr.XMin
                                newcell.Union.DblMbr.YMin = yValues(yIndexlist + 1)
                                newcell.Union.DblMbr.YMax = yValues(yIndexlist)

                                newlistCell2.Add(newcell)
                            Next
                            hasmax = True
                        End If
                    Next
                    If hasmax Then Exit For
                End If
            Next
        Next
        ' From here on, only the unit pieces remain; cells whose edges matched no grid line were
        ' dropped by the two splits.
        ListCells = newlistCell2
        ' Indexes come from the right and top edges. Because a piece's XMax is never the first x
        ' line, ColumnIndex is at least 2, which lines up with grid column 2, the first data
        ' column after the serial and delete columns; RowIndex starts at 1.
        For index = 0 To ListCells.Count - 1
            Dim cell = ListCells(index)
            For xIndex2 = 0 To xValues.Length - 1
                If Math.Abs(cell.Union.DblMbr.XMax - xValues(xIndex2)) < align Then
                    cell.ColumnIndex = xIndex2 + 1
                    Exit For
                End If
            Next
            For yIndex = 0 To yValues.Length - 1
                If Math.Abs(cell.Union.DblMbr.YMax - yValues(yIndex)) < align Then
                    cell.RowIndex = yIndex + 1
                    Exit For
                End If
            Next
        Next
        Xtable = New Collection
        Ytable = New Collection
        ' Xtable is keyed by row number, holding cells keyed by column; Ytable is the reverse. For
        ' a repeated (row, column) key, the first cell is kept and later ones are skipped.
        If rbHTableCheck.Checked = False Then
            For index = 0 To ListCells.Count - 1
                Dim cell = ListCells(index)
                Dim rowCollection As Collection = Nothing
                If Xtable.Contains(cell.RowIndex.ToString) Then
                    rowCollection = Xtable(cell.RowIndex.ToString)
                Else
                    rowCollection = New Collection
                    Xtable.Add(rowCollection, cell.RowIndex.ToString)
                End If
                If rowCollection.Contains(cell.ColumnIndex.ToString) Then
                    Continue For
                Else
                    rowCollection.Add(cell, cell.ColumnIndex.ToString)
                End If
            Next
            For index = 0 To ListCells.Count - 1
                Dim cell = ListCells(index)
                Dim columnCollection As Collection = Nothing
                If Ytable.Contains(cell.ColumnIndex.ToString) Then
                    columnCollection = Ytable(cell.ColumnIndex.ToString)
                Else
                    columnCollection = New Collection
                    Ytable.Add(columnCollection, cell.ColumnIndex.ToString)
                End If
                If columnCollection.Contains(cell.RowIndex.ToString) Then
                    Continue For
                Else
                    columnCollection.Add(cell, cell.RowIndex.ToString)
                End If
            Next
            ' One fewer than the line count, since n lines bound n−1 columns or rows.
            XMaxColumnCount = xValues.Length - 1
            YMaxColumnCount = yValues.Length - 1
        Else
            ' Transposed layout. A cell at RowIndex 3, ColumnIndex 4 becomes grid row 3
            ' (ColumnIndex−1) and grid column 4 (RowIndex+1), so data still starts at column 2;
            ' the cell's own indexes are overwritten, and Ytable stays empty here.
            For index = 0 To ListCells.Count - 1
                Dim cell = ListCells(index)
                Dim rowCollection As Collection = Nothing
                If Xtable.Contains((cell.ColumnIndex - 1).ToString) Then
                    rowCollection = Xtable((cell.ColumnIndex - 1).ToString)
                Else
                    rowCollection = New Collection
                    Xtable.Add(rowCollection, (cell.ColumnIndex - 1).ToString)
                End If
                If rowCollection.Contains((cell.RowIndex + 1).ToString) Then
                    Continue For
                Else
                    Dim x As Integer = cell.ColumnIndex - 1
                    Dim y As Integer = cell.RowIndex + 1
                    cell.RowIndex = x
                    cell.ColumnIndex = y
                    rowCollection.Add(cell, y.ToString)
                End If
            Next
            ' Swapped, because rows and columns traded places.
            XMaxColumnCount = yValues.Length - 1
            YMaxColumnCount = xValues.Length - 1
        End If
    End Sub

    ''' <summary>
    ''' Drops each value lying within 10 of the last kept value, replacing the array in place.
    ''' Example: {0,5,12,100} keeps 0, skips 5, keeps 12 (12 away from 0) and keeps 100, giving
    ''' {0,12,100}.
    ''' </summary>
    Private Sub CheckOrderValues(ByRef Ordervalues As Double())
        If Ordervalues Is Nothing Then Return
        Dim listordervalue As Double() = Nothing
        For index = 0 To Ordervalues.Length - 1
            If listordervalue Is Nothing Then
                ReDim listordervalue(0)
                listordervalue(listordervalue.Length - 1) = Ordervalues(index)
            Else
                If Math.Abs(listordervalue(listordervalue.Length - 1) - Ordervalues(index)) < 10 Then Continue For
                ReDim Preserve listordervalue(listordervalue.Length)
                listordervalue(listordervalue.Length - 1) = Ordervalues(index)
            End If
        Next
        Ordervalues = listordervalue
    End Sub

    ''' <summary>
    ''' Fills grdSrcData from Xtable, one grid row per row key, with maxColumn setting the size of
    ''' each row's value array. Returns early when there are no cells or no rows.
    ''' </summary>
    Private Sub Loadgrdsrc(ByVal maxColumn As Integer, Optional IsLoading As Boolean = False)
        If ListCells Is Nothing Then Return
        If Xtable Is Nothing OrElse Xtable.Count = 0 Then Return
        ' When IsLoading is True, one fewer data column is prepared, and the duplicate and
        ' header-row checks further down are skipped.
        If IsLoading = False Then
            InitdgvColumn(headers, XMaxColumnCount)
        Else
            InitdgvColumn(headers, XMaxColumnCount - 1)
        End If
        rowIndexList = New List(Of String)
        ' Keys are tried from 1 to Xtable.Count; a number with no row collection is skipped.
        For xindex As Integer = 1 To Xtable.Count
            If Xtable.Contains(xindex.ToString) = False Then Continue For
            Dim xcollection As Collection = Xtable(xindex.ToString)
            ' Slot 0 holds the row's serial number (the row count before adding), slot 1 holds the
            ' delete check box, and later slots hold the cell text.
            Dim paramaterList(maxColumn) As Object
            paramaterList(0) = grdSrcData.Rows.Count.ToString()
            paramaterList(1) = False
            rowIndexList.Add(grdSrcData.Rows.Count.ToString())
            For index As Integer = 1 To xcollection.Count  '循环列
                ' A Cell lands at its own ColumnIndex. Any other item is treated by position: item
                ' 1 is ignored, item 2 equal to "True" sets the delete box, and item n goes to
                ' slot n−1.
                If TypeOf xcollection(index) Is RebarChange.Cell Then
                    paramaterList(DirectCast(xcollection(index), RebarChange.Cell).columnIndex) = DirectCast(xcollection(index), RebarChange.Cell).Text
                Else
                    If index = 1 Then
                        Continue For
                    End If
                    If index = 2 AndAlso xcollection(index).ToString() = "True" Then
                        paramaterList(1) = True
                    Else
                        paramaterList(index - 1) = xcollection(index).ToString()
                    End If
                End If
            Next
            grdSrcData.Rows.Add(paramaterList)
        Next
        ' For beam tables, SpecialTable decides isSpecialTable, and automatic header naming runs
        ' only when that flag is False.
        If ComboBoxLX.Text = "梁钢筋表" Then
            SpecialTable()
        End If
        If isSpecialTable = False OrElse ComboBoxLX.Text <> "梁钢筋表" Then
            SetColumnHeader()
        End If

        If IsLoading = False Then
            DeleteRepetitionData()
            DataExclude(headerValue, headers)
        End If

        '根据表头添加到字典
        HeadValueDic = New Dictionary(Of String, List(Of Integer))
        ' Maps each chosen header text to every column index that carries it, from column 2 on;
        ' columns still showing "-无-" are left out.
        For i As Integer = 2 To grdSrcData.Columns.Count - 1
            Dim head = grdSrcData.Columns(i).HeaderText
            If head = "-无-" Then
                Continue For
            End If
            Dim HeadList As New List(Of Integer)
            If HeadValueDic.ContainsKey(head) Then
                HeadList = HeadValueDic(head)
                HeadList.Add(i)
            Else
                HeadList.Add(i)
                HeadValueDic.Add(head, HeadList)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks header-like rows for deletion by ticking column 1. A row is marked once two of its
    ''' cells, with spaces removed, are keys in the collection built by InitData, or contain "类型" or
    ''' "编号".
    ''' </summary>
    Private Sub DataExclude(RegularColumnValues() As String, ColumnHeaders() As String)
        Dim kvlib As New Collection
        InitData(RegularColumnValues, ColumnHeaders, kvlib)
        Dim FriName As String = Nothing
        For Index As Integer = 0 To grdSrcData.RowCount - 1
            ' This local counter is separate from the form-level tagCount used by
            ' AddGrdSrcColumns.
            Dim tagCount As Integer = 0
            For i As Integer = 2 To grdSrcData.ColumnCount - 1
                If grdSrcData.Rows(Index).Cells(i).Value Is Nothing Then Continue For
                Dim v As String = grdSrcData.Rows(Index).Cells(i).Value.ToString
                v = v.Replace(" ", "")
                If kvlib.Contains(v) Then
                    tagCount += 1
                Else
                    If v.Contains("类型") OrElse v.Contains("编号") Then
                        tagCount += 1
                    End If
                End If
                If tagCount >= 2 Then
                    grdSrcData.Rows(Index).Cells(1).Value = True
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deletes later rows whose values match an earlier row in every key column, and removes their
    ''' serial numbers from rowIndexList. The key column names depend on the table type.
    ''' </summary>
    Private Sub DeleteRepetitionData()
        Dim header() = {"标高", "编号", "BxH(圆柱直径)"}
        Select Case ComboBoxLX.Text
            Case "梁钢筋表"
                '根据表头“编号”、“楼层号/标高”、“BxH梁截面”查找是否存在重复数据，存在则删除该列数据
                header = {"编号", "楼层号/标高", "BxH梁截面"}
        End Select
        Dim i As Integer = 0 '遍历首列数据
        ' A While loop is used because rows are removed during the scan; after a removal the same
        ' row i is compared again, since the rows below it have shifted up.
        While i <= grdSrcData.Rows.Count - 1
            Dim hasRemove As Boolean = False
            For k As Integer = i + 1 To grdSrcData.Rows.Count - 1 '查找次行以后的数据，看是否重复
                Dim z As Integer = 0
                Dim isInHeader As Boolean = False
                For z = 2 To grdSrcData.Columns.Count - 1
                    Dim rowHeader = grdSrcData.Columns(z).HeaderText
                    If header.Contains(rowHeader) Then
                        isInHeader = True
                        Dim iValue = grdSrcData.Rows(i).Cells(z).Value
                        Dim kValue = grdSrcData.Rows(k).Cells(z).Value
                        If iValue Is Nothing OrElse kValue Is Nothing Then
                            Exit For
                        End If
                        If iValue.ToString <> kValue.ToString Then
                            Exit For
                        End If
                    End If
                Next
                ' When every column is checked without an early exit, z ends at Columns.Count; a
                ' smaller z means a key value differed or was Nothing, so row k is not a
                ' duplicate.
                If z <= grdSrcData.Columns.Count - 1 Then
                    Continue For
                End If
                ' At least one key column is required, so a grid with none of the key headers
                ' deletes nothing.
                If isInHeader Then '重复则删除该data行k，继续下一轮循环
                    Dim data = grdSrcData.Rows(k).Cells(0).Value
                    If data IsNot Nothing Then
                        rowIndexList.Remove(data.ToString)
                    End If
                    grdSrcData.Rows.RemoveAt(k)

                    hasRemove = True
                    Exit For
                End If
            Next
            If hasRemove Then
                Continue While
            End If
            i += 1 '第一行无重复，遍历下一行
        End While
    End Sub

    ''' <summary>
    ''' Sets isSpecialTable when most non-empty cells hold tab-separated text whose first part
    ''' (upper-cased) is recognised by GetGirderTypes.
    ''' </summary>
    Private Sub SpecialTable()
        Dim Listtype = New Collection
        InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, Listtype)
        isSpecialTable = False
        ' Both counters start at 1, so the ratio never divides by zero; a grid with no non-empty
        ' cells gives 1/1 and is flagged special.
        Dim TaggingCount As Integer = 1
        Dim SumCount As Integer = 1
        For indexRow As Integer = 0 To grdSrcData.Rows.Count - 1  '行遍历
            For indexcolumn As Integer = 2 To grdSrcData.Columns.Count - 1  '列遍历
                Dim vlaue = grdSrcData.Rows(indexRow).Cells(indexcolumn).Value
                If vlaue Is Nothing OrElse String.IsNullOrEmpty(vlaue.ToString) Then
                    Continue For
                End If
                SumCount += 1
                ' A value with no tab counts toward SumCount but can never raise TaggingCount.
                Dim values() As String = vlaue.ToString.Split(vbTab)
                If values.Length = 1 Then Continue For
                Dim girderType = GetGirderTypes(values(0).ToUpper, Listtype)
                If String.IsNullOrEmpty(girderType) Then
                    Continue For
                Else
                    TaggingCount += 1
                End If
            Next
        Next
        ' Example: 9 non-empty cells with 6 recognised gives (1+6)/(1+9) = 0.7, which counts as
        ' special.
        If TaggingCount / SumCount >= 0.7 Then
            isSpecialTable = True
        End If
    End Sub

    ''' <summary>
    ''' If the grid already has columns, it makes sure columns 0 through ColumnCount+1 exist and
    ''' refills each drop-list header with "-无-" plus the names. Otherwise it builds the serial
    ''' column, the delete column and ColumnCount drop-list columns from scratch.
    ''' </summary>
    Private Sub InitdgvColumn(ByVal columnNames() As String, ByVal ColumnCount As Integer)
        ''首次加载dgv控件时
        If grdSrcData.ColumnCount > 0 Then
            ' The +1 upper bound covers the two fixed leading columns plus ColumnCount data
            ' columns; extra columns that already exist are left as they are.
            For i As Integer = 0 To ColumnCount + 1
                If i > grdSrcData.Columns.Count - 1 Then
                    AddGrdSrcColumns(columnNames)
                Else
                    Dim clo As DataGridViewColumn = grdSrcData.Columns(i)
                    If TypeOf clo.HeaderCell Is DataGridViewDropListColumnHeader Then
                        Dim headerCell As DataGridViewDropListColumnHeader = CType(clo.HeaderCell, DataGridViewDropListColumnHeader)
                        CType(headerCell.dropDownListBox, ListBox).Items.Clear()
                        CType(headerCell.dropDownListBox, ListBox).Items.Add("-无-")
                        For index As Integer = 0 To columnNames.Length - 1
                            CType(headerCell.dropDownListBox, ListBox).Items.Add(columnNames(index))
                        Next
                    End If
                End If
            Next
        Else
            grdSrcData.Columns.Clear()
            ' With zero data columns, the grid is left empty, without even the fixed columns.
            If ColumnCount = 0 Then Return
            Dim column0 As New DataGridViewTextBoxColumn()
            column0.HeaderText = "序号"
            column0.Width = 40
            column0.ReadOnly = True
            column0.Visible = False
            grdSrcData.Columns.Add(column0)
            '添加第二列，为复选框
            Dim column1 As New DataGridViewCheckBoxColumn()
            column1.HeaderText = "删除"
            column1.Width = 40
            grdSrcData.Columns.Add(column1)

            For i As Integer = 0 To ColumnCount - 1
                AddGrdSrcColumns(columnNames)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends one read-only data column whose header drop list offers "-无-" and every name. Its
    ''' SelectedIndexChanged handler is attached here.
    ''' </summary>
    Private Sub AddGrdSrcColumns(ByVal columnNames() As String)
        Dim column As New DataGridViewDropListTextBoxColumn
        If TypeOf column.HeaderCell Is DataGridViewDropListColumnHeader Then
            Dim headerCell As DataGridViewDropListColumnHeader = CType(column.HeaderCell, DataGridViewDropListColumnHeader)
            CType(headerCell.dropDownListBox, ListBox).Items.Add("-无-")
            For index As Integer = 0 To columnNames.Length - 1
                CType(headerCell.dropDownListBox, ListBox).Items.Add(columnNames(index))
            Next
            ' The list box is tagged with the running tagCount, giving each column a distinct tag.
            CType(headerCell.dropDownListBox, ListBox).Tag = tagCount
            CType(headerCell.dropDownListBox, ListBox).ScrollAlwaysVisible = False
            AddHandler CType(headerCell.dropDownListBox, ListBox).SelectedIndexChanged, AddressOf SelectedIndexChanged
        End If

        ' tagCount advances on every call, even when the header cell is not a drop-list header.
        tagCount += 1
        column.HeaderText = "-无-"
        column.Width = 100
        column.ReadOnly = True
        grdSrcData.Columns.Add(column)
    End Sub

    ''' <summary>
    ''' Strips tab and carriage-return characters from data cells, then asks GetHeaderColumn for a
    ''' header per column index and applies each one to the column header and its drop list.
    ''' </summary>
    Private Sub SetColumnHeader()
        Dim headerList = New Collection
        '去除数据中的tab
        For i As Integer = 0 To grdSrcData.Rows.Count - 1 '行遍历
            For j As Integer = 2 To grdSrcData.Columns.Count - 1 '列遍历
                Dim value = grdSrcData.Rows(i).Cells(j).Value
                If value Is Nothing OrElse String.IsNullOrEmpty(value.ToString) Then
                    Continue For
                End If
                grdSrcData.Rows(i).Cells(j).Value = value.ToString.Replace(vbTab, "").Replace(vbCr,
                                            "").Replace(vbCr, "")
            Next
        Next
        ' headerList is filled by GetHeaderColumn, keyed by the column index as a string.
        GetHeaderColumn(headerValue, headers, Me.grdSrcData, headerList)

        For clu As Integer = 2 To grdSrcData.ColumnCount - 1
            Dim clo As DataGridViewColumn = grdSrcData.Columns(clu)
            Dim headerCell As DataGridViewDropListColumnHeader = Nothing
            If TypeOf clo.HeaderCell Is DataGridViewDropListColumnHeader Then
                headerCell = CType(clo.HeaderCell, DataGridViewDropListColumnHeader)
                ' The handler is detached while the drop-list selection is set from code, so
                ' SelectedIndexChanged does not fire for it; it is reattached at the end of the
                ' loop.
                RemoveHandler CType(headerCell.dropDownListBox, ListBox).SelectedIndexChanged,
                                      AddressOf SelectedIndexChanged
            End If
            ' Columns with no entry in headerList keep their current header text.
            If headerList.Contains(clu.ToString) Then
                CType(grdSrcData.Columns(clu), DataGridViewTextBoxColumn).HeaderText = headerList(clu.ToString).ToString
                If TypeOf clo.HeaderCell Is DataGridViewDropListColumnHeader Then
                    CType(headerCell.dropDownListBox, ListBox).SelectedItem = headerList(clu.ToString).ToString
                Else
                    CType(grdSrcData.Columns(clu), DataGridViewTextBoxColumn).HeaderText = "-无-"
                    If TypeOf clo.HeaderCell Is DataGridViewDropListColumnHeader Then
                        CType(headerCell.dropDownListBox, ListBox).SelectedItem = "-无-"
                    End If
                End If
            End If
            If headerCell IsNot Nothing Then
                AddHandler CType(headerCell.dropDownListBox, ListBox).SelectedIndexChanged,
                                                          AddressOf SelectedIndexChanged
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets up the destination grid only once headers are known and GridView1 has at most one
    ''' column.
    ''' </summary>
    Private Sub Initgrddest()
        If headers Is Nothing OrElse GridView1.Columns.Count > 1 Then Return
        SetGVColumn()
    End Sub

    ''' <summary>
    ''' For the "门窗洞表", "柱表" and "梁表" types with existing columns, it replaces the last column with
    ''' a combo-box type column; otherwise it unbinds grddestData and rebuilds the table header.
    ''' </summary>
    Private Sub SetGVColumn()
        If GridView1.Columns.Count > 0 AndAlso (ComboBoxLX.Text = "门窗洞表" OrElse ComboBoxLX.Text = "柱表" OrElse ComboBoxLX.Text = "梁表") Then
            GridView1.Columns.RemoveAt(GridView1.Columns.Count - 1)
            AddComboBoxTypeColum()
        Else
            grddestData.DataSource = Nothing
            AddTableHeader()
        End If
    End Sub
End Class
