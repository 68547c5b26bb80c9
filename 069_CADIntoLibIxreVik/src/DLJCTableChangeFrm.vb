' Turns a table drawn in a linked CAD drawing into rows of a DataGridView, lets the user correct
' them, and passes the grid to TableDLJCChangeClass to create types inside a Revit transaction. A
' box pick reaches PickBoxChange, which extracts geometry from each ImportInstance in the active
' view, gathers the polylines and de-duplicated texts that overlap the box, and lets TableChange
' split them into xtable and ytable. Loadgrdsrc then builds the columns (serial number, a type
' combo, and drop-list text columns) and fills the rows, and SetColumnHeader matches cell text
' against the DLCTHeadColumn keyword lists to assign each column a header. The baseTypes list,
' chosen in a dialog, decides which header set GetHeaderData loads and which choices the type
' combo offers. Whenever code sets a header selection, the drop-list event is detached first so
' that the change does not re-enter SelectedIndexChanged.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports FuncIxreVik
Imports FuncIxreVik.RevitDwgClass
Imports RebarChange
Imports DataGridViewDropList
Imports BaseControlLib
Imports GraphicsMathLib.OverlayClass

''' <summary>
''' Implements BaseFormInterFace through ClassName, FormReLoad, PickPointChange, PickBoxChange and
''' ChangZD, with FormReLoad and PickPointChange left empty.
''' </summary>
Public Class DLJCTableChangeFrm
    Implements BaseFormInterFace

    '横向自由提取的data
    Private xtable As Collection = Nothing
    '纵向自由提取的data
    Private ytable As Collection = Nothing
    ''' <summary>
    ''' Header names offered in every drop-list column and compared against header texts; set only
    ''' by GetHeaderData.
    ''' </summary>
    Dim headers As String()
    ''' <summary>
    ''' Length of headers when btnAdd_Click last built columns for manual entry; a different length
    ''' later makes btnAdd_Click reassign the headers.
    ''' </summary>
    Dim headerCount As Integer = 0
    ''' <summary>
    ''' Parallel to headers: entry n is a comma-separated list of keywords that InitData maps to
    ''' headers(n).
    ''' </summary>
    Dim headerValue As String()
    ''' <summary>
    ''' Table width copied from TableChange after each pick; the grid is built this many columns
    ''' plus the two fixed ones.
    ''' </summary>
    Dim XMaxColumnCount As Integer = 0
    Dim YMaxColumnCount As Integer = 0

    ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "独立基础表转化"
        End Get
    End Property

    Sub FormReLoad() Implements BaseFormInterFace.FormReLoad

    End Sub

    Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    ''' <summary>
    ''' The base types checked in the type dialog; an empty list means no restriction, so all five
    ''' defaults are offered and header set 3 is used.
    ''' </summary>
    Dim baseTypes As New List(Of String)
    ''' <summary>
    ''' Next Tag given to a new drop-list box so SelectedIndexChanged can find the column that
    ''' raised the event; it restarts at 1 in ClearData.
    ''' </summary>
    Dim tagCount As Integer = 1

    ''' <summary>
    ''' Chooses the header set the checked types need: set 3 when nothing is chosen or "三阶" is
    ''' chosen, set 2 when any of "二阶", "坡形" or "倒棱台" is chosen, otherwise set 1. For example,
    ''' {"一阶","坡形"} gives set 2, and {"一阶"} alone gives set 1.
    ''' </summary>
    Public Sub GetHeaderData()
        If baseTypes.Count = 0 OrElse baseTypes.Contains("三阶") Then
            '三阶情况
            headers = DLCTHeadColumn.ColumnHeaders3
            headerValue = DLCTHeadColumn.RegularColumnValues3

        ElseIf baseTypes.Contains("二阶") OrElse baseTypes.Contains("坡形") OrElse baseTypes.Contains("倒棱台") Then
            headers = DLCTHeadColumn.ColumnHeaders2
            headerValue = DLCTHeadColumn.RegularColumnValues2

        Else
            headers = DLCTHeadColumn.ColumnHeaders1
            headerValue = DLCTHeadColumn.RegularColumnValues1
        End If
    End Sub

    ''' <summary>
    ''' 选择框选时的操作
    ''' </summary>
    ''' <param name="pickBox"></param>
    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements FuncIxreVik.BaseFormInterFace.PickBoxChange
        ' A box whose corners lie less than 1 apart by CalcDistance counts as no box, so nothing
        ' is read and the form is only restored.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            '没有选框的情况,不进行识别，只使窗体获取焦点不闪烁
            If Me.WindowState <> FormWindowState.Normal Then
                Me.Activate()
                Me.WindowState = FormWindowState.Normal
            End If
            Exit Sub
        End If
        ' Only ImportInstance elements in the active view are searched; if there are none the user
        ' is prompted and nothing else runs.
        Dim importinstances As IList(Of Element) = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).
                                               OfClass(GetType(ImportInstance)).ToElements
        If importinstances.Count = 0 Then
            TaskDialog.Show("提示", "请先链接需要转化的图纸")
            If Me.WindowState <> FormWindowState.Normal Then
                Me.Activate()
                Me.WindowState = FormWindowState.Normal
            End If
            Exit Sub
        End If

        ' Each import instance is processed with the box corners before PickBoxData reads the
        ' layer collections in AllLayerCol.
        For m As Integer = 0 To importinstances.Count - 1
            TiquAllByBoundbox(importinstances(m), pickBox.Max, pickBox.Min, True)
        Next
        ' The order matters: headers must be loaded before Loadgrdsrc builds the columns, and
        ' PickBoxData must update XMaxColumnCount before it sets the grid width.
        GetHeaderData()
        PickBoxData(pickBox)
        Me.Loadgrdsrc(XMaxColumnCount + 2)
        If Me.WindowState <> FormWindowState.Normal Then
            Me.Activate()
            Me.WindowState = FormWindowState.Normal
        End If
        Call AnalogButton.AnalogButton.SetOk()

    End Sub

    '选择框选时的操作
    Private Sub PickBoxData(ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox)
        ' Collects the polylines and texts whose bounding rectangles overlap the picked box and
        ' hands them to TableChange to split into table cells.
        Dim textlists As New List(Of TextObjectBlock)
        Dim polylineList As New List(Of PolyLineBlock)

        ' The box diagonal becomes a line only to get its bounding rectangle in the same form as
        ' the CAD graphics, so IsMbrOver can test each object against it.
        Dim lineCheck As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(pickBox.Min, pickBox.Max)
        Dim lineCheckMbr As MBRDoubleVar = CADConvertClass.GetGraphyByElem(lineCheck).DblMbr

        For Each layerCol As Collection In AllLayerCol
            Dim pointGraphic As GraphicsBlock
            For Each obj As Object In layerCol
                pointGraphic = CADConvertClass.GetGraphyByGJElem(obj)
                ' Objects that cannot be converted, or whose rectangle does not overlap the box,
                ' are skipped; graphics other than polylines and texts are ignored.
                If pointGraphic Is Nothing OrElse IsMbrOver(pointGraphic.DblMbr, lineCheckMbr) = False Then Continue For
                If TypeOf (pointGraphic) Is PolyLineBlock Then
                    polylineList.Add(pointGraphic)
                ElseIf TypeOf (pointGraphic) Is TextObjectBlock Then
                    Dim textobj As TextObjectBlock = pointGraphic
                    ' The duplicate test below compares the text as it stands after this call.
                    CADChangeBase.Replaced(textobj)
                    Dim check As Boolean = False
                    For Each ginstance As TextObjectBlock In textlists
                        ' A text counts as a duplicate when its string is equal and both X and Y
                        ' lie within 2 of a kept text; for example, the same label at (100, 50)
                        ' and (101.5, 50.3) is kept once, but at (103, 50) it is kept twice.
                        If ginstance.TextStr = textobj.TextStr AndAlso Math.Abs(ginstance.X - textobj.X) < 2 AndAlso Math.Abs(ginstance.Y - textobj.Y) < 2 Then
                            '有重复的文字不再添加
                            check = True
                            Exit For
                        End If
                    Next
                    If check = False Then
                        textlists.Add(textobj)
                    End If
                End If
            Next
        Next

        ' The checked radio button passes False to TableChange and the unchecked one passes True;
        ' xtable and ytable are handed over with the polylines and texts.
        If Me.rbVTableCheck.Checked Then
            '获取纵向表格
            TableChange.GetTableChangeData(polylineList, textlists, False, xtable, ytable)
        Else
            '获取横向表格
            TableChange.GetTableChangeData(polylineList, textlists, True, xtable, ytable)
        End If
        ' TableChange keeps the widths of the last table it processed, so they are copied here
        ' right after the call.
        XMaxColumnCount = TableChange.XMaxColumnCount
        YMaxColumnCount = TableChange.YMaxColumnCount
    End Sub

    ''' <summary>
    ''' Fills the grid from xtable, whose rows are keyed "1", "2" and so on; a missing key is
    ''' skipped, so keys 1, 2 and 4 give three grid rows numbered 1 to 3. maxColumn is the table
    ''' width plus the two fixed columns.
    ''' </summary>
    Private Sub Loadgrdsrc(ByVal maxColumn As Integer)
        If xtable Is Nothing OrElse xtable.Count = 0 Then Exit Sub
        InitdgvColumn(headers, maxColumn)
        For index As Integer = 1 To xtable.Count
            If Not xtable.Contains(index.ToString) Then
                Continue For
            End If
            Dim col As Collection = xtable(index.ToString)
            ' One value per grid column (0 to maxColumn - 1): a workaround for this runtime (Mono), where a longer row
            ' gets cells beyond the columns; .NET ignores the extra value.
            Dim arr(maxColumn - 1) As Object
            ' The serial number continues from the rows already in the grid, so a second pick
            ' appends rows numbered after the first.
            arr(0) = (grddestData.Rows.Count + 1).ToString
            arr(1) = "自动判断阶形"
            ' Cells absent from a row's collection stay Nothing, which SetColumnHeader and
            ' GetHeaderColumn skip.
            For j As Integer = 1 To col.Count
                ' ColumnIndex counts the table's columns from 1, and they follow the two fixed columns:
                ' table column 1 goes to grid column 2.
                arr(CType(col.Item(j), Cell).ColumnIndex + 1) = CType(col.Item(j), Cell).Text
            Next
            grddestData.Rows.Add(arr)
        Next
        ' Runs after all rows are added because the header matching scans the text of every row.
        SetColumnHeader()
    End Sub

    ''' <summary>
    ''' Prepares the columns for ColumnCount. If the grid already has columns they are kept and
    ''' their choice lists are rebuilt, and missing columns are appended; otherwise the grid is
    ''' built from scratch. A ColumnCount of 2 or less leaves the grid untouched, so a table with no
    ''' data columns changes nothing.
    ''' </summary>
    Private Sub InitdgvColumn(ByVal columnNames As String(), ByVal ColumnCount As Integer)
        If ColumnCount <= 2 Then Exit Sub
        If grddestData.ColumnCount > 0 Then
            Dim k As Integer = 0 '增加正常的列数
            Dim l As Integer = ColumnCount - 1 '正常的列数
            ' When this loop ends k equals ColumnCount, so the block below only covers columns
            ' beyond ColumnCount; with ColumnCount 5 and seven columns, columns 5 and 6 get their
            ' lists rebuilt but are not removed.
            For k = 0 To l '手动增加的列数
                If k > (grddestData.Columns.Count - 1) Then
                    AddGrdSrcColumns(columnNames)
                Else
                    Dim col As DataGridViewColumn = grddestData.Columns(k)
                    If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                        Dim header As DataGridViewDropListColumnHeader = _
                            CType(col.HeaderCell, DataGridViewDropListColumnHeader)
                        header.dropDownListBox.Items.Clear()
                        ' Each list is rebuilt in the same order as in AddGrdSrcColumns, "-无-"
                        ' first and then columnNames, so index 0 always means no mapping.
                        header.dropDownListBox.Items.Add("-无-")
                        Dim m As Integer
                        For m = 0 To columnNames.Length - 1
                            header.dropDownListBox.Items.Add(columnNames(m))
                        Next
                    ElseIf TypeOf col Is DataGridViewComboBoxColumn Then
                        Dim col1 As DataGridViewComboBoxColumn = DirectCast(col, DataGridViewComboBoxColumn)
                        col1.Items.Clear()
                        ' The type combo offers the five defaults when baseTypes is empty and only
                        ' the checked types otherwise; "自动判断阶形" is always appended last.
                        If baseTypes.Count = 0 Then
                            col1.Items.Add("一阶")
                            col1.Items.Add("二阶")
                            col1.Items.Add("三阶")
                            col1.Items.Add("坡形")
                            col1.Items.Add("倒棱台")
                        Else
                            For Each item As String In baseTypes
                                col1.Items.Add(item)
                            Next
                        End If
                        col1.Items.Add("自动判断阶形")
                    End If
                End If
            Next
            If k <= (grddestData.Columns.Count - 1) Then
                For m As Integer = k To grddestData.Columns.Count - 1
                    Dim col As DataGridViewColumn = grddestData.Columns(m)
                    If TypeOf col.HeaderCell Is DataGridViewDropListColumnHeader Then
                        Dim header As DataGridViewDropListColumnHeader = _
                            CType(col.HeaderCell, DataGridViewDropListColumnHeader)
                        header.dropDownListBox.Items.Clear()
                        header.dropDownListBox.Items.Add("-无-")
                        Dim n As Integer
                        For n = 0 To columnNames.Length - 1
                            header.dropDownListBox.Items.Add(columnNames(n))
                        Next
                    End If
                Next
            End If
        Else
            ' Builds from scratch: a read-only serial column 40 wide, the combo column named
            ' "基础类型", then ColumnCount - 2 drop-list columns; with ColumnCount 12 the drop-list
            ' columns are indexes 2 to 11.
            grddestData.Columns.Clear()
            If ColumnCount = 0 Then Return
            Dim Col0 As New DataGridViewTextBoxColumn
            Col0.HeaderText = "序号"
            Col0.Width = 40
            Col0.ReadOnly = True
            grddestData.Columns.Add(Col0)

            Dim Col1 As New DataGridViewComboBoxColumn() ' 添加一列
            Col1.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            If baseTypes.Count = 0 Then
                Col1.Items.Add("一阶")
                Col1.Items.Add("二阶")
                Col1.Items.Add("三阶")
                Col1.Items.Add("坡形")
                Col1.Items.Add("倒棱台")
            Else
                For Each item As String In baseTypes
                    Col1.Items.Add(item)
                Next
            End If
            Col1.Items.Add("自动判断阶形")
            Col1.Name = "基础类型"
            Col1.HeaderText = "基础类型"
            grddestData.Columns.Add(Col1)

            For i As Integer = 2 To ColumnCount - 1
                AddGrdSrcColumns(columnNames)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Appends one drop-list text column whose header starts at "-无-". Its list box gets the next
    ''' tagCount as Tag and is wired to SelectedIndexChanged.
    ''' </summary>
    Private Sub AddGrdSrcColumns(ByVal columnNames As String())
        Dim Col As New DataGridViewDropListTextBoxColumn
        If TypeOf Col.HeaderCell Is DataGridViewDropListColumnHeader Then
            Dim header As DataGridViewDropListColumnHeader = CType(Col.HeaderCell, DataGridViewDropListColumnHeader)

            header.dropDownListBox.Items.Add("-无-")
            For n As Integer = 0 To columnNames.Length - 1
                header.dropDownListBox.Items.Add(columnNames(n))
            Next
            header.dropDownListBox.Tag = tagCount
            header.dropDownListBox.ScrollAlwaysVisible = False
            ' The handler is attached once per new column; everywhere else code detaches and
            ' reattaches it around setting SelectedItem, so only user choices run it.
            AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
        End If

        ' tagCount advances even when the header cell is not a drop-list, so no two boxes share a
        ' Tag.
        tagCount += 1
        Col.HeaderText = "-无-"
        Col.Width = 100
        grddestData.Columns.Add(Col)
    End Sub

    ''' <summary>
    ''' Applies a header chosen by the user: it finds the column owning the sender by Tag and sets
    ''' its header text. If the name is a real header, another column already showing it is reset to
    ''' "-无-". Choosing a combined "截面尺寸S" entry also clears columns mapped to the width and height
    ''' entries of the same level.
    ''' </summary>
    Private Sub SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim dropDownListBox As FilterListBox = CType(sender, FilterListBox)
        If dropDownListBox.SelectedItem Is Nothing Then Exit Sub
        Dim index As Integer = dropDownListBox.SelectedIndex
        Dim str As String = CStr(dropDownListBox.Items(index))
        Dim PointIndex As Integer = -1
        For Each CheckColumn As DataGridViewColumn In grddestData.Columns
            If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                Dim header As DataGridViewDropListColumnHeader = CType(CheckColumn.HeaderCell, DataGridViewDropListColumnHeader)
                ' Tags are unique per column, so at most one column matches and the loop stops
                ' there.
                If CType(header.dropDownListBox.Tag, Integer) = CType(dropDownListBox.Tag, Integer) Then
                    RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    header.dropDownListBox.SelectedItem = str
                    CheckColumn.HeaderText = str
                    AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    ' "-无-" is not in headers, so choosing it leaves PointIndex at -1 and skips
                    ' every clean-up step below.
                    If headers.Contains(str) Then
                        PointIndex = CheckColumn.Index
                    End If
                    Exit For
                End If
            End If
        Next
        If PointIndex <> -1 Then
            For Each CheckColumn As DataGridViewColumn In grddestData.Columns
                ' Only the first other column with the same header text is reset, because the loop
                ' exits after it.
                If CheckColumn.HeaderText = str AndAlso PointIndex <> CheckColumn.Index Then
                    If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                        Dim header As DataGridViewDropListColumnHeader = CType(CheckColumn.HeaderCell, DataGridViewDropListColumnHeader)
                        RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        Me.grddestData.Columns(CheckColumn.Index).HeaderText = "-无-"
                        header.dropDownListBox.SelectedItem = "-无-"
                        AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        Exit For
                    End If
                End If
            Next
            ' Choosing Sn clears columns mapped to An or Bn of the same level; choosing An or Bn
            ' does not clear a column mapped to Sn.
            If str = "截面尺寸S1" Then
                For Each CheckColumn As DataGridViewColumn In grddestData.Columns
                    If CheckColumn.HeaderText = "截面宽A1" OrElse CheckColumn.HeaderText = "截面高B1" Then
                        If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                            Dim header As DataGridViewDropListColumnHeader = CType(CheckColumn.HeaderCell, DataGridViewDropListColumnHeader)
                            RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                            Me.grddestData.Columns(CheckColumn.Index).HeaderText = "-无-"
                            header.dropDownListBox.SelectedItem = "-无-"
                            AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        End If
                    End If
                Next
            ElseIf str = "截面尺寸S2" Then
                For Each CheckColumn As DataGridViewColumn In grddestData.Columns
                    If CheckColumn.HeaderText = "截面宽A2" OrElse CheckColumn.HeaderText = "截面高B2" Then
                        If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                            Dim header As DataGridViewDropListColumnHeader = CType(CheckColumn.HeaderCell, DataGridViewDropListColumnHeader)
                            RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                            Me.grddestData.Columns(CheckColumn.Index).HeaderText = "-无-"
                            header.dropDownListBox.SelectedItem = "-无-"
                            AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        End If
                    End If
                Next
            ElseIf str = "截面尺寸S3" Then
                For Each CheckColumn As DataGridViewColumn In grddestData.Columns
                    If CheckColumn.HeaderText = "截面宽A3" OrElse CheckColumn.HeaderText = "截面高B3" Then
                        If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                            Dim header As DataGridViewDropListColumnHeader = CType(CheckColumn.HeaderCell, DataGridViewDropListColumnHeader)
                            RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                            Me.grddestData.Columns(CheckColumn.Index).HeaderText = "-无-"
                            header.dropDownListBox.SelectedItem = "-无-"
                            AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    '在参照的基础上设置
    Private Sub SetColumnHeader()
        ' Strips tabs from every data cell, then assigns each data column the header its cell text
        ' matches, or "-无-" when nothing matches.
        Dim HeaderCol As New Collection

        '最后确定表头
        For index As Integer = 0 To grddestData.Rows.Count - 1
            For index1 As Integer = 2 To grddestData.Columns.Count - 1
                Dim value As Object = Me.grddestData.Rows(index).Cells(index1).Value
                If value Is Nothing OrElse String.IsNullOrEmpty(value.ToString) Then Continue For
                ' Tabs are removed here because GetHeaderColumn strips only spaces before it looks
                ' up keywords.
                Me.grddestData.Rows(index).Cells(index1).Value = value.ToString.Replace(vbTab, "")
            Next
        Next

        ' HeaderCol receives header names keyed by column index as a string.
        GetHeaderColumn(headerValue, headers, grddestData, HeaderCol)

        Dim headerColumn As New List(Of String) '用于判断是否在表头设置了相同的列头
        ' The first column that resolves to a header keeps it; a later column resolving to the
        ' same header is skipped and keeps its current header text.
        For j As Integer = 2 To grddestData.ColumnCount - 1
            Dim colu As DataGridViewColumn = grddestData.Columns(j)
            If HeaderCol.Contains(j.ToString) Then
                If headerColumn.Contains(HeaderCol.Item(j.ToString).ToString) Then Continue For
                CType(Me.grddestData.Columns(j), DataGridViewTextBoxColumn).HeaderText = HeaderCol.Item(j.ToString).ToString
                headerColumn.Add(HeaderCol.Item(j.ToString).ToString)
                If TypeOf colu.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim header As DataGridViewDropListColumnHeader = CType(colu.HeaderCell, DataGridViewDropListColumnHeader)
                    RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    header.dropDownListBox.SelectedItem = HeaderCol.Item(j.ToString).ToString
                    AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                End If
            Else
                ' A column with no keyword match is reset, so a mapping from an earlier pick does
                ' not linger.
                CType(Me.grddestData.Columns(j), DataGridViewTextBoxColumn).HeaderText = "-无-"
                If TypeOf colu.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim header As DataGridViewDropListColumnHeader = CType(colu.HeaderCell, DataGridViewDropListColumnHeader)
                    RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    header.dropDownListBox.SelectedItem = "-无-"
                    AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each data column, scans the rows from the top; the first cell whose space-stripped,
    ''' lower-cased text is a keyword decides that column's header. For example, if headerValue(n)
    ''' were "x,y", a cell reading " Y " would map its column to headers(n).
    ''' </summary>
    Private Sub GetHeaderColumn(ByVal RegularColumnValues As String(), ByVal ColumnHeaders As String(), ByVal grd As DataGridView, ByRef HeaderCol As Collection)
        '获分析Datagridview表头的值
        Dim col As New Collection
        HeaderCol = New Collection

        InitData(RegularColumnValues, ColumnHeaders, col)

        Dim value As String = "" '用于判断是否存在表头是否存在重复的数
        For i As Integer = 2 To grd.ColumnCount - 1
            For j As Integer = 0 To grd.RowCount - 1
                If grd.Rows(j).Cells(i).Value Is Nothing Then Continue For
                Dim v As String = grd.Rows(j).Cells(i).Value.ToString
                v = v.Replace(" ", "")
                If col.Contains(v.ToLower) Then
                    '当该值在表头出现时添加集合
                    If HeaderCol.Contains(i.ToString) Then Continue For
                    ' Collection keys compare without regard to case, so looking up v instead of
                    ' v.ToLower returns the same entry.
                    HeaderCol.Add(col.Item(v), i.ToString)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a keyword-to-header collection: each comma-separated keyword in
    ''' RegularColumnValues(n) points to ColumnHeaders(n). The two arrays must be the same length
    ''' and in the same order, and no keyword may repeat, because Collection.Add raises an error on
    ''' a duplicate key.
    ''' </summary>
    Private Sub InitData(ByVal RegularColumnValues As String(), ByVal ColumnHeaders As String(), ByRef Col As Collection)
        Col = New Collection
        For n As Integer = 0 To RegularColumnValues.Length - 1
            Dim strRegular As String = RegularColumnValues(n)
            Dim strArr As String() = strRegular.Split(",")
            For p As Integer = 0 To strArr.Length - 1
                Col.Add(ColumnHeaders(n), strArr(p))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Saves the grid rows as types through TableDLJCChangeClass inside one transaction and reports
    ''' how many rows succeeded. A marquee progress bar runs throughout and is closed in Finally.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行独立基础类型转化")
        Dim ErrorRowIndex As Integer = 0
        Dim num As Integer = 0
        Dim trans As New Transaction(m_doc, "New Type")
        Try
            trans.Start()
            Dim dBJCChangeClass As New TableDLJCChangeClass
            num = dBJCChangeClass.SaveDataInrevit(grddestData)

        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            ' Commit runs in Finally, so anything created before an exception is kept rather than
            ' rolled back.
            trans.Commit()
            Progress.MarqueeProgress.close()
        End Try
        ' After an exception num stays 0, so any non-empty grid gets the second message.
        If grddestData.Rows.Count = num Then
            TaskDialog.Show("提示", "成功识别" & num.ToString & "个独立基础类型")
        Else
            TaskDialog.Show("提示", "成功识别" & num.ToString & "个独立基础类型，请核对标红位置的信息")
        End If
    End Function

    Private Sub DLJCTableChangeFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form opens with the vertical option checked, which makes PickBoxData pass False to
        ' TableChange.
        Me.rbVTableCheck.Checked = True
    End Sub

    ''' <summary>
    ''' Minimizes the form and raises BaseTable with this form registered on m_Handler;
    ''' PickBoxChange restores the window when it runs.
    ''' </summary>
    Private Sub btnAreaAdd_Click(sender As Object, e As EventArgs) Handles btnAreaAdd.Click
        Me.WindowState = FormWindowState.Minimized
        m_Handler.m_Form = Me
        m_Handler.EventRaise(EnumButtonType.BaseTable)
    End Sub

    Dim serchFrm As SearchAndReplaceForm
    ''' <summary>
    ''' Edits baseTypes through a dialog. The current choices are pre-checked, or every type when
    ''' none is chosen. On OK the header set and the column choice lists are rebuilt, every row's
    ''' type is reset, and header matching runs again if extracted data exists. Unchecking
    ''' everything leaves baseTypes empty, which counts as all types.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim BaseTypeFrm As New BaseTypeFrm
        If Me.baseTypes.Count > 0 Then
            For Each parentNode As TreeNode In BaseTypeFrm.TreeView1.Nodes
                If baseTypes.Contains(parentNode.Text) Then parentNode.Checked = True
            Next
        Else
            For Each parentNode As TreeNode In BaseTypeFrm.TreeView1.Nodes
                parentNode.Checked = True
            Next
        End If
        ' Dialogs are owned by the process main window so they stay in front of it.
        Dim WindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If BaseTypeFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(WindowHandle)) = Windows.Forms.DialogResult.OK Then
            baseTypes.Clear()
            For Each parentNode As TreeNode In BaseTypeFrm.TreeView1.Nodes
                If parentNode.Checked Then
                    baseTypes.Add(parentNode.Text)
                End If
            Next

            GetHeaderData()
            ' Uses the same width as a pick; existing columns are kept and only their choice lists
            ' are rebuilt for the new set.
            Me.InitdgvColumn(headers, Me.XMaxColumnCount + 2)
            For i As Integer = 0 To Me.grddestData.Rows.Count - 1

                ' Setting the value raises CellValueChanged, which re-greys that row's cells for
                ' the type.
                Me.grddestData.Rows(i).Cells(1).Value = "自动判断阶形"
            Next
            If xtable IsNot Nothing AndAlso xtable.Count > 0 Then
                SetColumnHeader()
            End If
        End If
        grddestData.Refresh()

    End Sub

    ''' <summary>
    ''' Keeps a single modeless search-and-replace window bound to this grid, creating it again only
    ''' after it has been disposed.
    ''' </summary>
    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        If serchFrm Is Nothing OrElse serchFrm.IsDisposed Then
            serchFrm = New SearchAndReplaceForm()
            serchFrm.gridViewControl = Me.grddestData
            serchFrm.Init()
            serchFrm.StartPosition = FormStartPosition.CenterScreen
            Dim WindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            serchFrm.Show(System.Windows.Forms.Control.FromHandle(WindowHandle))
        Else
            serchFrm.Activate()
            serchFrm.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Sets the type column of every row that has at least one selected cell to the type picked in
    ''' TypeBatchSetFrm.
    ''' </summary>
    Private Sub btnBatchType_Click(sender As Object, e As EventArgs) Handles btnBatchType.Click
        If grddestData.ColumnCount <= 0 Or grddestData.RowCount <= 0 Then Exit Sub
        If Me.grddestData.CurrentCell.ColumnIndex = -1 OrElse Me.grddestData.CurrentCell.RowIndex = -1 Then Exit Sub
        Dim Rowindex As Integer() = Nothing
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            For j As Integer = 0 To Me.grddestData.Columns.Count - 1
                If grddestData.Rows(i).Cells(j).Selected Then
                    If Rowindex IsNot Nothing AndAlso Rowindex.Contains(i) Then
                        '已经有该RowIndex行，只添加一次
                        Continue For
                    Else
                        If Rowindex Is Nothing Then
                            ReDim Rowindex(0)
                        Else
                            ' The array grows by one for each newly found row, so row indexes are
                            ' stored in ascending order and each row appears once.
                            ReDim Preserve Rowindex(Rowindex.Length)
                        End If
                        Rowindex(Rowindex.Length - 1) = i
                    End If
                    Exit For
                End If
            Next
        Next
        If Rowindex Is Nothing Then Exit Sub

        Dim tf As New TypeBatchSetFrm
        If Me.baseTypes.Count > 0 Then
            tf.ComboBox1.Items.AddRange(baseTypes.ToArray)
            tf.ComboBox1.Items.Add("自动判断阶形")
        Else
            ' These defaults match the combo column's own defaults, so whichever item is picked is
            ' a valid combo value.
            Dim baseType() As String = New String() {"一阶", "二阶", "三阶", "坡形", "倒棱台", "自动判断阶形"}
            tf.ComboBox1.Items.AddRange(baseType)
        End If
        tf.ComboBox1.SelectedIndex = 0
        Dim WindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If tf.ShowDialog(System.Windows.Forms.Control.FromHandle(WindowHandle)) = Windows.Forms.DialogResult.OK Then
            ' Each assignment raises CellValueChanged, so the read-only greying follows the new
            ' type row by row.
            For index As Integer = Rowindex.Length - 1 To 0 Step -1
                Me.grddestData.Rows(Rowindex(index)).Cells(1).Value = tf.ComboBox1.Text
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the current row and inserts the copy at its index, above the original, then renumbers
    ''' every serial cell from 1.
    ''' </summary>
    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        If grddestData.ColumnCount <= 0 Or grddestData.RowCount <= 0 Then Exit Sub
        If Me.grddestData.CurrentCell.ColumnIndex = -1 OrElse Me.grddestData.CurrentCell.RowIndex = -1 Then Exit Sub
        Dim newRow As New DataGridViewRow()
        newRow.CreateCells(Me.grddestData)
        Dim colIndex As Integer
        For colIndex = 0 To Me.grddestData.Columns.Count - 1
            newRow.Cells(colIndex).Value = Me.grddestData.Rows(Me.grddestData.CurrentCell.RowIndex).Cells(colIndex).Value
        Next
        Me.grddestData.Rows.Insert(Me.grddestData.CurrentCell.RowIndex, newRow)
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            Me.grddestData.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub

    ''' <summary>
    ''' Doubles each selected numeric data cell (column 2 onward) that is not read-only. The value
    ''' is converted to Integer first, so "300" becomes 600 and "12.5" rounds to 12 and becomes 24.
    ''' </summary>
    Private Sub btnValueDouble_Click(sender As Object, e As EventArgs) Handles btnValueDouble.Click
        If grddestData.ColumnCount <= 0 OrElse grddestData.RowCount <= 0 Then Exit Sub
        If Me.grddestData.CurrentCell.ColumnIndex = -1 OrElse Me.grddestData.CurrentCell.RowIndex = -1 Then Exit Sub
        Dim Rowindex As New List(Of Integer)
        Dim columnIndex As New List(Of Integer)
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            For j As Integer = 2 To Me.grddestData.Columns.Count - 1
                If grddestData.Rows(i).Cells(j).Selected Then
                    Rowindex.Add(i)
                    columnIndex.Add(j)
                End If
            Next
        Next
        If Rowindex.Count = 0 Then Exit Sub

        For m As Integer = Rowindex.Count - 1 To 0 Step -1
            Dim row As Integer = Rowindex(m)
            Dim col As Integer = columnIndex(m)
            Dim grdCell As DataGridViewCell = grddestData.Rows(row).Cells(col)
            Dim value As Object = grdCell.Value
            If value IsNot Nothing AndAlso IsNumeric(value) AndAlso grdCell.ReadOnly = False Then
                grddestData.Rows(row).Cells(col).Value = CType(value, Integer) * 2
            End If
        Next

    End Sub

    ''' <summary>
    ''' Appends a blank row for manual entry. With no columns, the grid is rebuilt with one data
    ''' column per header, preassigned in order. If the header set has changed size since then and
    ''' no table was extracted, the headers are reassigned, with columns beyond the new set set to
    ''' "-无-".
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If grddestData.ColumnCount <= 0 Then
            ' ClearData also drops the extracted tables and restarts tagCount, so the new columns
            ' get Tags from 1.
            Me.ClearData()
            GetHeaderData()
            Me.InitdgvColumn(headers, headers.Length + 2)
            headerCount = headers.Length
            For index1 As Integer = 2 To grddestData.ColumnCount - 1
                Dim column As DataGridViewColumn = Me.grddestData.Columns(index1)
                If TypeOf column.HeaderCell Is DataGridViewDropListColumnHeader Then
                    Dim header As DataGridViewDropListColumnHeader = CType(column.HeaderCell, DataGridViewDropListColumnHeader)
                    RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    header.dropDownListBox.SelectedItem = headers(index1 - 2).ToString
                    AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    column.HeaderText = headers(index1 - 2).ToString
                End If
            Next
        ElseIf Me.headers.Length <> headerCount Then
            ' Only a manually built grid follows the new header set; a grid from an extraction
            ' keeps the mapping SetColumnHeader gave it.
            If xtable Is Nothing OrElse xtable.Count = 0 Then
                Me.InitdgvColumn(headers, headers.Length + 2)
                headerCount = headers.Length
                For index1 As Integer = 2 To grddestData.ColumnCount - 1
                    Dim column As DataGridViewColumn = Me.grddestData.Columns(index1)
                    If TypeOf column.HeaderCell Is DataGridViewDropListColumnHeader Then
                        Dim header As DataGridViewDropListColumnHeader = CType(column.HeaderCell, DataGridViewDropListColumnHeader)
                        RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                        ' If headers shrinks from 20 to 14 names while 22 columns remain, columns
                        ' 16 to 21 get "-无-".
                        If index1 - 2 > headers.Length - 1 Then
                            header.dropDownListBox.SelectedItem = "-无-"
                            column.HeaderText = "-无-"
                        Else
                            header.dropDownListBox.SelectedItem = headers(index1 - 2).ToString
                            column.HeaderText = headers(index1 - 2).ToString
                        End If
                        AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged
                    End If
                Next
            End If
        End If
        Dim Values(grddestData.Columns.Count) As Object
        ' The new row takes the next serial number and the automatic type, and every data cell
        ' starts as an empty string.
        Values(0) = (grddestData.Rows.Count + 1).ToString
        Values(1) = "自动判断阶形"
        For i As Integer = 0 To (grddestData.Columns.Count - 3)
            Values(2 + i) = ""
        Next
        grddestData.Rows.Add(Values)
        Me.grddestData.Refresh()
    End Sub

    ''' <summary>
    ''' Deletes every row that has at least one selected cell, then renumbers the serial column from
    ''' 1.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If grddestData.ColumnCount <= 0 OrElse grddestData.RowCount <= 0 Then Exit Sub
        If Me.grddestData.CurrentCell.ColumnIndex = -1 OrElse Me.grddestData.CurrentCell.RowIndex = -1 Then Exit Sub
        Dim Rowindex As Integer() = Nothing
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            For j As Integer = 0 To Me.grddestData.Columns.Count - 1
                If grddestData.Rows(i).Cells(j).Selected Then
                    If Rowindex IsNot Nothing AndAlso Rowindex.Contains(i) Then
                        '已经有该RowIndex行，只添加一次
                        Continue For
                    Else
                        If Rowindex Is Nothing Then
                            ReDim Rowindex(0)
                        Else
                            ReDim Preserve Rowindex(Rowindex.Length)
                        End If
                        Rowindex(Rowindex.Length - 1) = i
                    End If
                    Exit For
                End If
            Next
        Next
        If Rowindex Is Nothing Then Exit Sub
        Dim rowCount As Integer = Rowindex.Length - 1
        ' Rows are removed from the highest index down, so removing one does not shift the indexes
        ' still waiting to be removed.
        For rowindex1 As Integer = rowCount To 0 Step -1
            Me.grddestData.Rows.RemoveAt(Rowindex(rowindex1))
        Next

        If Me.grddestData.Rows.Count <= 0 Then Return
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            Me.grddestData.Rows(i).Cells(0).Value = i + 1
        Next
    End Sub


    Private Sub btnAllClear_Click(sender As Object, e As EventArgs) Handles btnAllClear.Click
        ClearData()
    End Sub

    ''' <summary>
    ''' Clears the columns, rows and extracted tables and restarts tagCount; headers, baseTypes and
    ''' the column counts are kept.
    ''' </summary>
    Private Sub ClearData()
        grddestData.Columns.Clear()
        grddestData.Rows.Clear()
        xtable = Nothing
        ytable = Nothing
        tagCount = 1
    End Sub

    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        ' Hands this form to m_Handler and raises BaseTableChange.
        m_Handler.m_Form = Me
        m_Handler.EventRaise(EnumButtonType.BaseTableChange)
    End Sub

    ''' <summary>
    ''' When set, closing this form calls SetCache on it instead of raising CloseBaseTable.
    ''' </summary>
    Public DJForm As DLJForm = Nothing
    Private Sub DLJCTableChangeFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If DJForm IsNot Nothing Then
            DJForm.SetCache()
        Else
            m_Handler.m_Form = Me
            m_Handler.EventRaise(EnumButtonType.CloseBaseTable)
        End If
    End Sub

    ''' <summary>
    ''' Runs when a type cell (column 1) changes: "一阶" selects header set 1, "三阶" or the automatic
    ''' type selects set 3, and any other type selects set 2. Mapped data cells whose header is
    ''' outside that set are greyed and locked; for example, a row set to "一阶" locks a column mapped
    ''' to a name found only in set 3.
    ''' </summary>
    Private Sub grddestData_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grddestData.CellValueChanged
        If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then Return
        If e.ColumnIndex <> 1 Then Return
        Dim obj As Object = grddestData.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        If obj Is Nothing Then Exit Sub
        Dim str As String = obj.ToString
        Dim RegularColumn As String() = Nothing
        If str = "一阶" Then
            RegularColumn = DLCTHeadColumn.ColumnHeaders1
        ElseIf str = "三阶" OrElse str = "自动判断阶形" Then
            RegularColumn = DLCTHeadColumn.ColumnHeaders3
        Else
            RegularColumn = DLCTHeadColumn.ColumnHeaders2
        End If

        For i As Integer = 2 To grddestData.ColumnCount - 1
            Dim CheckColumn As DataGridViewColumn = grddestData.Columns(i)
            Dim headerText As String = CheckColumn.HeaderText
            If TypeOf CheckColumn.HeaderCell Is DataGridViewDropListColumnHeader Then
                ' Unmapped columns are left as they are, whatever the type.
                If headerText = "-无-" Then
                    Continue For
                End If
                Dim cell As DataGridViewCell = Me.grddestData.Rows(e.RowIndex).Cells(i)
                If RegularColumn.Contains(headerText) Then
                    ' A cell is restored only if it was locked, so cells never locked keep any
                    ' style they already have.
                    If cell.ReadOnly Then
                        cell.Style.BackColor = grddestData.DefaultCellStyle.BackColor
                        cell.Style.ForeColor = Me.grddestData.DefaultCellStyle.ForeColor
                        cell.ReadOnly = False
                    End If
                Else
                    cell.Style.BackColor = System.Drawing.Color.LightGray
                    cell.Style.ForeColor = System.Drawing.Color.DarkGray
                    cell.ReadOnly = True
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Clicking the serial column turns serial-cell selection into whole-row selection: each row
    ''' whose serial cell is selected gets all its cells selected, and every other row is
    ''' deselected.
    ''' </summary>
    Private Sub grddestData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grddestData.CellClick
        If e.ColumnIndex <> 0 Then Exit Sub
        For i As Integer = 0 To Me.grddestData.Rows.Count - 1
            If Me.grddestData.Rows(i).Cells(0).Selected Then
                For j As Integer = 1 To Me.grddestData.Columns.Count - 1
                    Me.grddestData.Rows(i).Cells(j).Selected = True
                Next
            Else
                For j As Integer = 1 To Me.grddestData.Columns.Count - 1
                    Me.grddestData.Rows(i).Cells(j).Selected = False
                Next
            End If
        Next
    End Sub
End Class
