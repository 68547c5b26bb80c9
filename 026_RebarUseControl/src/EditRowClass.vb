' Builds DevExpress vertical-grid EditorRow objects for property items described by XML nodes,
' with one builder per editor kind: text box, combo list, button edit, check box and radio group.
' Each builder reads the node's "default" attribute and replaces it with the stored value found in
' colpublic under the item's IndexName. It reports through isdefault whether the two match,
' creates the repository editor returned through the ByRef argument, and attaches that editor to a
' new row. The public fields pubid, Layid and PropertyType are read while each row is built, so
' callers set them before calling a builder. AddFormEdit also calls GetValue, which looks up a
' calculation setting through RebarEngine.SqlRebarData.
Imports ProjectXmlAndImge
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports DataStructureLib
Imports DevExpress.XtraEditors.Repository
Imports SqlDbOperating

Public Class EditRowClass
    ''' <summary>
    ''' Set by the constructor and read only in GetValue, where it is passed to the calc-set query.
    ''' </summary>
    Dim className As String = ""
    ''' <summary>
    ''' Written into a row's CustomizationCaption when PropertyType is 1, so it must be set before
    ''' the builders run.
    ''' </summary>
    Public pubid As Integer = 0
    ''' <summary>
    ''' Written into CustomizationCaption when PropertyType is 2; a nonzero value also makes
    ''' GetValue skip its database lookup.
    ''' </summary>
    Public Layid As Integer = 0
    ''' <summary>
    ''' The builders only handle 1 and 2; any other value leaves CustomizationCaption and ToolTip
    ''' unset on the row.
    ''' </summary>
    Public PropertyType As Integer = 1 '0:公共属性 1:专有属性
    Sub New(ByVal className As String)
        Me.className = className
    End Sub
    ''' <summary>
    ''' 普通文本框--增加文本框到属性页
    ''' </summary>
    Public Function AddTextEdit(ByVal colpublic As Collection, ByVal PFProperty As PropertyItemData,
                          ByRef textEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit,
                          Optional ByRef isdefault As Boolean = True) As EditorRow
        '设置单元格默认值
        Dim value As String = PFProperty.Node.GetAttribute("default")
        ' valuedb starts as the XML default and is replaced by the stored value when colpublic has
        ' an entry for this item.
        Dim valuedb As String = value
        ' Each colpublic entry is a String array keyed by IndexName, and element 2 holds the saved
        ' value.
        If colpublic IsNot Nothing AndAlso colpublic.Contains(PFProperty.IndexName) = True Then
            Dim items() As String = Nothing
            items = colpublic.Item(PFProperty.IndexName)
            valuedb = items(2)
        End If
        ' The comparison ignores case, so a stored "True" against a default of "true" still counts
        ' as unchanged.
        If String.Compare(valuedb, value, True) = 0 Then
            isdefault = True '表示值没有界面调整
        Else
            isdefault = False
        End If
        ''设置单元格类型
        textEdit = New RepositoryItemTextEdit
        textEdit.Name = PFProperty.Node.GetAttribute("Name").ToString()
        textEdit.MaxLength = 1000
        ''设置单元格属性 
        Dim row As New EditorRow
        CType(row, EditorRow).Properties.RowEdit = textEdit
        CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Caption")
        ' If the Caption attribute is empty, the Name attribute is used as the caption.
        If CType(row, EditorRow).Properties.Caption = "" Then CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Name")
        CType(row, EditorRow).Properties.FieldName = PFProperty.Node.GetAttribute("checkname")
        ' ToolTip holds the property type as text ("1" or "2"), and CustomizationCaption holds the
        ' matching id.
        If PropertyType = 1 Then
            CType(row, EditorRow).Properties.CustomizationCaption = pubid.ToString() '专业属性
            row.Properties.ToolTip = 1.ToString()
        ElseIf PropertyType = 2 Then
            CType(row, EditorRow).Properties.CustomizationCaption = Layid.ToString() '专业属性
            row.Properties.ToolTip = 2.ToString()
        End If

        CType(row, EditorRow).Properties.Value = valuedb
        ' Row Name equals the colpublic key, and Tag keeps the PropertyItemData so later handlers
        ' can reach the XML node.
        CType(row, EditorRow).Name = PFProperty.IndexName
        CType(row, EditorRow).Tag = PFProperty
        ' An IsUpdate value of "false", in any letter case, makes the editor read-only.
        If PFProperty.Node.GetAttribute("IsUpdate") IsNot Nothing AndAlso PFProperty.Node.GetAttribute("IsUpdate").ToString.ToUpper = "FALSE" Then
            textEdit.ReadOnly = True
        End If

        Return row
    End Function
    ''' <summary>
    ''' 添加下拉--ListEdit
    ''' </summary>
    Public Function AddListEdit(ByVal colpublic As Collection, ByVal PFProperty As PropertyItemData, ByRef rtb As RepositoryItemComboBox, Optional ByRef isdefault As Boolean = True) As EditorRow
        rtb = New RepositoryItemComboBox()
        '设置单元格默认值
        Dim value As String = PFProperty.Node.GetAttribute("default")
        Dim valuedb As String = value

        If colpublic IsNot Nothing Then
            If colpublic.Contains(PFProperty.IndexName) = True Then
                Dim items() As String = Nothing
                items = colpublic.Item(PFProperty.IndexName)
                valuedb = items(2)
            End If
        End If
        Dim defaultvalue As String = PFProperty.Node.GetAttribute("default")

        If String.Compare(valuedb, defaultvalue, True) = 0 Then
            isdefault = True '表示值没有界面调整
        Else
            isdefault = False
        End If

        Dim values() As String = Nothing
        Dim strhint As String = ""
        Dim hintField As String = PFProperty.Node.GetAttribute("hint")

        ' The hint attribute is passed to DBOperationClass.GetValuecol, and any non-empty result
        ' is appended to the List options as further semicolon-separated entries.
        If hintField <> "" Then
            strhint = DBOperationClass.GetValuecol(hintField)
        End If

        If strhint <> "" Then
            values = (PFProperty.Node.GetAttribute("List") + ";" + strhint).Split(";")
        Else
            values = PFProperty.Node.GetAttribute("List").Split(";")
        End If
        ' Duplicates are dropped while first-seen order is kept: List "A;B" plus hint "B;C" gives
        ' A, B, C.
        values = values.Distinct.ToArray()

        ' With the mouse wheel and auto-complete turned off, the value changes only through
        ' explicit selection or typing.
        rtb.AllowMouseWheel = False
        rtb.AutoComplete = False
        For i As Integer = 0 To values.Length - 1
            rtb.Items.Add(values(i))
        Next
        rtb.EditFormat.FormatType = DevExpress.Utils.FormatType.None '不格式化编辑器的值 显示时才格式化
        rtb.Name = PFProperty.Node.GetAttribute("Name")
        '设置单元格属性 
        Dim row As New EditorRow
        CType(row, EditorRow).Properties.RowEdit = rtb

        CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Caption")


        ' When updates are disabled, the text box is locked so only list items can be picked. A
        ' stored value missing from the list is then replaced by the first option: with List "A;B"
        ' and stored "C", the row shows "A".
        If PFProperty.Node.GetAttribute("IsUpdate") IsNot Nothing AndAlso PFProperty.Node.GetAttribute("IsUpdate").ToUpper.ToString = "FALSE" Then
            CType(rtb, RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            If values.Contains(valuedb) = False AndAlso values IsNot Nothing AndAlso values.Length > 0 Then
                valuedb = values(0)
            End If
        End If
        If CType(row, EditorRow).Properties.Caption = "" Then CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Name")
        CType(row, EditorRow).Properties.FieldName = PFProperty.Node.GetAttribute("check")
        If PropertyType = 1 Then
            CType(row, EditorRow).Properties.CustomizationCaption = pubid.ToString() '专业属性
            row.Properties.ToolTip = 1.ToString()
            ' Only the combo editor also carries the id in its own Tag; the other builders keep it
            ' on the row alone.
            rtb.Tag = pubid.ToString()
        ElseIf PropertyType = 2 Then
            CType(row, EditorRow).Properties.CustomizationCaption = Layid.ToString() '专业属性
            rtb.Tag = Layid.ToString()
            row.Properties.ToolTip = 2.ToString()
        End If
        CType(row, EditorRow).Properties.Value = valuedb

        CType(row, EditorRow).Name = PFProperty.IndexName
        CType(row, EditorRow).Tag = PFProperty
        Return row
    End Function
    ''' <summary>
    ''' 添加按钮按钮
    ''' </summary>
    Public Function AddFormEdit(ByVal colpublic As Collection, ByVal PFProperty As PropertyItemData,
                          ByRef rte As RepositoryItemButtonEdit,
                          Optional ByRef isdefault As Boolean = True) As EditorRow
        '设置单元格默认值
        Dim value As String = PFProperty.Node.GetAttribute("default")
        Dim valuedb As String = value
        If colpublic IsNot Nothing AndAlso colpublic.Contains(PFProperty.IndexName) = True Then
            ' With the "按规范" default, the displayed value stays the default even when a stored
            ' entry exists. The first comparison therefore sets isdefault to True, and only the
            ' check below can clear it.
            If PFProperty.Node.GetAttribute("default") = "按规范" Then
                valuedb = value
            Else
                Dim items() As String = Nothing
                items = colpublic.Item(PFProperty.IndexName)
                valuedb = items(2)
            End If

        End If
        If String.Compare(valuedb, value, True) = 0 Then
            isdefault = True '表示值没有界面调整
        Else
            isdefault = False
        End If

        '判断按规范是否更改
        If value = "按规范" Then
            Dim result As String = ""
            ' The stored value becomes the fallback that GetValue returns when its lookup finds
            ' nothing.
            If colpublic IsNot Nothing AndAlso colpublic.Contains(PFProperty.IndexName) Then
                result = CType(colpublic.Item(PFProperty.IndexName), Array).GetValue(2).ToString
            End If

            Dim calcPSm As String = GetValue(PFProperty.IndexName, result)

            ' isdefault is cleared only when the looked-up value is non-empty and differs from the
            ' node's Paramsm attribute.
            If calcPSm IsNot Nothing AndAlso calcPSm <> "" AndAlso calcPSm <> PFProperty.Node.GetAttribute("Paramsm") Then
                isdefault = False
            End If
        End If
        RebarEngine.ExpressValueUtility.RemoveValueParentheses(valuedb)

        ''设置单元格类型
        rte = New RepositoryItemButtonEdit
        rte.Name = PFProperty.Node.GetAttribute("Name")
        ' The button editor carries the PropertyItemData in its Tag, as the row does, so handlers
        ' of the button can reach the node.
        rte.Tag = PFProperty
        ''设置单元格属性 
        Dim row As New EditorRow
        CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Caption")
        CType(row, EditorRow).Properties.FieldName = PFProperty.Node.GetAttribute("check")
        If PropertyType = 1 Then
            CType(row, EditorRow).Properties.CustomizationCaption = pubid.ToString() '专业属性
            row.Properties.ToolTip = 1.ToString()
        ElseIf PropertyType = 2 Then
            CType(row, EditorRow).Properties.CustomizationCaption = Layid.ToString() '专业属性
            row.Properties.ToolTip = 2.ToString()
        End If

        CType(row, EditorRow).Name = PFProperty.IndexName
        CType(row, EditorRow).Properties.RowEdit = rte
        If PFProperty.Node.GetAttribute("IsUpdate") IsNot Nothing AndAlso PFProperty.Node.GetAttribute("IsUpdate").ToUpper.ToString = "FALSE" Then
            CType(rte, RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        End If
        CType(row, EditorRow).Properties.Value = valuedb
        CType(row, EditorRow).Tag = PFProperty
        Return row
    End Function

    ''' <summary>
    ''' Returns the "value" column of the first row from the calc-set query, or the result argument
    ''' when nothing is found.
    ''' </summary>
    Function GetValue(ByVal str As String, ByVal result As String) As String
        Dim table As Integer = 0
        ' table is 2 when Layid is nonzero and 3 otherwise. Only table 3 runs a query here, so
        ' with a nonzero Layid the function returns result unchanged.
        If Layid <> 0 Then
            table = 2
        Else : table = 3
        End If
        ' The loop drops the first underscore-separated segment and rejoins the rest, so "X_Y_Z"
        ' becomes "Y_Z". A name without an underscore yields an empty string.
        Dim list As List(Of String) = str.Split("_").ToList
        Dim name As String = ""
        Dim dsValue As DataSet
        For i As Integer = 1 To list.Count - 1
            name += list(i)
            If (i < list.Count - 1) Then
                name += "_"
            End If
        Next
        dsValue = Nothing
        Dim Values As New Collection
        If table = 3 Then
            dsValue = RebarEngine.SqlRebarData.Load_ins_cpt_item_rebar_calcSet(name, className)
        ElseIf table = 1 Then
            dsValue = RebarEngine.SqlRebarData.Load_ins_cpt_item_rebar_calcSet(name, className)
            If dsValue IsNot Nothing AndAlso dsValue.Tables.Count > 0 AndAlso dsValue.Tables(0).Rows.Count > 0 Then
                Values.Add(dsValue.Tables(0).Rows(0)("value").ToString())
            End If
            dsValue = RebarEngine.SqlRebarData.Load_ins_cpt_item_rebar_property_calcSet(str, pubid)
        End If
        ' When there are no tables or no rows, any value collected in Values wins; otherwise the
        ' caller's result is returned.
        If dsValue Is Nothing OrElse dsValue.Tables.Count = 0 OrElse dsValue.Tables(0).Rows.Count = 0 Then
            If Values.Count > 0 Then result = Values(1).ToString()
            Return result
        End If
        result = dsValue.Tables(0).Rows(0)("value").ToString()
        Return result
    End Function
    ''' <summary>
    ''' 添加复选框
    ''' </summary>
    Public Function AddCheckEdit(ByVal colpublic As Collection, ByVal PFProperty As PropertyItemData, ByRef chebox As RepositoryItemCheckEdit,
                          Optional ByRef isdefault As Boolean = True) As EditorRow
        '设置单元格默认值
        Dim value As String = PFProperty.Node.GetAttribute("default")
        Dim valuedb As String = value


        ' The stored value in element 2 overrides the default, exactly as in the other builders.
        If colpublic IsNot Nothing AndAlso colpublic.Contains(PFProperty.IndexName) = True Then
            Dim items() As String = Nothing
            items = colpublic.Item(PFProperty.IndexName)
            valuedb = items(2)
        End If
        If String.Compare(valuedb, value, True) = 0 Then
            isdefault = True '表示值没有界面调整
        Else
            isdefault = False
        End If

        ''设置单元格类型
        chebox = New RepositoryItemCheckEdit
        chebox.Name = PFProperty.Node.GetAttribute("Name")
        ''设置单元格属性 
        Dim row As New EditorRow
        CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Caption")
        CType(row, EditorRow).Properties.FieldName = PFProperty.Node.GetAttribute("check")
        If PropertyType = 1 Then
            CType(row, EditorRow).Properties.CustomizationCaption = pubid.ToString() '专业属性
            row.Properties.ToolTip = 1.ToString()
        ElseIf PropertyType = 2 Then
            CType(row, EditorRow).Properties.CustomizationCaption = Layid.ToString() '专业属性
            row.Properties.ToolTip = 2.ToString()
        End If
        CType(row, EditorRow).Name = PFProperty.IndexName
        CType(row, EditorRow).Properties.RowEdit = chebox

        ' Only "true", in any letter case, checks the box; any other text, including an empty
        ' string, leaves it unchecked.
        If valuedb.ToLower = "true" Then
            CType(row, EditorRow).Properties.Value = True
        Else
            CType(row, EditorRow).Properties.Value = False
        End If
        CType(row, EditorRow).Tag = PFProperty
        Return row
    End Function

    ''' <summary>
    ''' 添加单选按钮
    ''' </summary>
    Public Function AddRadioEdit(ByVal colpublic As Collection, ByVal PFProperty As PropertyItemData, ByRef rra As RepositoryItemRadioGroup, Optional ByRef isdefault As Boolean = True) As EditorRow
        '设置单元格默认值
        Dim value As String = PFProperty.Node.GetAttribute("default")
        Dim valuedb As String = value
        If colpublic IsNot Nothing AndAlso colpublic.Contains(PFProperty.IndexName) = True Then
            Dim items() As String = Nothing
            items = colpublic.Item(PFProperty.IndexName)
            valuedb = items(2)
        End If

        Dim rg As DevExpress.XtraEditors.Controls.RadioGroupItem = Nothing
        Dim values() As String = Nothing
        ' The explain attribute lists the choices separated by semicolons, and one radio item is
        ' created for each entry in order.
        values = PFProperty.Node.GetAttribute("explain").Split(";")
        rra = New RepositoryItemRadioGroup()
        rra.AccessibleName = PFProperty.Node.GetAttribute("Name")
        For i As Integer = 0 To values.Length - 1
            rg = New DevExpress.XtraEditors.Controls.RadioGroupItem
            rg.Description = values(i)
            rra.Items.Add(rg)

        Next

        RebarEngine.ExpressValueUtility.RemoveValueParentheses(valuedb)
        ' valuedb must be a whole number from 1 to the item count and is used as a 1-based
        ' position: "2" marks Items(1), the second choice, with the value True.
        rra.Items(CInt(valuedb) - 1).Value = True

        Dim row As New EditorRow
        CType(row, EditorRow).Properties.Caption = PFProperty.Node.GetAttribute("Caption")
        CType(row, EditorRow).Properties.FieldName = PFProperty.Node.GetAttribute("check")
        If PropertyType = 1 Then
            CType(row, EditorRow).Properties.CustomizationCaption = pubid.ToString() '专业属性
            row.Properties.ToolTip = 1.ToString()
        ElseIf PropertyType = 2 Then
            CType(row, EditorRow).Properties.CustomizationCaption = Layid.ToString() '专业属性
            row.Properties.ToolTip = 2.ToString()
        End If
        CType(row, EditorRow).Name = PFProperty.IndexName

        CType(row, EditorRow).Properties.RowEdit = rra

        ' The stored number is also shown as NullText, and the row value is set to True to match
        ' the Value given to the selected item.
        CType(row, EditorRow).Properties.RowEdit.NullText = valuedb
        CType(row, EditorRow).Properties.Value = True
        CType(row, EditorRow).Tag = PFProperty
        Return row

    End Function

End Class
