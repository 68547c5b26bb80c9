' Maps columns of the imported source grid onto fields of the rebar table rows shown in GridView1,
' and rebuilds both grids when the table type changes. When a header drop-down changes,
' SelectedIndexChanged gives every header drop-down with the same Tag the same pick. It then
' builds a map from header text to source column indexes and blanks target fields that lost their
' column. Next it copies source cell text into the bound row objects by reflection and keeps the
' map in HeadValueDic, which the next call compares against. ComboBoxLX_SelectedIndexChanged saves
' the data for the previous type, clears both grids, loads the header arrays and field names for
' the new type and rebuilds the grids. The three interface members at the end have empty bodies.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports FuncIxreVik
Imports REO = RebarEngine.Objects
Imports RE = RebarEngine
Imports System.Reflection
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Data
Imports Microsoft.Web.WebView2.WinForms

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements FuncIxreVik.BaseFormInterFace  '这里是设置这个窗体实现这个接口
    Implements FuncIxreVik.IModelChangeUpdata



    ''' <summary>
    ''' Attached to every header drop-down list box and reattached near the end of this method. Work
    ''' runs in order: sync the headers, build the index maps, blank the unmapped fields, copy the
    ''' values of the picked header, store the map, refresh and reattach.
    ''' </summary>
    Private Sub SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim hasChanged As Boolean = False
        ' DirectCast throws if the sender is not a FilterListBox.
        Dim lstbox As DataGridViewDropList.FilterListBox = DirectCast(sender, DataGridViewDropList.FilterListBox)
        ' A cleared selection still raises the event; with no item there is nothing to map.
        If lstbox.SelectedItem Is Nothing Then
            Return
        End If

        Dim SelectedIndex As Integer = lstbox.SelectedIndex
        Dim SelectedItem As String = lstbox.Items(SelectedIndex)
        ' Held False while the grids are being rewritten and set back to True once the target rows
        ' are updated.
        isMesg = False
        ' 遍历 DataGridView 的所有列
        For i As Integer = 0 To grdSrcData.Columns.Count - 1
            Dim column As DataGridViewColumn = grdSrcData.Columns(i)

            ' 检查是否为自定义的 DataGridViewDropListColumnHeader
            If TypeOf column.HeaderCell Is DataGridViewDropList.DataGridViewDropListColumnHeader Then
                ' The handler is detached from every drop-list header, whatever its Tag. Setting
                ' SelectedItem on a header below would otherwise raise this same event again and
                ' re-enter the method. That includes the reset to "-无-" further down.
                Dim header As DataGridViewDropList.DataGridViewDropListColumnHeader = DirectCast(column.HeaderCell, DataGridViewDropList.DataGridViewDropListColumnHeader)

                ' 临时取消事件处理程序以避免触发事件
                RemoveHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged

                ' 检查 lstbox 的 tag 是否与 header 的 lstbox 的 tag 相同
                If CInt(header.dropDownListBox.Tag) = CInt(lstbox.Tag) Then
                    ' 找到相同的 lstbox
                    header.dropDownListBox.SelectedItem = SelectedItem
                    ' Only the source grid header changes here; target fields are written later
                    ' from the index maps.
                    column.HeaderText = SelectedItem '这是修改后只发生在源表
                End If
            End If
        Next

        ' Columns 0 and 1 are skipped; column 1 holds the per-row flag read further down. An empty
        ' header or "-无-" means the column is not mapped.
        Dim listChoseField As New Collection
        For i = 2 To grdSrcData.ColumnCount - 1 'start From i=2
            Dim currentField As String = grdSrcData.Columns(i).HeaderText

            If currentField.Length > 0 AndAlso currentField <> "-无-" Then

                ' Adds the column index with no key, so the Collection enumerates the indexes in
                ' column order.
                listChoseField.Add(i, Nothing, Nothing, Nothing) '这里是得到字段在grid中的位置，从i=2开始,到数组要内减2
            End If

        Next
        ' Index-to-header map; the code below uses ContainsValue on it to test whether any column
        ' still carries a given header.
        Dim HeaderColumnsDic As New Dictionary(Of Integer, String) '用于储存需要加入的列表
        For Each ColumnIndex As Integer In listChoseField
            Dim HeaderColmnName As String
            HeaderColmnName = grdSrcData.Columns(ColumnIndex).HeaderText
            If HeaderColumnsDic.ContainsKey(ColumnIndex) = False Then
                HeaderColumnsDic.Add(ColumnIndex, HeaderColmnName)
            End If
        Next

        ' 创建结果字典
        Dim headerColumnsDic_ As New Dictionary(Of String, List(Of Integer))

        ' 遍历 listChoseField
        For Each ColumnIndex As Integer In listChoseField
            ' Groups column indexes by header text, so a header picked on several columns gets one
            ' list; e.g. columns 3 and 5 both set to "A" give {"A": [3, 5]}.
            Dim HeaderColmnName As String = grdSrcData.Columns(ColumnIndex).HeaderText
            Dim currentList As New List(Of Integer)
            ' 如果字典中已存在相同的 HeaderText，获取对应的列表；否则创建一个新的列表
            If headerColumnsDic_.ContainsKey(HeaderColmnName) Then
                ' The list is taken by reference, so the Add below updates the entry already in
                ' the dictionary.
                currentList = headerColumnsDic_(HeaderColmnName)
                currentList.Add(ColumnIndex)
            Else
                currentList.Add(ColumnIndex)
                headerColumnsDic_.Add(HeaderColmnName, currentList)
            End If

        Next


        ' HeadValueDic holds the map stored by the previous call. Any header mapped then but
        ' absent now has its target field set to "" in every GridView1 row.
        For Each SelectedHeadervalue As String In HeadValueDic.Keys
            If headerColumnsDic_.ContainsKey(SelectedHeadervalue) = False Then

                ' headers and FieldNames are read as parallel arrays: position i gives the header
                ' text and the field-name fragment for it.
                For i = 0 To headers.Length - 1
                    If headers(i) = SelectedHeadervalue Then

                        For RowIndex = 0 To GridView1.RowCount - 1
                            ' Only the column and beam table types touch rows; any other
                            ' ComboBoxLX text leaves them unchanged.
                            Select Case ComboBoxLX.Text
                                Case "柱钢筋表"
                                    Dim row As PoleRebarTableDataClass = GridView1.GetRow(RowIndex)
                                    If row IsNot Nothing Then
                                        Dim rowType = row.GetType()
                                        Dim Props As PropertyInfo() = rowType.GetProperties()
                                        For Each Prop As PropertyInfo In Props
                                            ' Picks the first property whose upper-cased name
                                            ' contains the upper-cased fragment, in the order
                                            ' GetProperties returns them, then stops.
                                            If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                Prop.SetValue(row, "")
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case "梁钢筋表"
                                    Dim row As BeamRebarTableDataClass = GridView1.GetRow(RowIndex)
                                    If row IsNot Nothing Then
                                        Dim rowType = row.GetType()
                                        Dim Props As PropertyInfo() = rowType.GetProperties()
                                        For Each Prop As PropertyInfo In Props
                                            If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                Prop.SetValue(row, "")
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select
                        Next

                        Exit For
                    End If
                Next

            End If

        Next

        ' Picking "-无-" blanks, in every row, each header that no source column carries any more.
        If SelectedItem = "-无-" Then
            For i = 0 To headers.Length - 1
                If HeaderColumnsDic.ContainsValue(headers(i)) = False Then
                    For RowIndex = 0 To GridView1.RowCount - 1

                        Select Case ComboBoxLX.Text
                            Case "柱钢筋表"
                                Dim row As PoleRebarTableDataClass = GridView1.GetRow(RowIndex)
                                If row IsNot Nothing Then
                                    Dim rowType = row.GetType()
                                    Dim Props As PropertyInfo() = rowType.GetProperties()
                                    For Each Prop As PropertyInfo In Props
                                        If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                            Prop.SetValue(row, "")
                                            Exit For
                                        End If
                                    Next
                                End If
                            Case "梁钢筋表"
                                Dim row As BeamRebarTableDataClass = GridView1.GetRow(RowIndex)
                                If row IsNot Nothing Then
                                    Dim rowType = row.GetType()
                                    Dim Props As PropertyInfo() = rowType.GetProperties()
                                    For Each Prop As PropertyInfo In Props
                                        If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                            Prop.SetValue(row, "")
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select
                    Next
                End If
            Next

        ElseIf headers.Contains(SelectedItem) Then
            ' The picked header is on at least one source column, so its values must be copied.
            If HeaderColumnsDic.ContainsValue(SelectedItem) Then

                ' 用于储存全都要勾选的索引的列表
                Dim AllCheckedRowsIndex() As Integer = Nothing
                ' Stops before the last grid row and collects the indexes of rows whose column-1
                ' value converts to False.
                For RowIndex = 0 To grdSrcData.Rows.Count - 2
                    If CBool(grdSrcData.Rows(RowIndex).Cells(1).Value) = False Then '=false时是勾选时，添加到勾选列表中
                        If AllCheckedRowsIndex Is Nothing Then
                            ReDim AllCheckedRowsIndex(0)
                        Else

                            ' Grows the array by one slot per match; e.g. matches at rows 0 and 2
                            ' give {0, 2}.
                            ReDim Preserve AllCheckedRowsIndex(AllCheckedRowsIndex.Length)
                        End If
                        AllCheckedRowsIndex(AllCheckedRowsIndex.Length - 1) = RowIndex
                    End If

                Next
                ' An empty array instead of Nothing lets the copy loops below run zero times.
                If AllCheckedRowsIndex Is Nothing Then
                    AllCheckedRowsIndex = New Integer() {}
                End If


                For i = 0 To headers.Length - 1
                    If headers(i) = SelectedItem Then

                        ' 使用 TryGetValue 检查键是否存在并获取对应的值
                        Dim columnIndex As List(Of Integer) = Nothing
                        ' Leaves columnIndex as Nothing when the header has no entry.
                        headerColumnsDic_.TryGetValue(SelectedItem, columnIndex)

                        ' 如果找到了（columnIndex 不是 Nothing ）
                        If columnIndex IsNot Nothing Then
                            ' 获得与head相配对的值
                            Dim HeaderCellValue As List(Of Integer) = Nothing
                            ' The column list this header had after the previous call, or Nothing
                            ' if it was unmapped.
                            HeadValueDic.TryGetValue(SelectedItem, HeaderCellValue)

                            ' This branch runs when the header was unmapped before or sits on one
                            ' column. Each collected source row is copied for every column in the
                            ' list. With several columns, later ones overwrite earlier ones, since
                            ' all write the same property.
                            If HeaderCellValue Is Nothing OrElse columnIndex.Count = 1 Then '只有一个时，直接赋表格的值
                                For Checkedrow = 0 To AllCheckedRowsIndex.Length - 1

                                    For Each ColumnIndexVal As Integer In columnIndex
                                        Dim cellValue As String = ""

                                        If grdSrcData.Rows(AllCheckedRowsIndex(Checkedrow)).Cells(ColumnIndexVal).Value IsNot Nothing Then
                                            cellValue = grdSrcData.Rows(AllCheckedRowsIndex(Checkedrow)).Cells(ColumnIndexVal).Value.ToString()
                                        End If

                                        Select Case ComboBoxLX.Text
                                            Case "柱钢筋表"
                                                ' The target row is chosen by position in the
                                                ' collected list, not by the source row index. For
                                                ' collected rows {0, 2}, target rows 0 and 1 receive
                                                ' source rows 0 and 2.
                                                Dim row As PoleRebarTableDataClass = GridView1.GetRow(Checkedrow) '这里改成循环绑定

                                                If row IsNot Nothing Then
                                                    Dim rowType = row.GetType()
                                                    Dim Props As PropertyInfo() = rowType.GetProperties()
                                                    For Each Prop As PropertyInfo In Props
                                                        If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                            ' 处理想要处理的属性
                                                            Try
                                                                ' SetValue throws if the text cannot be assigned to
                                                                ' the property. The catch sets hasChanged for the
                                                                ' message at the end and reads back the property's
                                                                ' current value.
                                                                Prop.SetValue(row, cellValue)
                                                            Catch ex As Exception
                                                                hasChanged = True
                                                                cellValue = Prop.GetValue(row).ToString()
                                                            End Try

                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            Case "梁钢筋表"
                                                ' Same lookup and write as the column case, applied
                                                ' to beam rows.
                                                Dim row As BeamRebarTableDataClass = GridView1.GetRow(Checkedrow) '这里改成循环绑定

                                                If row IsNot Nothing Then


                                                    Dim rowType = row.GetType()
                                                    Dim Props As PropertyInfo() = rowType.GetProperties()
                                                    For Each Prop As PropertyInfo In Props
                                                        If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                            Try
                                                                Prop.SetValue(row, cellValue)

                                                            Catch ex As Exception
                                                                hasChanged = True
                                                                cellValue = Prop.GetValue(row).ToString()
                                                            End Try
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                        End Select

                                    Next
                                Next
                            Else
                                '后面判断是否有需要删除的值
                                If columnIndex.Count <> HeaderCellValue.Count Then
                                    ' Runs when the header sits on several columns and the count
                                    ' differs from the stored one; equal counts write nothing. The
                                    ' list is walked backwards so RemoveAt(j) leaves the indexes
                                    ' not yet visited in place.
                                    For j = columnIndex.Count - 1 To 0 Step -1
                                        ' Example: stored {"X": [3]}, now [3, 5]. At j=1, column 5
                                        ' is new and its values are copied. At j=0, column 3 was
                                        ' stored, so it is reset to "-无-" and removed, leaving
                                        ' [5].
                                        Dim headerCelValue As Integer = columnIndex(j)
                                        Dim cellValue As String = ""

                                        If HeaderCellValue.Contains(headerCelValue) Then
                                            ' A column that already carried this header gives it
                                            ' up, so the newly picked column takes over.
                                            grdSrcData.Columns(headerCelValue).HeaderText = "-无-"
                                            columnIndex.RemoveAt(j)
                                            ' Reassigns the same list object, which is later
                                            ' stored in HeadValueDic, so the next call sees the
                                            ' pruned list.
                                            headerColumnsDic_(SelectedItem) = columnIndex
                                            ' Handlers are still detached, so setting the
                                            ' drop-down to "-无-" does not raise this method again.
                                            Dim colHeader As DataGridViewDropList.DataGridViewDropListColumnHeader = DirectCast(DirectCast(grdSrcData.Columns(headerCelValue), DataGridViewTextBoxColumn).HeaderCell, DataGridViewDropList.DataGridViewDropListColumnHeader)
                                            colHeader.dropDownListBox.SelectedItem = "-无-"
                                        Else
                                            ' Same positional copy as the single-column branch,
                                            ' but only from this new column. Here a failed write
                                            ' only sets hasChanged and leaves cellValue as read.
                                            For Checkedrow = 0 To AllCheckedRowsIndex.Length - 1
                                                cellValue = ""
                                                If grdSrcData.Rows(AllCheckedRowsIndex(Checkedrow)).Cells(headerCelValue).Value IsNot Nothing Then
                                                    cellValue = grdSrcData.Rows(AllCheckedRowsIndex(Checkedrow)).Cells(headerCelValue).Value.ToString()
                                                End If

                                                Select Case ComboBoxLX.Text
                                                    Case "柱钢筋表"
                                                        Dim row As PoleRebarTableDataClass = GridView1.GetRow(Checkedrow) '这里改成循环绑定
                                                        If row IsNot Nothing Then
                                                            Dim rowType = row.GetType()
                                                            Dim Props As PropertyInfo() = rowType.GetProperties()
                                                            For Each Prop As PropertyInfo In Props
                                                                If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                                    Try
                                                                        Prop.SetValue(row, cellValue)
                                                                    Catch ex As Exception
                                                                        hasChanged = True
                                                                    End Try
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                    Case "梁钢筋表"
                                                        Dim row As BeamRebarTableDataClass = GridView1.GetRow(Checkedrow) '这里改成循环绑定
                                                        If row IsNot Nothing Then
                                                            Dim rowType = row.GetType()
                                                            Dim Props As PropertyInfo() = rowType.GetProperties()
                                                            For Each Prop As PropertyInfo In Props
                                                                If Prop.Name.ToUpper.Contains(FieldNames(i).ToUpper) Then
                                                                    Try
                                                                        Prop.SetValue(row, cellValue)
                                                                    Catch ex As Exception
                                                                        hasChanged = True
                                                                    End Try
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If
                                                End Select
                                            Next

                                        End If
                                    Next

                                End If
                            End If


                        End If

                        Exit For
                    End If

                Next
            End If
        End If
        ' Mapping is finished; the stored map becomes the baseline for the next header change.
        isMesg = True
        Me.HeadValueDic = headerColumnsDic_
        ' The rows were changed through reflection, so the data source is rebound and refreshed to
        ' show the new values.
        grddestData.DataSource = TableRebarDataList
        GridView1.RefreshData()


        ' Reattaches the handler to every drop-list header, matching the removal done in the first
        ' loop.
        For i As Integer = 0 To grdSrcData.Columns.Count - 1
            Dim column As DataGridViewColumn = grdSrcData.Columns(i)

            ' 检查是否为自定义的 DataGridViewDropListColumnHeader
            If TypeOf column.HeaderCell Is DataGridViewDropList.DataGridViewDropListColumnHeader Then
                Dim header As DataGridViewDropList.DataGridViewDropListColumnHeader = DirectCast(column.HeaderCell, DataGridViewDropList.DataGridViewDropListColumnHeader)

                ' 重新添加事件处理程序
                AddHandler header.dropDownListBox.SelectedIndexChanged, AddressOf SelectedIndexChanged

            End If
        Next
        ' One message covers all failed writes in this call.
        If hasChanged Then


            MsgBox("数据设置失败", MsgBoxStyle.OkOnly, "提示")
        End If

        ' Repaints the source grid so headers changed to "-无-" or to the picked item become
        ' visible.
        grdSrcData.Refresh()

    End Sub

    ''' <summary>
    ''' 可能需要重新绑定数据 增加或减少列
    ''' </summary>
    Public Sub ComboBoxLX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLX.SelectedIndexChanged
        ' Saves under the previous table type before anything is cleared; PreviousComboboxText is
        ' only updated to the new type afterwards.
        SetDataBySQL(PreviousComboboxText) '保存数据库
        ' Removes every GridView1 column except the first.
        Do While GridView1.Columns.Count > 1
            GridView1.Columns.RemoveAt(GridView1.Columns.Count - 1)
        Loop

        grdSrcData.Columns.Clear()
        grddestData.DataSource = Nothing
        ' The component types loaded here also fill the RepositoryItemComboBox2 items below.
        CPTProTypeCol = GetComponentTypeData(ComboBoxLX.Text) '注意顺序
        GetDataBySQL()
        ' These arrays drive the header-to-field matching in SelectedIndexChanged for the chosen
        ' type.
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
        PreviousComboboxText = ComboBoxLX.Text
        RepositoryItemComboBox2.Items.Clear()
        ' The editor drop-down lists the FamilySymbol names of the loaded component types.
        For Each CPT As FamilySymbol In CPTProTypeCol
            RepositoryItemComboBox2.Items.Add(CPT.Name)
        Next
        ' Xtable is a one-based Collection; the first row's count minus one sets the source column
        ' count. If Xtable is empty, the previous XMaxColumnCount is kept.
        If Xtable IsNot Nothing AndAlso Xtable.Count > 0 Then
            Dim row As Collection = (Xtable.Item(1))
            XMaxColumnCount = row.Count - 1
        End If


        '这里是加载所有表头
        Loadgrdsrc(XMaxColumnCount, True)

        '这里是加载目标表动态表头
        Initgrddest() '特殊处理
        ' The special-format target layout is used only for the beam table; every other case
        ' builds the target header through SetColumnHeader.
        If isSpecialTable = True AndAlso ComboBoxLX.Text = "梁钢筋表" Then '仅梁钢筋表可以识别特殊格式
            LoadGrddestBySpecialTable()
        Else

            SetColumnHeader() ' 目标表头
        End If

        ' Runs last, after both grids are rebuilt for the new type.
        SetRightAndErrCount()
    End Sub

    ''' <summary>
    ''' Empty body, so the call returns False, the Boolean default.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD

    End Function

    ''' <summary>
    ''' Empty body; the interface call does nothing on this form.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad

    End Sub

    ''' <summary>
    ''' Empty body; the picked point is ignored.
    ''' </summary>
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub
End Class
