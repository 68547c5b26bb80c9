' Dialog that edits elevation values for the drawing objects listed in fids on layer fno and saves
' them as new property records. Loadlay_cpt_property fills a two-column grid of label and value
' from the database and from the objects' current layer properties. CheckVal checks an edited
' value against the dropdown that SetItemsVal fills. For a paired top/bottom property found by
' IsUpDown, CheckVal also derives the partner row by adding or subtracting GetHeight.
' OK_Button_Click reads the grid by label and calls ComHeightAdjust for each object, which stores
' a new record through EditCptParam, edits the object, refreshes related wall members in 3D and
' flips the pen-code parity. CheckBoxHeight chooses between a read-only grid sent with Isproper 1
' and values typed into the grid.
Imports Func

Public Class ComHeightDlg
    ''' <summary>
    ''' Item id used as the pid in the property queries. A positive value selects instance tables
    ''' (ins_cpt_*). Zero or negative selects public tables through Math.Abs(type).
    ''' </summary>
    Dim type As Integer = 0
    ''' <summary>
    ''' Validation result of the last CheckVal. OK_Button_Click does nothing while it is False.
    ''' Ticking CheckBoxHeight sets it back to True.
    ''' </summary>
    Dim IsRight As Boolean = True
    ''' <summary>
    ''' Set once CheckVal has run, so OK_Button_Click re-checks the current cell before reading the
    ''' grid.
    ''' </summary>
    Dim IsCheck As Boolean = False
    Public CadObj As CadLib.CadCore
    Public fno As Integer = 0 '图元层号
    ''' <summary>
    ''' Layer passed to SetComColor and ReSetComColor. Property edits use fno instead.
    ''' </summary>
    Public ffno As Integer = 0
    Public fids As Integer() = Nothing '图元对象
    ''' <summary>
    ''' Set by CheckVal when it writes a derived top value into row 0. It makes OK_Button_Click
    ''' recompute the top for each object from the "基础底绝对标高(mm)" row and that object's own height.
    ''' </summary>
    Private Istzjddbg As Boolean = False '是上返和下返改变

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf ComHeightDlg_Load
    End Sub

    ''' <summary>
    ''' Applies the dialog to every object in fids. Isproper 1 with empty heights is used when
    ''' CheckBoxHeight is ticked, otherwise Isproper 0 with the grid values. It then closes with
    ''' DialogResult.OK, unless validation fails, in which case the dialog stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Isproper As Integer = 0

        If IsRight = False Then
            Return
        End If
        Dim irow As Integer
        ' With the box ticked, the grid is ignored and each object goes back to the even-to-odd
        ' pen code through ReSetComColor.
        If CheckBoxHeight.Checked Then
            Isproper = 1

            CadObj.NewStep()

            For irow = 0 To fids.Length - 1
                ComHeightAdjust(Isproper, Nothing, "", "", "", fno, fids(irow))
                ReSetComColor(ffno, fids(irow))
            Next
        Else
            Dim upheight1 As String
            Dim upheight2 As String
            Dim downheight As String
            Dim zcdheight As String
            Dim basebottom As String
            Isproper = 0
            ' Re-validates the cell still being edited, because its value may not have passed
            ' through CheckVal yet. This can clear IsRight and stop the save.
            If IsCheck Then
                CheckVal(grdComHeight.CurrentRow.Index, grdComHeight.CurrentCell.ColumnIndex, grdComHeight.CurrentRow.Cells(1).Value, False)
            End If
            If IsRight = False Then
                Return
            End If
            Dim i As Integer

            ' These start as Nothing, so any label missing from the grid reaches ComHeightAdjust
            ' as Nothing. basebottom starts as "".
            upheight1 = Nothing
            upheight2 = Nothing
            downheight = Nothing
            zcdheight = Nothing
            basebottom = ""
            ' Reads values by label rather than by row index, because the two load queries return
            ' different sets of rows. Both top labels fill upheight1 and upheight2 with the same
            ' value. Both bottom labels go into downheight, and the later row wins.
            For i = 0 To grdComHeight.Rows.Count - 1
                If grdComHeight.Rows(i).Cells(0).Value = "楼层 顶标高(mm)" Or grdComHeight.Rows(i).Cells(0).Value = "基础顶绝对标高(mm)" Then
                    upheight1 = grdComHeight.Rows(i).Cells(1).Value
                    upheight2 = grdComHeight.Rows(i).Cells(1).Value
                ElseIf grdComHeight.Rows(i).Cells(0).Value = "支撑点底标高(mm)" Then
                    zcdheight = grdComHeight.Rows(i).Cells(1).Value
                ElseIf grdComHeight.Rows(i).Cells(0).Value = "楼层 底标高(mm)" Then
                    downheight = grdComHeight.Rows(i).Cells(1).Value
                ElseIf grdComHeight.Rows(i).Cells(0).Value = "底绝对标高(mm)" Then
                    downheight = grdComHeight.Rows(i).Cells(1).Value
                ElseIf grdComHeight.Rows(i).Cells(0).Value = "基础底绝对标高(mm)" Then
                    basebottom = grdComHeight.Rows(i).Cells(1).Value
                End If
            Next
            CadObj.NewStep()
            ' Each object may have a different height, so the top is rebuilt per object from the
            ' base bottom, and the grid top is restored at the start of every pass.
            If Istzjddbg Then
                Dim basebottom1 As String = basebottom
                Dim propertyname As String = "基础底绝对标高(mm)"
                Dim gridup1 As String = upheight1
                Dim gridup2 As String = upheight2

                For irow = 0 To fids.Length - 1
                    upheight1 = gridup1
                    upheight2 = gridup2
                    Dim objrec As New CadLib.GraphyRec
                    CadObj.GetRecByfid(fno, fids(irow), objrec)

                    Dim ftype As Integer = objrec.type
                    Dim yun As Boolean = False
                    ' Only when the object's type has the base-bottom property in a top/bottom
                    ' pair. For example, a base bottom of -1500 and a GetHeight of 600 give a top
                    ' of -900 for both upheight1 and upheight2. Text that is not numeric is copied
                    ' unchanged.
                    If IsUpDown(ftype, propertyname, yun) Then
                        Dim heigth As Integer = GetHeight(ftype)
                        If yun = False Then
                            Dim nowval As String = ""

                            If IsNumeric(basebottom1) Then
                                nowval = CInt(basebottom1) + heigth
                            Else
                                nowval = basebottom1
                            End If
                            upheight1 = nowval
                            upheight2 = upheight1
                        End If

                    End If
                    ' downheight and zcdheight pass through as read from the grid, and basebottom
                    ' itself is not passed on.
                    ComHeightAdjust(Isproper, upheight1, upheight2, downheight, zcdheight, fno, fids(irow))
                    ' Custom values move an odd pen code to the next even one, the opposite of the
                    ' ticked branch.
                    SetComColor(ffno, fids(irow))
                Next

            Else
                For irow = 0 To fids.Length - 1
                    ComHeightAdjust(Isproper, upheight1, upheight2, downheight, zcdheight, fno, fids(irow))
                    SetComColor(ffno, fids(irow))
                Next

            End If


        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Adds 1 to an odd pen code, for example 5 becomes 6. Even codes and objects not found are
    ''' left alone, so calling it twice changes nothing more.
    ''' </summary>
    Private Sub SetComColor(ByVal fno As Integer, ByVal fid As Integer)

        Dim GraphyObj As CadLib.GraphicsBlock

        GraphyObj = CadObj.GetObjValue(fno, fid)
        If GraphyObj Is Nothing Then
            Return
        End If
        If GraphyObj.PenCode Mod 2 = 0 Then
            Return
        End If
        CadObj.SetGraphyColor(fno, fid, GraphyObj.PenCode + 1)


    End Sub
    ''' <summary>
    ''' Subtracts 1 from an even pen code, for example 6 becomes 5. Odd codes and objects not found
    ''' are left alone. Together with SetComColor, this keeps each object's code within one odd/even
    ''' pair.
    ''' </summary>
    Private Sub ReSetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim GraphyObj As CadLib.GraphicsBlock
        GraphyObj = CadObj.GetObjValue(fno, fid)
        If GraphyObj Is Nothing Then
            Return
        End If


        If GraphyObj.PenCode Mod 2 = 1 Then
            Return
        End If

        CadObj.SetGraphyColor(fno, fid, GraphyObj.PenCode - 1)

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills grdComHeight for the object with id. Property names and default values come from the
    ''' item's property table, and actual values come from Getlay_cpt_property. If ishead is not 0,
    ''' the grid keeps its default values and CheckBoxHeight is ticked.
    ''' </summary>
    Private Sub Loadlay_cpt_property(ByVal id As Integer)
        Dim ishead As Integer = 0
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim zcdheight As String = ""
        If type > 0 Then
            Dim lay_cpt_item As DataSet = Nothing
            Dim sql As String = ""
            ' Instance branch, with six possible labels ordered by id. The grid is cleared only
            ' here, and only after at least one row was found.
            sql = "select name,value from  ins_cpt_item_property where pid=? and (name='楼层 顶标高(mm)' or name='楼层 底标高(mm)' or name='基础顶绝对标高(mm)' or name='基础底绝对标高(mm)' or name='底绝对标高(mm)' or name='支撑点底标高(mm)') order by id "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(type)
            If Not g_db.QueryInterfacePara(sql, lay_cpt_item, "构件高度调整出错！") Then
                Exit Sub
            End If
            If lay_cpt_item.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            grdComHeight.Rows.Clear()
            Dim lay_cpt_itemCount As Integer = lay_cpt_item.Tables(0).Rows.Count
            If lay_cpt_itemCount = 0 Then
                Exit Sub
            End If
            For Num = 0 To lay_cpt_item.Tables(0).Rows.Count - 1
                grdComHeight.Rows.Add(New Object() {lay_cpt_item.Tables(0).Rows(Num).Item("name"), lay_cpt_item.Tables(0).Rows(Num).Item("value")})
            Next
            ' Returns two top values, a bottom value, a support bottom value and ishead for the
            ' object id. If it fails, the grid keeps the default values just loaded.
            If Not LayParamClass.Getlay_cpt_property(id, Nothing, upheight1, Nothing, upheight2, downheight, zcdheight, ishead) Then
                Exit Sub
            End If
            If ishead = 0 Then
                CheckBoxHeight.Checked = False
                For Num = 0 To grdComHeight.Rows.Count - 1
                    If grdComHeight.Rows(Num).Cells(0).Value = "楼层 顶标高(mm)" Or grdComHeight.Rows(Num).Cells(0).Value = "基础顶绝对标高(mm)" Then
                        Dim str As String = ""
                        ' A numeric pair shows the larger value, for example 3000 and 2800 show
                        ' 3000. A non-numeric upheight1 is shown as is, and upheight2 is ignored.
                        ' In the numeric case, row 0 is also overwritten with the same value.
                        If Not IsNumeric(upheight1) Then
                            str = upheight1
                        Else
                            If CSng(upheight1) > CSng(upheight2) Then
                                str = upheight1
                            Else
                                str = upheight2
                            End If
                            grdComHeight.Rows(0).Cells(1).Value = str
                        End If
                        grdComHeight.Rows(Num).Cells(1).Value = str
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "楼层 底标高(mm)" Then
                        ' Both bottom labels, and the base-bottom label, show the single
                        ' downheight value.
                        grdComHeight.Rows(Num).Cells(1).Value = downheight
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "支撑点底标高(mm)" Then
                        grdComHeight.Rows(Num).Cells(1).Value = zcdheight
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "底绝对标高(mm)" Then
                        grdComHeight.Rows(Num).Cells(1).Value = downheight
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "基础底绝对标高(mm)" Then
                        grdComHeight.Rows(Num).Cells(1).Value = downheight
                    End If
                Next
            Else
                CheckBoxHeight.Checked = True
            End If
        Else
            ' Public branch. Only four labels are queried here, so no "底绝对标高(mm)" or "基础底绝对标高(mm)"
            ' rows appear, and the grid is not cleared first.
            Dim lay_cpt_item As DataSet = Nothing
            Dim sql As String = "select a.name,a.value from pub_cpt_property a ,pub_cpt_item b where b.id=? and b.pid=a.pid and  (a.name='楼层 顶标高(mm)' or a.name='楼层 底标高(mm)' or a.name='基础顶绝对标高(mm)' or a.name='支撑点底标高(mm)')"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Math.Abs(type))
            If g_db.QueryInterfacePara(sql, lay_cpt_item, "") = False Then Exit Sub
            If lay_cpt_item.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            For Num = 0 To lay_cpt_item.Tables(0).Rows.Count - 1
                grdComHeight.Rows.Add(New Object() {lay_cpt_item.Tables(0).Rows(Num).Item("name"), lay_cpt_item.Tables(0).Rows(Num).Item("value")})
            Next
            If Not LayParamClass.Getlay_cpt_property(id, Nothing, upheight1, Nothing, upheight2, downheight, zcdheight, ishead) Then
                Exit Sub
            End If
            If ishead = 0 Then
                CheckBoxHeight.Checked = False
                For Num = 0 To grdComHeight.Rows.Count - 1
                    If grdComHeight.Rows(Num).Cells(0).Value = "楼层 顶标高(mm)" Or grdComHeight.Rows(Num).Cells(0).Value = "基础顶绝对标高(mm)" Then
                        Dim str As String = ""
                        If Not IsNumeric(upheight1) Then
                            str = upheight1
                        Else
                            If CSng(upheight1) > CSng(upheight2) Then
                                str = upheight1
                            Else
                                str = upheight2
                            End If
                            grdComHeight.Rows(0).Cells(1).Value = str
                        End If
                        grdComHeight.Rows(Num).Cells(1).Value = str
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "楼层 底标高(mm)" Then
                        grdComHeight.Rows(Num).Cells(1).Value = downheight
                    ElseIf grdComHeight.Rows(Num).Cells(0).Value = "支撑点底标高(mm)" Then
                        grdComHeight.Rows(Num).Cells(1).Value = zcdheight
                    End If
                Next
            Else
                CheckBoxHeight.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only an editable value cell refreshes the dropdown choices for the current row.
    ''' </summary>
    Private Sub grdComHeight_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdComHeight.CellDoubleClick
        If CheckBoxHeight.Checked Then
            Return
        End If
        If grdComHeight.CurrentCell Is Nothing OrElse grdComHeight.CurrentCell.ColumnIndex <> 1 Then
            Return
        End If
        SetItemsVal(0, 1)

    End Sub
    '查询实例属性id
    Private Function GetProid(ByVal name As String) As Integer
        ' Returns the id of the instance property with this name under item type. It returns 0
        ' when the query fails or finds no row.
        Dim sql As String
        Dim ds As DataSet = Nothing

        sql = "select id from ins_cpt_item_property where pid=? and name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(name)

        If Not g_db.QueryInterfacePara(sql, ds, "查询属性id出错") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return ds.Tables(0).Rows(0).Item("id")

    End Function
    '查询实例属性的下拉列表 类型
    Private Function Getins_cpt_item_propertytypedictid(ByVal proid As Integer, ByVal name As String) As Integer

        ' Follows instance property, instance item, public item, class and public property to
        ' reach the typedictid of the property with this name. It returns 0 when nothing matches.
        Dim ds As DataSet = Nothing

        Dim sql As String = "select e.typedictid from ins_cpt_item_property a ,ins_cpt_item b,pub_cpt_item c ,pub_cpt_class d,pub_cpt_property e  where  a.id=? and a.pid=b.id and  b.pub_id=c.id and c.pid=d.id and d.id=e.pid and e.name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(proid)
        g_db.SqlParameters.Add(name)
        If Not g_db.QueryInterfacePara(sql, ds, "查询实例属性下拉类型出错！") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return ds.Tables(0).Rows(0).Item(0)


    End Function
    ''' <summary>
    ''' Public-table counterpart: typedictid of the named property under public item Math.Abs(type),
    ''' or 0.
    ''' </summary>
    Private Function Getpub_cpt_item_propertytypedictid(ByVal name As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "select b.typedictid from pub_cpt_item a ,pub_cpt_property b  where  a.id=? and a.pid=b.pid and b.name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Math.Abs(type))
        g_db.SqlParameters.Add(name)
        If Not g_db.QueryInterfacePara(sql, ds, "查询实例属性下拉类型出错！") Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return ds.Tables(0).Rows(0).Item(0)

    End Function

    ''' <summary>
    ''' Ticking the box locks the value column and clears any earlier validation failure. Unticking
    ''' it only unlocks the column.
    ''' </summary>
    Private Sub CheckBoxHeight_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHeight.CheckStateChanged
        If grdComHeight Is Nothing Then
            Return
        End If
        If CheckBoxHeight.Checked Then
            grdComHeight.Columns(1).ReadOnly = True
            IsRight = True
        Else
            grdComHeight.Columns(1).ReadOnly = False
        End If
    End Sub
    ''' <summary>
    ''' Loads the allowed values for the current grid row into gcmbObj. The list comes from
    ''' prj_type_dict rows whose type_no equals the property's typedictid, in id order.
    ''' </summary>
    Private Sub SetItemsVal(ByVal row As Integer, ByVal col As Integer)


        '添加下拉选择项

        Dim att As Integer = 0
        ' Picks public or instance lookup using the same sign rule as Loadlay_cpt_property.
        If type <= 0 Then

            att = Getpub_cpt_item_propertytypedictid(grdComHeight.CurrentRow.Cells(0).Value)
            ' With no dictionary type found, the method returns before Clear, so the previous
            ' choices stay in the list.
            If att = 0 Then
                Return
            End If

        Else

            Dim proid As Integer = GetProid(grdComHeight.CurrentRow.Cells(0).Value)

            att = Getins_cpt_item_propertytypedictid(proid, grdComHeight.CurrentRow.Cells(0).Value)
            If att = 0 Then
                Return
            End If
        End If

        gcmbObj.Items.Clear()

        Dim types As DataSet = Nothing
        Dim sql As String = "select type_value from prj_type_dict where type_no=? order by id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(att)
        g_db.QueryInterfacePara(sql, types, "查询类型下拉出错！")

        ' If the query fails or returns nothing, the list stays empty after the Clear above.
        If types Is Nothing OrElse types.Tables(0).Rows.Count = 0 Then
            Return
        End If

        For Num = 0 To types.Tables(0).Rows.Count - 1
            gcmbObj.Items.Add(types.Tables(0).Rows(Num).Item("type_value"))
        Next

    End Sub

    ''' <summary>
    ''' Validates strVal for the current grid row and sets IsRight. For a top/bottom pair, it writes
    ''' the partner value, into row 0 for a top or row 1 for a bottom, using the item's GetHeight.
    ''' </summary>
    Public Sub CheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)

        IsCheck = True

        If Not IsNumeric(strVal) Then
            ' An empty base-bottom value is accepted without further checks.
            If strVal = "" AndAlso grdComHeight.CurrentRow.Cells(0).Value = "基础底绝对标高(mm)" Then
                IsRight = True
                Return
            End If
            If gcmbObj Is Nothing Then
                IsRight = False
                MsgBox("输入不合法")
                Return
            End If

            ' Text that is not numeric is accepted only if it equals one of the dropdown items.
            For Num = 0 To gcmbObj.Items.Count - 1
                If gcmbObj.Items(Num) = strVal Then
                    '合法性
                    IsRight = True
                    Dim strname As String
                    strname = grdComHeight.CurrentRow.Cells(0).Value

                    Dim IsDownHeight As Boolean = False
                    If IsUpDown(type, strname, IsDownHeight) Then
                        Dim height As Integer = GetHeight(type)
                        ' In this branch strVal is never numeric, so a bottom partner gets "", and
                        ' a top partner gets a copy of the text.
                        If IsDownHeight Then
                            Dim nowval As String = ""
                            If IsNumeric(strVal) Then
                                nowval = CInt(strVal) - height
                            Else
                                nowval = ""
                            End If
                            grdComHeight.Rows(1).Cells(1).Value = nowval

                        Else
                            Dim nowval As String = ""
                            If IsNumeric(strVal) Then
                                nowval = CInt(strVal) + height
                            Else
                                nowval = strVal
                            End If
                            grdComHeight.Rows(0).Cells(1).Value = nowval
                            Istzjddbg = True
                        End If
                        Return
                    End If
                    Return

                End If
            Next

            ' Reached only when no dropdown item matched.
            MsgBox("输入不合法")
            IsRight = False
        Else
            ' Any numeric value is accepted.
            IsRight = True
            Dim strname As String
            strname = grdComHeight.CurrentRow.Cells(0).Value
            Dim IsDownHeight As Boolean = False
            ' For example, with a height of 600, typing -1500 into a bottom-named row sets row 0
            ' to -900. Typing 3000 into a top-named row sets row 1 to 2400.
            If IsUpDown(type, strname, IsDownHeight) Then
                Dim height As Integer = GetHeight(type)
                If IsDownHeight Then
                    Dim nowval As String = ""
                    If IsNumeric(strVal) Then
                        nowval = CInt(strVal) - height
                    Else
                        nowval = ""
                    End If
                    grdComHeight.Rows(1).Cells(1).Value = nowval

                Else
                    Dim nowval As String = ""
                    If IsNumeric(strVal) Then
                        nowval = CInt(strVal) + height
                    Else
                        nowval = strVal
                    End If
                    grdComHeight.Rows(0).Cells(1).Value = nowval
                    Istzjddbg = True

                End If

                Return
            End If
        End If

    End Sub
    '是下返还是上返
    Private Function IsUpDown(ByVal type As Integer, ByVal name As String, ByRef IsDownHeight As Boolean) As Boolean
        ' Finds the two public properties marked checkneed=2 for instance item type. It returns
        ' True if name is one of them. IsDownHeight becomes False when name contains "底" and True
        ' otherwise.
        Dim sql As String = ""
        sql = "select b.id,d.name from ins_cpt_item b,pub_cpt_item c,pub_cpt_property d where b.id=? and b.pub_id=c.id and c.pid=d.pid and d.checkneed=2"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(type)
        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(sql, ds, "")
        ' Anything other than exactly two paired properties means there is no pair, so the result
        ' is False.
        If ds.Tables(0).Rows.Count <> 2 Then
            Return False
        End If

        If ds.Tables(0).Rows(0)("name") = name Then
            sql = "select id from ins_cpt_item_property where pid=? and name=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(1)("id")))
            g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(1)("name")))
            ' Looks up the other property of the pair on the same instance item.
            g_db.QueryInterfacePara(sql, ds, "")
            ' If the partner property is absent, the result is True and IsDownHeight keeps the
            ' caller's value.
            If ds.Tables(0).Rows.Count = 0 Then
                Return True
            End If
            If name.Contains("底") Then
                IsDownHeight = False
            Else
                IsDownHeight = True
            End If
            Return True
        Else
            If ds.Tables(0).Rows(1)("name") = name Then
                sql = "select id from ins_cpt_item_property where pid=? and name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(0)("id")))
                g_db.SqlParameters.Add(CStr(ds.Tables(0).Rows(0)("name")))
                g_db.QueryInterfacePara(sql, ds, "")
                If ds.Tables(0).Rows.Count = 0 Then
                    Return True
                End If
                If name.Contains("底") Then
                    IsDownHeight = False
                Else
                    IsDownHeight = True
                End If
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the height used to offset paired values, chosen by the item's class name. Each
    ''' listed class uses its own size lookup. Any other class gives 0, which makes partner values
    ''' equal.
    ''' </summary>
    Private Function GetHeight(ByVal type As Integer) As Integer
        Dim classname As String = DBOperationClass.GetClassName(type)
        If classname = "基础梁" Then
            Return GraphySizeClass.GetJCLHeightBytype(type)
        ElseIf classname = "独立基础(桩承台)" Then
            ' This class is measured through its public item id rather than the instance type.
            Dim pubid As Integer = DBOperationClass.GetPubId(type)
            Return GraphySizeClass.GetDLJCHeight(pubid)
        ElseIf classname = "集水井" Then
            Return GraphySizeClass.GetJSJHeight(type)
        ElseIf classname = "满堂基础(桩承台)" Then
            Return GraphySizeClass.GetMTJPly(type)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Saves new height properties for one object and updates the drawing. The new status always
    ''' comes from EditCptParam, so every call creates new item and property records.
    ''' </summary>
    Private Sub ComHeightAdjust(ByVal Isproper As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downHeight As String, ByVal zcdheight As String, ByVal fno As Integer, ByVal fid As Integer)

        Dim objRec As New CadLib.GraphyRec
        Dim GraphyObj As CadLib.GraphicsBlock
        Dim lay_cpt_propertyinput As Func.lay_cpt_property

        GraphyObj = CadObj.GetObjValue(fno, fid, objRec) '先通过图元的层号,id和对象

        If GraphyObj Is Nothing Then
            Return
        End If

        ' Set before reading from MemoryProperDataClass. What this flag changes is decided there.
        MemoryProperDataClass.IsSingleCalc = True
        lay_cpt_propertyinput = MemoryProperDataClass.GetLay_cpt_property(CadObj, fno, fid) '从内存中获取构件属性对象

        ' When neither the stored nor the new value uses Isproper 1, and the stored tops differ
        ' and are both non-empty, the stored pair is kept. For example, stored "3000" and "3300"
        ' are kept, while stored "3000" and "3000" are replaced.
        If Not (lay_cpt_propertyinput.IsProper = 1) Then
            If Not (Isproper = 1) Then
                If Not (lay_cpt_propertyinput.UpHeight1 = lay_cpt_propertyinput.UpHeight2) And Not (lay_cpt_propertyinput.UpHeight1 = "") And Not (lay_cpt_propertyinput.UpHeight2 = "") Then

                    upheight1 = lay_cpt_propertyinput.UpHeight1
                    upheight2 = lay_cpt_propertyinput.UpHeight2
                End If
            End If
        End If
        ' The record's status is replaced by the new item id, which links the object to the new
        ' property row.
        objRec.status = EditCptParam(objRec.status, Isproper, upheight1, upheight2, downHeight, zcdheight) '修改图元的属性状态
        CadObj.EditObject(fno, fid, GraphyObj, objRec) '修改对象

        Dim FLayer As Integer
        FLayer = LayerObjectClass.GetFNO(fno)
        Dim SubWallCptObj As CadLib.GraphicsBlock
        SubWallCptObj = Nothing
        ' When the base layer of fno is 201, related members are re-shown for every object in
        ' fids, not just this fid.
        If FLayer = 201 Then
            Dim jnum As Integer
            For jnum = 0 To fids.Length - 1
                SubWallCptObj = CadObj.GetObjValue(fno, fids(jnum))
                If SubWallCptObj Is Nothing Then
                    Continue For
                End If
                ReCurWallCpt(fno, SubWallCptObj)
            Next

        End If
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Reads the class and property ids from OldStatus, allocates new item and property ids, and
    ''' inserts an item that refers to the old property id and a property row with the given values.
    ''' The remaining numeric fields are set to 0. It returns the new item id.
    ''' </summary>
    Private Function EditCptParam(ByVal OldStatus As Integer, ByVal Isproepr As Integer, ByVal upheight1 As String, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdheight As String) As Integer

        Dim item_id As Integer
        Dim Parm_id As Integer

        Dim NewStatus As Integer = OldStatus
        Dim lay_cpt_contentids As Integer = 0
        Dim lay_cpt_classid As Integer = 0
        Dim lay_cpt_itemid As Integer = 0
        Dim lay_cpt_propertyid As Integer = 0
        LayParamClass.Getlay_cpt_itemIds(NewStatus, lay_cpt_contentids, lay_cpt_classid, lay_cpt_itemid, lay_cpt_propertyid)

        item_id = LayParamClass.GetLay_cpt_itemNextId()
        Parm_id = LayParamClass.GetLay_cpt_propertyNextId()
        LayParamClass.Insertlay_cpt_item(item_id, Parm_id, lay_cpt_classid, 0 \ 100, lay_cpt_propertyid)
        LayParamClass.Insertlay_cpt_property(Parm_id, Isproepr, upheight1, upheight2, downheight, zcdheight, 0.0, 0.0, 0.0, 0.0)

        Return item_id

    End Function
    ''' <summary>
    ''' Re-shows in 3D the door-layer and QFG-layer objects found inside WallObj. Nothing happens if
    ''' none are found.
    ''' </summary>
    Private Sub ReCurWallCpt(ByVal wfno As Integer, ByVal WallObj As CadLib.GraphicsBlock)

        Dim Cfnos As Integer() = Nothing, Cfids As Integer() = Nothing
        Cfnos = Nothing
        Cfids = Nothing
        GetWalltoCptF(wfno, WallObj, Cfnos, Cfids)
        If Cfnos Is Nothing Or Cfids Is Nothing Then
            Exit Sub
        End If
        Dim cfid As Integer = 0
        Dim fno As Integer = 0

        Dim LNum As Integer
        For LNum = 0 To Cfnos.Length - 1
            ' Moves from the wall's layer to the related layer by offset. For example, if wfno
            ' were 1201 and a code were 205, the result would be 1205.
            fno = wfno - 201 + Cfnos(LNum)
            If Cfnos(LNum) = DoorClass.MCNO Then
                CadObj.ReShowObjectIn3D(fno, Cfids(LNum))
            ElseIf Cfnos(LNum) = QFGGirderClass.QFGLCNO Then
                CadObj.ReShowObjectIn3D(fno, Cfids(LNum))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects the door and QFG objects that LayerObjectClass.WallContainGL places inside WallObj,
    ''' into parallel arrays of layer code and id. Both arrays stay Nothing if there are none.
    ''' </summary>
    Private Sub GetWalltoCptF(ByVal wfno As Integer, ByVal WallObj As CadLib.GraphicsBlock, ByRef Cfnos() As Integer, ByRef Cfids() As Integer)
        If WallObj Is Nothing Then
            Return
        End If


        Dim subactObj As CadLib.GraphicsBlock
        Dim DoorLayer As Integer
        Dim MBrvar As CadLib.MBRVar
        Dim DoorFirst() As Integer = Nothing
        Dim QFGGIRDERFirst() As Integer = Nothing
        MBrvar = New CadLib.MBRVar
        ' The wall's bounding rectangle limits the search on each layer before the containment
        ' test.
        LayerObjectClass.GetMbrValue(WallObj, MBrvar)

        DoorLayer = LayerObjectClass.Swalefno(wfno, DoorClass.MCNO)

        Dim QFGGIRDERLayer As Integer
        QFGGIRDERLayer = LayerObjectClass.Swalefno(wfno, QFGGirderClass.QFGLCNO)

        CadObj.GetLayerObj(DoorLayer, MBrvar.XMin, MBrvar.YMin, MBrvar.XMax, MBrvar.YMax, DoorFirst, True)

        CadObj.GetLayerObj(QFGGIRDERLayer, MBrvar.XMin, MBrvar.YMin, MBrvar.XMax, MBrvar.YMax, QFGGIRDERFirst, True)


        Dim DiNum As Integer
        Dim QiNum As Integer
        ' With no door candidates, the door loop is skipped and the search continues with the QFG
        ' layer.
        If (DoorFirst Is Nothing) Then
            GoTo FGJC
        End If

        For DiNum = 0 To DoorFirst.Length - 1
            subactObj = CadObj.GetObjValue(DoorLayer, DoorFirst(DiNum))
            If LayerObjectClass.WallContainGL(WallObj, subactObj) Then
                ' The first match creates one-element arrays. Each later match grows both arrays
                ' by one, so index n in one array always pairs with index n in the other.
                If Cfids Is Nothing And Cfnos Is Nothing Then
                    ReDim Cfids(0)
                    ReDim Cfnos(0)
                Else
                    ReDim Preserve Cfids(Cfids.Length)
                    ReDim Preserve Cfnos(Cfnos.Length)
                End If
                Cfnos(Cfnos.Length - 1) = DoorClass.MCNO
                Cfids(Cfids.Length - 1) = DoorFirst(DiNum)
            End If
        Next
FGJC:
        If QFGGIRDERFirst Is Nothing Then
            Exit Sub
        End If

        For QiNum = 0 To QFGGIRDERFirst.Length - 1
            subactObj = CadObj.GetObjValue(QFGGIRDERLayer, QFGGIRDERFirst(QiNum))
            If LayerObjectClass.WallContainGL(WallObj, subactObj) Then
                If Cfids Is Nothing And Cfnos Is Nothing Then
                    ReDim Cfids(0)
                    ReDim Cfnos(0)

                Else
                    ReDim Preserve Cfids(Cfids.Length)
                    ReDim Preserve Cfnos(Cfnos.Length)
                End If
                Cfnos(Cfnos.Length - 1) = QFGGirderClass.QFGLCNO
                Cfids(Cfids.Length - 1) = QFGGIRDERFirst(QiNum)
            End If
        Next

    End Sub
End Class
