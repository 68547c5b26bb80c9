' Turns the text cells of a CAD table into rows of a form's grid, and reads grid rows back as
' TJPro objects for Revit. Cells are held in mObjList, and the extraction methods remove each cell
' they claim from it. GetColumnData or GetColumCells split the cells into column lists,
' ColumnsToRows regroups them into per-row collections, and AddDataGridViewRow writes rows to the
' grid without duplicates. GetTJColByDataGridView later reads the chosen grid rows and, for door,
' window and opening tables, resolves a family element through GetMCDTypeData. Both form and
' mObjList must be assigned before these methods run.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports CadLib.AllTableGroup
Imports RebarChange
Public MustInherit Class TJTableChange
    Inherits BaseTable


    ''' <summary>
    ''' Key under which the name column is stored in column dictionaries and row collections;
    ''' ColumnsToRows looks it up and GetColumnData adds it.
    ''' </summary>
    Public Const ColumnName As String = TJCName.Name

    ''' <summary>
    ''' The constructor leaves this Nothing, so it must be assigned before any method that reads the
    ''' grid or the combo box is called.
    ''' </summary>
    Protected form As TableChangeForm

    ''' <summary>
    ''' CAD的所有文字集合
    ''' </summary>
    Protected mObjList As List(Of Cell)

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Default for the overridable action: it brings the form forward and only shows a "not yet
    ''' available" dialog.
    ''' </summary>
    Public Overridable Sub MultiFloorChange()
        form.Focus()
        TaskDialog.Show("提示", "此功能尚未开放")
    End Sub


    ''' <summary>
    ''' 从datagridview中获取单元格集合
    ''' </summary>
    ''' <param name="arrRowIndex">默认获取所有行,只传一个值.否则传入行列表</param>
    ''' <returns>单元格集合</returns>
    Protected Function GetTJColByDataGridView(
        Optional arrRowIndex As Integer() = Nothing) As Collection
        Dim coll As New Collection

        Dim dic As New Dictionary(Of String, Element)

        ' The lookup dictionary is filled only for the door/window/opening table type; for any
        ' other type it stays empty, so ElemTypeId keeps its default 0.
        If form.ComboBoxLX.Text = "门窗洞表" Then
            GetMCDTypeData(dic, BuiltInCategory.OST_Doors)
            GetMCDTypeData(dic, BuiltInCategory.OST_Windows)
        End If

        Dim grdRows As DataGridViewRowCollection = form.grddestData.Rows
        ' With no indices every row is read: 5- or 6-cell rows go through TJFromRow, and other
        ' rows give only name and size, with no type.
        If arrRowIndex Is Nothing Then
            For Each dgrow As DataGridViewRow In grdRows
                If dgrow.Cells.Count = 5 OrElse dgrow.Cells.Count = 6 Then
                    coll.Add(TJFromRow(dgrow, dic))
                Else
                    Dim tj As New TJPro()
                    tj.RowIndex = dgrow.Index
                    ' Appending "" makes an empty cell read as an empty string rather than
                    ' Nothing.
                    tj.Name = CStr(dgrow.Cells(1).Value) + ""
                    tj.Size = CStr(dgrow.Cells(2).Value) + ""
                    coll.Add(tj)
                End If
            Next
            Return coll
        Else
            ' Each index must be a valid row index, or the indexer throws. On this path a 5-cell
            ' row is read in a different layout from the path above.
            For Each index In arrRowIndex
                Dim dgrow As DataGridViewRow = grdRows(index)
                If dgrow.Cells.Count = 5 Then
                    Dim tj As New TJPro()
                    tj.RowIndex = dgrow.Index
                    tj.Name = CStr(dgrow.Cells(1).Value) + ""
                    ' On a 5-cell row columns 2 and 3 are joined with "*", so "900" and "2100"
                    ' give a size of "900*2100", and the type is taken from column 4.
                    tj.Size = CStr(dgrow.Cells(2).Value) + "" + "*" + CStr(dgrow.Cells(3).Value) + ""
                    tj.Type = CStr(dgrow.Cells(4).Value) + ""
                    coll.Add(tj)
                ElseIf dgrow.Cells.Count = 6 Then
                    coll.Add(TJFromRow(dgrow, dic))
                Else
                    Dim tj As New TJPro()
                    tj.RowIndex = dgrow.Index
                    tj.Name = CStr(dgrow.Cells(1).Value) + ""
                    tj.Size = CStr(dgrow.Cells(2).Value) + ""
                    tj.Type = CStr(dgrow.Cells(3).Value) + ""
                    coll.Add(tj)
                End If
            Next

            Return coll
        End If

    End Function
    ''' <summary>
    ''' A row of 5 or 6 cells: name, size, bottom and type in columns 1 to 4, and on a 6-cell row a
    ''' type name in column 5 looked up in dic.
    ''' </summary>
    Private Function TJFromRow(dgrow As DataGridViewRow, dic As Dictionary(Of String, Element)) As TJPro
        Dim tj As New TJPro()
        tj.RowIndex = dgrow.Index
        tj.Name = CStr(dgrow.Cells(1).Value) + ""
        tj.Size = CStr(dgrow.Cells(2).Value) + ""
        tj.buttom = CStr(dgrow.Cells(3).Value)
        tj.Type = CStr(dgrow.Cells(4).Value) + ""
        ' The sixth cell is optional; when its text is not a key of dic, ElemTypeId stays 0.
        If dgrow.Cells.Count = 6 AndAlso dgrow.Cells(5).Value IsNot Nothing Then
            If dic.ContainsKey(dgrow.Cells(5).Value.ToString()) Then
                tj.ElemTypeId = dic(dgrow.Cells(5).Value.ToString()).Id.IntegerValue
            End If
        End If
        Return tj
    End Function
    ''' <summary>
    ''' 获取项目中门窗洞类型构件数据,来自族库,共后续查询使用
    ''' </summary>
    ''' <param name="dataCol">返回键名为族类型名称,值为类型id</param>
    Public Sub GetMCDTypeData(ByRef dataCol As Dictionary(Of String, Element),
                              ByVal category As BuiltInCategory)
        ' Collects every FamilySymbol of the given category in PubModule.m_doc; the dictionary
        ' values added below are the symbols' Family elements.
        Dim fs As IList(Of Element) =
            New FilteredElementCollector(PubModule.m_doc).
            OfClass(GetType(FamilySymbol)).OfCategory(category).ToElements
        Dim dicNew As New Dictionary(Of String, Element)
        For Each fsbl As FamilySymbol In fs
            Dim family As Family = fsbl.Family
            Dim ele As Element = Nothing
            Dim strName As String = family.Name
            ' Everything from the last "(" onward is dropped, so "Door(2)" becomes the key "Door"
            ' and several types of one family collapse to one key.
            If strName.Contains("(") Then
                Dim k As Integer = strName.LastIndexOf("("c)
                strName = strName.Substring(0, k)
            End If
            ' Names containing "CX" go straight into dataCol, while other names are staged in
            ' dicNew and appended after the loop. In both cases a key already in dataCol, for
            ' example from an earlier call with another category, keeps its first element.
            If strName.Contains("CX") Then
                If Not dataCol.ContainsKey(strName) Then
                    ele = family
                    dataCol.Add(strName, ele)
                End If
            Else
                If Not dicNew.ContainsKey(strName) Then
                    ele = family
                    dicNew.Add(strName, ele)
                End If
            End If
        Next
        If dicNew.Count > 0 Then
            For Each item As KeyValuePair(Of String, Element) In dicNew
                If Not dataCol.ContainsKey(item.Key) Then
                    dataCol.Add(item.Key, item.Value)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 根据默认的文字规则将单元格集合分割成列字典集合,调用此方法前类的obj必须已赋值
    ''' </summary>
    ''' <param name="tempDic">默认的文字规则</param>
    ''' <returns></returns>
    Protected Function GetColumnData(tempDic As Dictionary(Of String, String())) As Dictionary(Of String, List(Of Cell))
        Dim dic As New Dictionary(Of String, List(Of Cell))
        Dim index As Integer = 0
        Dim listDes As New List(Of Cell)
        Dim listSize As New List(Of Cell)
        ' The index advances only when nothing is removed, because RemoveAt shifts the next cell
        ' into the current position. A text that passes both tests counts as a name, since IsName
        ' is checked first.
        While index < mObjList.Count
            Dim cell As Cell = mObjList(index)
            '首先以名称作为特征将所有单元格分组
            If IsName(cell.Text, tempDic) Then
                listDes.Add(cell)
                mObjList.RemoveAt(index)
            ElseIf IsSize(cell.Text) Then
                listSize.Add(cell)
                mObjList.RemoveAt(index)
            Else
                index += 1
            End If
        End While
        dic.Add(ColumnName, listDes) '返回所有构件列表
        '处理尺寸
        UnionSplitSize(listSize)
        dic.Add("尺寸", listSize)

        Dim DGVColumnNames As New Collection
        '构造其他列的字典key为DGV列名: mObjList中找到的必定属于该列
        '尺寸标注类型描述 会有多个y都一样的情况
        For Each dgvColName As String In TJCName.ColumnNames
            If Not DGVColumnNames.Contains(dgvColName) Then Continue For
            Dim cell As Cell = DGVColumnNames(dgvColName)
            Dim index1 As Integer = 0
            Dim list1 As New List(Of Cell)

            While index1 < mObjList.Count
                Dim cell1 As Cell = mObjList(index1)
                If cell.isSameColumn(cell1) Then
                    list1.Add(cell1)
                    mObjList.RemoveAt(index1)
                Else
                    index1 += 1
                End If
            End While
            If list1.Count = 0 Then Continue For
            dic.Add(dgvColName, list1)
        Next
        Return dic
    End Function
    ''' <summary>
    ''' 将x,y相同成组的size合一
    ''' </summary>
    ''' <param name="listSize"></param>
    Private Sub UnionSplitSize(ByRef listSize As List(Of Cell))
        ' Same pattern as IsSize: whole texts such as "900x2100", "900X2100", "900×2100" or
        ' "900*2100" are kept as they are.
        Dim regex As New Regex("^\d+(×|X|x|\*)\d+$")
        Dim listSplitSize As New List(Of Cell)
        Dim index As Integer = 0
        ' Cells that IsSize accepted only as single numbers are moved out so they can be paired.
        While index < listSize.Count
            Dim textStr As String = listSize(index).Text
            If Not regex.IsMatch(textStr) Then
                listSplitSize.Add(listSize(index))
                listSize.RemoveAt(index)
            Else
                index += 1
            End If
        End While
        If listSplitSize.Count = 0 Then Return
        index = 0
        ' Each pass removes at least the cell at index, so the loop ends without incrementing
        ' index. The first later cell that isSameRow with it is the partner.
        While index < listSplitSize.Count
            Dim cell As Cell = listSplitSize(index)
            For index1 As Integer = index + 1 To listSplitSize.Count - 1
                Dim cell1 As Cell = listSplitSize(index1)
                If cell.isSameRow(cell1) Then
                    If cell1.IsOnRight(cell) Then
                        ' The cell for which the other IsOnRight gets the partner's text appended:
                        ' "900" and "2100" become "900x2100", and only that cell returns to
                        ' listSize.
                        cell.Text &= "x" & cell1.Text
                        listSize.Add(cell)
                    Else
                        cell1.Text &= "x" & cell.Text
                        listSize.Add(cell1)
                    End If
                    ' index1 is always greater than index, so this removal does not shift the cell
                    ' removed on the next line.
                    listSplitSize.RemoveAt(index1)
                    Exit For
                End If
            Next
            listSplitSize.RemoveAt(index)
        End While
    End Sub
    ''' <summary>
    ''' 将列字典转化为行集合列表 调用此方法前必须已经对离此cell最近的y-cell字典进行初次赋值
    ''' </summary>
    ''' <param name="dic">列字典list只有一个cell的，要求行字典key必须为列集合</param>
    ''' <returns>行集合Collection key为列头名称</returns>
    Protected Function ColumnsToRows(dic As Dictionary(Of String, List(Of Cell))) As List(Of Collection)
        If dic Is Nothing Then Return Nothing
        Dim namekey As String = ColumnName '名称
        ' Throws if dic has no name column. The name list is taken out of the caller's dictionary
        ' before the other columns are regrouped.
        Dim listName As List(Of Cell) = dic(namekey) '名称列
        dic.Remove(namekey)
        Dim lst As List(Of Collection) = GetKeyOfValueRow(dic)
        For Each cellDescription As Cell In listName
            For jj As Integer = 0 To lst.Count - 1
                Dim coll As Collection = lst(jj)
                ' Collection indices are 1-based, so this is the seed cell that GetKeyOfValueRow
                ' added first to each row.
                Dim cl As Cell = DirectCast(coll(1), Cell)
                ' A name cell is attached to every row whose seed isRowBelongTo it. A row that
                ' already has a name keeps the first match in listName order.
                If cl.isRowBelongTo(cellDescription) Then
                    If coll.Contains(namekey) Then
                        Continue For
                    End If
                    coll.Add(cellDescription, namekey)
                    lst(jj) = coll
                End If
            Next

        Next
        Return lst
    End Function


    ''' <summary>
    ''' 添加DataGridViewRow行
    ''' </summary>
    ''' <param name="values">传入数组</param>
    Protected Sub AddDataGridViewRow(ParamArray values As String())

        ' Nothing entries become "" so they compare equal to empty grid cells below.
        For ind As Integer = 0 To values.Length - 1
            If values(ind) Is Nothing Then
                values(ind) = ""
            End If
        Next
        Dim isExits As Boolean = False '是否已存在该值
        Dim j As Integer
        For Each row As DataGridViewRow In form.grddestData.Rows
            ' values must have at least as many entries as the row has cells, or values(i) throws.
            For i As Integer = 0 To row.Cells.Count - 1
                Dim cell As DataGridViewCell = row.Cells(i)
                If values(i) = If(cell.Value Is Nothing, "", cell.Value.ToString()) Then
                    j += 1
                End If
            Next
            '存在相同一行
            If j = row.Cells.Count Then
                isExits = True
                Exit For
            End If
            j = 0
        Next
        If isExits = False Then '不重复则添加
            form.grddestData.Rows.Add(values)
            ' The header shows the 1-based number of the new row, so the third row added is
            ' labelled "3".
            form.grddestData.Rows(form.grddestData.Rows.Count - 1).HeaderCell.Value =
                CStr(form.grddestData.Rows.Count)
        End If

    End Sub

    ''' <summary>
    ''' 将值相同的列合成到同一个coll集合中
    ''' </summary>
    ''' <param name="dic">待分类的字典</param>
    ''' <returns>返回值相同的字典列表组成的集合</returns>
    Protected Function GetKeyOfValueRow(dic As Dictionary(Of String, List(Of Cell))) As List(Of Collection)
        ' The seed column is the first entry in the dictionary's enumeration order, whatever its
        ' size.
        Dim dicValue As New KeyValuePair(Of String, List(Of Cell))
        For Each kv As KeyValuePair(Of String, List(Of Cell)) In dic
            dicValue = kv '表示使用尺寸最多的列. 表示值得个数的dic中键是名称, value是尺寸
            Exit For
        Next
        ' An empty dictionary leaves the default pair, whose Value is Nothing, so the result is
        ' Nothing.
        If dicValue.Value Is Nothing Then Return Nothing
        dic.Remove(dicValue.Key)
        Dim lst As New List(Of Collection)
        ' One collection per seed cell, keyed by column name. From each other column the first
        ' cell on the same row joins it and is removed, so it cannot join a second row; cells that
        ' match no seed stay in dic.
        For Each cellValue As Cell In dicValue.Value
            Dim coll As New Collection
            coll.Add(cellValue, dicValue.Key)
            For Each knv As KeyValuePair(Of String, List(Of Cell)) In dic
                For i As Integer = 0 To knv.Value.Count - 1
                    Dim c As Cell = knv.Value(i)
                    If cellValue.isSameRow(c) Then
                        coll.Add(c, knv.Key)
                        knv.Value.RemoveAt(i)
                        Exit For
                    End If
                Next
            Next
            lst.Add(coll)
        Next
        '一定存在多个值相同的情况    否则 返回nothing 但此时已经修改了dic
        Return lst
    End Function

    ''' <summary>
    ''' 是否满足默认的名称规则
    ''' </summary>
    ''' <param name="tempDic">默认名称规则</param>
    ''' <returns></returns>
    Protected Function IsName(textStr As String, tempDic As Dictionary(Of String, String()), Optional ByRef type As String = Nothing) As Boolean
        ' Returns on the first rule fragment found as a substring, in dictionary order, and
        ' reports that rule's key through type.
        For Each item As KeyValuePair(Of String, String()) In tempDic
            For Each one As String In item.Value '遍历数组
                If textStr.Contains(one) Then

                    type = item.Key
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' 是否是满足默认的size规则
    ''' </summary>
    ''' <param name="textStr">文字内容</param>
    ''' <returns>true:满足 false:不满足</returns>
    Protected Function IsSize(textStr As String) As Boolean
        Dim regex As New Regex("^\d+(×|X|x|\*)\d+$")
        textStr = textStr.Trim()
        If regex.IsMatch(Trim(textStr)) Then Return True
        ' Otherwise a plain number counts as a size only if it is above 400 and its text ends in
        ' 5, 50 or 00: "2100" and "1005" pass, while "350" and "1234" fail.
        If IsNumeric(textStr) Then '是数字
            Dim regex1 As New Regex("(50|00|5)$")
            Dim numInt As Integer = CInt(textStr)
            If numInt > 400 Then
                If regex1.IsMatch(textStr) Then
                    Return True
                End If
            End If

        End If
        Return False
    End Function
    ''' <summary>
    ''' 初始化datagridview
    ''' </summary>
    ''' <param name="columnName">需要设置下拉列表的列名</param>
    ''' <param name="dropListItems">下拉列表内容</param>
    Protected Sub InitDataGridView(columnName As String, dropListItems As String())
        ' The drop-down items always go to the fourth column, which must be a
        ' DataGridViewComboBoxColumn or the cast fails.
        Dim txt As DataGridViewComboBoxColumn = form.grddestData.Columns(3)
        txt.Items.Clear()
        For Each item As String In dropListItems
            txt.Items.Add(item)
        Next
        ' Headers follow TJCName.ColumnNames in order. The first index the grid does not have
        ' throws, and the loop stops there.
        For index As Integer = 0 To TJCName.ColumnNames.Length - 1
            Try
                form.grddestData.Columns(index).HeaderText = TJCName.ColumnNames(index)
            Catch ex As Exception
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 获取列头字典中符合某些属性的列头所对应的类表数据
    ''' </summary>
    ''' <param name="ColumnNames">列头数组</param>
    ''' <param name="filters">对应的过滤数组</param>
    ''' <returns>列头所对应的所有数据</returns>
    Protected Function GetColumCells(ColumnNames As String(), ByVal filters As String()) As Collection
        ' Spaces are removed before matching, so a cell reading "名 称" still matches the fragment
        ' "名称".
        Dim rgx As New Regex(" ")
        Dim coll As New Collection
        Dim filterHeaderName As Collection = TJCName.GetFilterHeaderName(ColumnNames, filters)
        For Each name As String In ColumnNames
            If Not filterHeaderName.Contains(name) Then
            Else
                Dim filter As String() = DirectCast(filterHeaderName.Item(name), String())
                Dim list As New List(Of Cell)
                ' Each fragment of the header's filter pulls every remaining cell that contains
                ' it. Only the topmost of those cells is returned, under the header name.
                For Each fstr As String In filter
                    Dim index As Integer = 0
                    While index < mObjList.Count
                        Dim cell As Cell = mObjList(index)

                        Dim text As String = rgx.Replace(cell.Text, "").Trim()
                        If text.Contains(fstr) Then
                            list.Add(cell)
                            mObjList.RemoveAt(index)
                        Else
                            index += 1
                        End If
                    End While
                Next
                If list.Count = 0 Then Continue For
                coll.Add(GetTopCell(list), name)
            End If
        Next

        Return coll
    End Function
    ''' <summary>
    ''' 返回单元格中最上面的一个,并将其他删除
    ''' </summary>
    ''' <param name="listCell">选中的单元格整合</param>
    ''' <returns></returns>
    Private Function GetTopCell(listCell As List(Of Cell)) As Cell
        ' Callers pass a non-empty list; a single cell is returned without touching mObjList.
        If listCell.Count = 1 Then Return listCell(0)
        Dim indexMin As Integer = 0
        For i As Integer = 1 To listCell.Count - 1 '选择y中点最大的
            Dim cell1 As Cell = listCell(indexMin)
            Dim cell2 As Cell = listCell(i)
            ' Keeps the cell with the largest DblMbr.YMax; on a tie the earlier cell stays.
            If CType(cell1.Union, GraphicsBlock).DblMbr.YMax < CType(cell2.Union, GraphicsBlock).DblMbr.YMax Then
                indexMin = i
            End If
        Next
        For j As Integer = 0 To listCell.Count - 1
            If j <> indexMin Then
                ' The cells not chosen go back to the end of mObjList so later extraction steps
                ' can still claim them.
                Me.mObjList.Add(listCell(j))
            End If
        Next
        Return listCell(indexMin)
    End Function
    ''' <summary>
    ''' tj转化到Revit的一些属性
    ''' </summary>
    Protected Class TJPro
        ''' <summary>
        ''' Filled from a grid row by GetTJColByDataGridView; ElemTypeId stays 0 when no family was
        ''' matched.
        ''' </summary>
        Public Name, Size, Type As String
        Public ElemTypeId As Integer
        Public Level As String
        Public buttom As String
        ''' <summary>
        ''' datagridview中对应的行索引
        ''' </summary>
        Public RowIndex As Integer
        ''' <summary>
        '''也可以通过缓存 首次加载时 生成一次 不要每次点击生成
        ''' </summary>
        Public cell As Cell
    End Class
    Protected Class TJCName
        Public Const Name As String = "名称"
        Public Const Size As String = "尺寸"
        Public Const Type As String = "类型"
        Public Const Level As String = "标高"
        ''' <summary>
        ''' This order is used as the grid header order in InitDataGridView and as the column keys
        ''' tried in GetColumnData.
        ''' </summary>
        Public Shared ColumnNames As String() = New String() {Name, Level, Size, Type}
        ''' <summary>
        ''' Pairs each header with the filter at the same index. A missing or Nothing filter skips
        ''' the header, and a repeated header name makes Collection.Add throw.
        ''' </summary>
        Public Shared Function GetFilterHeaderName(columnNams As String(), columnFilters As String()) As Collection
            Dim coll As New Collection
            For i As Integer = 0 To columnNams.Length - 1
                Dim filter As String = Nothing
                Try
                    filter = columnFilters(i) '每个列头的过滤条件
                Catch ex As Exception

                End Try
                If filter Is Nothing Then Continue For

                ' Filters are split on ASCII commas, full-width commas and "、", so "名称,编号" gives
                ' two fragments.
                Dim rgx As New Regex("[,，、]")
                Dim filterArrary As String() = rgx.Split(filter)
                coll.Add(filterArrary, columnNams(i))
            Next
            Return coll
        End Function
    End Class
End Class
