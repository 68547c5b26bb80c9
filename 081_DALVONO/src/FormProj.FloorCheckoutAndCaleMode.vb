' Handles the floor grid and the drawing grids on the project form. Floor entries are checked,
' possibly rewritten from dash form to "~" form, and then every row's elevation is recomputed and
' the floors re-sorted; drawing grid rows are reordered by floor. PreValue is shared by grdfloor
' and the two elevation text boxes: each begin-edit or Enter stores the current text, and a failed
' check on end-edit or Leave writes it back. The combo handler reports whether a row is valid
' through IsRight and labMsg. The pricing mode is read from prj_project to check Radioqd or
' Radiode, SaveProModeDel uses isnew, the stored mode and a confirmation to decide whether to call
' Chagedata, and DelQdDeTable empties a fixed set of project tables.
Imports Func
Imports DALVONO.PubModule
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each time the current cell changes, the whole grid is re-sorted in place by a selection
    ''' sort. For each row it swaps in the highest later floor that is above the row's own, so the
    ''' rows end in descending floor order.
    ''' </summary>
    Private Sub grdpaper2_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdpaper2.CurrentCellChanged
        ComboFloor.Visible = False

        '将grdpaper2进行排序,以便于导入时的排序
        '我的做法很简单(将grdpaper2当前行按楼层顺序找到自己的位置插入到正确的行, 如果找到自己的位置已经有存在元素存在,后面的所有行连同自己一起下移
        Dim nowflr As Integer
        Dim findex As Integer
        Dim fmaxflr As Integer
        Dim frow As DataGridViewRow
        Dim fflr As Integer
        Dim fzy As String
        Dim fsb As String
        Dim fdk As String

        ' Sorting is skipped when no row is current or when the current row has no floor text.
        If Me.grdpaper2.CurrentRow Is Nothing Then GoTo 1

        If CStr(Me.grdpaper2.CurrentRow.Cells(1).Value) = "" Then GoTo 1

        Dim crow As DataGridViewRow = New DataGridViewRow()
        ' The last row is never a starting row, but the inner scan below does reach it.
        For index As Integer = 0 To Me.grdpaper2.Rows.Count - 2
            crow = Me.grdpaper2.Rows(index)
            If CStr(crow.Cells(1).Value) = "" Then
                Continue For
            End If

            ' The floor is the text before the first "(" in column 1, so the cell must contain
            ' "(". "基础层" maps to -100 and so ranks below every floor above -100.
            Dim str As String = CStr(crow.Cells(1).Value).Substring(0, CStr(crow.Cells(1).Value).IndexOf("("c))
            If str = "基础层" Then
                nowflr = -100
            Else
                nowflr = CInt(str)
            End If

            findex = 0
            ' Starting at Integer.MinValue lets the first later floor above nowflr be picked.
            ' Example: with floors 1, 3, 2, row 0 picks 3 (row 1); after that swap, row 1 picks 2,
            ' which gives 3, 2, 1.
            fmaxflr = Integer.MinValue
            fzy = Nothing
            fsb = Nothing
            fdk = Nothing
            For j As Integer = index + 1 To Me.grdpaper2.Rows.Count - 1
                frow = grdpaper2.Rows(j)
                If CStr(frow.Cells(1).Value) = "" Then
                    Continue For
                End If

                Dim ffstr As String = CStr(frow.Cells(1).Value).Substring(0, CStr(frow.Cells(1).Value).IndexOf("("c))
                If ffstr = "基础层" Then
                    fflr = -100
                Else
                    fflr = CInt(ffstr)
                End If

                If nowflr < fflr AndAlso fflr > fmaxflr Then
                    fmaxflr = fflr
                    fzy = CStr(frow.Cells(1).Value)
                    fsb = CStr(frow.Cells(2).Value)
                    fdk = CStr(frow.Cells(3).Value)
                    findex = j
                End If
            Next

            ' findex stays 0 when no later row has a higher floor, and since index >= 0 this test
            ' then skips the swap. Only columns 1 to 3 are exchanged; other columns stay in place.
            If findex > index Then
                grdpaper2.Rows(findex).Cells(1).Value = grdpaper2.Rows(index).Cells(1).Value
                grdpaper2.Rows(findex).Cells(2).Value = grdpaper2.Rows(index).Cells(2).Value
                grdpaper2.Rows(findex).Cells(3).Value = grdpaper2.Rows(index).Cells(3).Value

                grdpaper2.Rows(index).Cells(1).Value = fzy
                grdpaper2.Rows(index).Cells(2).Value = fsb
                grdpaper2.Rows(index).Cells(3).Value = fdk
            End If
        Next
1:
    End Sub

    Private Sub grdpaper3_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdpaper3.CurrentCellChanged
        ComboFloor.Visible = False

        ' grdpaper3 is reordered by OrderPaperFloor rather than inline.
        OrderPaperFloor(grdpaper3)
    End Sub


    ''' <summary>
    ''' Columns 2 and 3 must be numeric, and column 0 must be a valid floor or range; a failed check
    ''' restores PreValue. After any edit with no missing floor, column 3 of every row is recomputed
    ''' from its floor text and the floors are re-sorted, so a value typed into column 3 is
    ''' replaced.
    ''' </summary>
    Private Sub grdfloor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdfloor.CellEndEdit
        Dim ldmheight As Double
        If (grdfloor.CurrentCell.ColumnIndex = 2 Or grdfloor.CurrentCell.ColumnIndex = 3) Then
            If ValueCheckout(CStr(grdfloor.CurrentCell.Value)) <> 1 Then
                MsgBox("输入不合法", MsgBoxStyle.Information, "晨曦算量")
                grdfloor.CurrentCell.Value = PreValue
                Exit Sub
            End If
        End If
        If grdfloor.CurrentCell.ColumnIndex = 0 Then
            If FloorCheckout(CStr(grdfloor.CurrentCell.Value)) = False Then
                MsgBox("输入不合法", MsgBoxStyle.Information, "晨曦算量")
                grdfloor.CurrentCell.Value = PreValue
                Exit Sub
            Else
                ' FloorCheckout may already have rewritten the cell, for example "2-5" to "2~5",
                ' so the range is parsed from the corrected text.
                Dim fromFloor As Integer = PaperClass.Getlayerfrom(CStr(grdfloor.CurrentCell.Value))
                Dim toFloor As Integer = PaperClass.Getlayerto(CStr(grdfloor.CurrentCell.Value))
                ' Unlike the checks above, an overlap only restores PreValue and does not exit, so
                ' column 1 is then labelled from the restored value.
                If IsCrossfloor(fromFloor, toFloor, Me.grdfloor.CurrentRow.Index) Then
                    MsgBox("有楼层交叉", MsgBoxStyle.Information, "晨曦算量")
                    grdfloor.CurrentCell.Value = PreValue
                End If
                grdfloor.CurrentRow.Cells(1).Value = "第" & CStr(grdfloor.CurrentCell.Value) & "层"
            End If
        End If
        '查看是否缺层
        If IsLackLay() Then
            MsgBox("缺层", MsgBoxStyle.Information, "晨曦算量")
            Exit Sub
        Else
            ' Elevations are refreshed only when IsLackLay finds no gap; otherwise the handler
            ' stops after its message. ldmheight is computed once and reused for every row.
            ldmheight = GetLdmHeight()
            Dim i As Integer
            Dim bgheight As Single
            For i = 0 To grdfloor.Rows.Count - 1
                '编辑完楼层以后,检查下标高,更新计算表达式
                bgheight = getFloorBG(CStr(grdfloor.Rows(i).Cells(0).Value), ldmheight)
                grdfloor.Rows(i).Cells(3).Value = bgheight
            Next

            FloorSort()  '增加楼层排序

        End If

    End Sub
    ''' <summary>
    ''' Writes the combo's text into the current cell of the grid hosting gcomboKJZTQD. It then
    ''' checks that the row's start floor (column 1) and end floor (column 2) are set, ordered and
    ''' not overlapping other rows. The outcome is left in IsRight, with the reason in labMsg, and
    ''' the new value stays in the cell even when IsRight becomes False.
    ''' </summary>
    Private Sub ComboTQD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sfloor As String
        Dim efloor As String
        Dim oldval As String = ""
        Dim grd As DataGridView

        grd = CType(gcomboKJZTQD.Parent, DataGridView)
        ' oldval is captured before the cell is overwritten.
        oldval = CStr(grd.CurrentCell.Value)
        grd.CurrentCell.Value = gcomboKJZTQD.Text

        If grd.CurrentCell.ColumnIndex = 3 Then  '包边宽度自动获取防水卷材上翻宽度
            If grd.CurrentRow.Cells(3).Value Is Nothing OrElse CStr(grd.CurrentCell.Value) = "" Then
                grd.CurrentRow.Cells(3).Value = grd.CurrentCell.Value
            End If
        End If

        sfloor = ""
        efloor = ""
        '判断当前所选楼层是否交叉
        sfloor = CStr(CType(gcomboKJZTQD.Parent, DataGridView).CurrentRow.Cells(1).Value)
        If sfloor Is Nothing OrElse sfloor = "" Then
            labMsg.Text = "请选择起始楼层"
            IsRight = False
            Exit Sub
        End If

        efloor = CStr(CType(gcomboKJZTQD.Parent, DataGridView).CurrentRow.Cells(2).Value)
        If efloor Is Nothing OrElse efloor = "" Then
            labMsg.Text = "请选择终止楼层"
            IsRight = False
            Exit Sub
        End If

        ' "基础层" is compared as -100, so it orders below numbered floors; for example, 基础层 to 3
        ' passes and 3 to 基础层 fails.
        If sfloor = "基础层" Then sfloor = "-100"
        If efloor = "基础层" Then efloor = "-100"
        If CInt(sfloor) > CInt(efloor) Then
            labMsg.Text = "起始楼层不能大于终止楼层"
            IsRight = False
            Exit Sub
        Else
            labMsg.Text = ""
        End If
        ' This IsCrossfloor overload takes the grid and the current row index.
        If IsCrossfloor(CInt(sfloor), CInt(efloor), CType(gcomboKJZTQD.Parent, DataGridView), CType(gcomboKJZTQD.Parent, DataGridView).CurrentRow.Index) Then
            labMsg.Text = "楼层交叉"
            IsRight = False
            Exit Sub
        Else
            labMsg.Text = ""
        End If
        Dim s1str As String = oldval
        If oldval = "" Then
            oldval = "1000"
        ElseIf oldval = "基础层" Then
            oldval = "-100"
        End If
        Dim s2str As String = gcomboKJZTQD.Text
        If s2str = "" Then
            s2str = "1000"
        ElseIf s2str = "基础层" Then
            s2str = "-100"
        End If

        IsRight = True
    End Sub

    Private Sub grdfloor_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdfloor.CurrentCellChanged
        gcomboKJZTQD.Visible = False
    End Sub


    ''' <summary>
    ''' Returns 1 when IsNumeric accepts the text and -1 otherwise; unlike Value_Checkout, it has no
    ''' 0 case for blank text.
    ''' </summary>
    Private Function ValueCheckout(ByVal str As String) As Integer
        Dim char1 As String = Nothing
        If IsNumeric(str) = True Then
            ValueCheckout = 1
        Else
            ValueCheckout = -1
        End If
    End Function

    ''' <summary>
    ''' Accepts a single floor or one "a~b" range with a &lt;= b, written only with digits, "-" and
    ''' "~"; empty text, "0" and "1" are rejected. Text without "~" that is not numeric goes to
    ''' FloorCheckout2, and a corrected result is written into grdfloor's current cell, so this
    ''' check has a side effect on that grid.
    ''' </summary>
    Private Function FloorCheckout(ByVal str As String) As Boolean
        Dim i As Integer
        Dim lenstring As String = Nothing
        Dim number As Integer = 0
        lenstring = Trim(str)
        If lenstring = "" Then
            FloorCheckout = False
        ElseIf lenstring = "1" Or lenstring = "0" Then '楼层号不能为0, 1 加入输入1是为无效楼层
            FloorCheckout = False
        Else
            i = 0
            ' A leading or trailing "~" would leave one side of the range empty.
            If (lenstring.Chars(0) = "~"c) Or (lenstring.Chars(lenstring.Length - 1) = "~"c) Then
                '以"~"开头或者是结尾，输入数据不合法
                FloorCheckout = False  '返回false
            Else
                For i = 0 To lenstring.Length - 1
                    If lenstring.Chars(i) = "~"c Then
                        number = number + 1
                        If number > 1 Then
                            '"~"个数多余1个，输入数据不合法
                            FloorCheckout = False  '返回false
                            Exit Function
                        End If
                    End If
                    If Not Char.IsDigit(lenstring.Chars(i)) And lenstring.Chars(i) <> "~"c And lenstring.Chars(i) <> "-"c Then
                        '输入的数据不是数字或者不是"~"或"-"，输入数据不合法
                        FloorCheckout = False  '返回false
                        Exit Function
                    End If
                Next
                ' The leading-"~" case was rejected above, so IndexOf > 0 here just means the text
                ' has exactly one "~". Example: "-2~3" passes and "5~2" fails.
                If lenstring.IndexOf("~") > 0 Then
                    '输入数据包含了"~"，需要进行相应的处理
                    Dim aa() As String = Nothing  '用生成的数组接收拆分子串
                    aa = str.Split("~"c)  '将输入的数据字符串按照分隔符拆分成子字符串

                    If aa.Length <> 2 Then  '"~"符号两边必须分别是起始楼层和终止楼层，而且"~"只能出现一次
                        '经过拆分后子串的长度不是2，则表明拆分后起始楼层或终止楼层缺失或"~"的个数超过1个, 输入数据不合法
                        FloorCheckout = False
                    ElseIf CInt(aa(0)) > CInt(aa(1)) Then
                        '"~"前面的数字大于"~"后面的数字，不符合逻辑关系，输入数据不合法
                        FloorCheckout = False
                    Else
                        '"~"的个数为1个，"~"前面的数字小于"~"后面的数字，符合逻辑，保留原数据，该数据是合法的
                        FloorCheckout = True
                    End If
                Else
                    '需要增加判断，"修正"根据“-”号给出信息，比如有2个“-”号，则转化为“~”号
                    '如果输入的是数字（可能包含负数，负数相当于基础层代码），正常情况下，是要录入楼层号的，但是万一客户的图纸是按照基础层代码生成的呢？
                    '所以如果只有1个值或2个值或3个值，那么就进行验证是用“-”号还是改为“~”，然后重新设置表格值，提高效率
                    If IsNumeric(str) Then
                        '一个输入的值可以转换为数字，否则很可能输入的是由“-”号分隔的字符串，按照“~”处理
                        FloorCheckout = True
                    ElseIf FloorCheckout2(str) Then
                        '真正修正了。更新输入的内容
                        grdfloor.CurrentCell.Value = str
                        FloorCheckout = True
                    Else
                        FloorCheckout = False
                    End If
                End If
            End If
        End If
    End Function


    '重写的验证函数，比上面的复杂一些，毕竟要实时修正，而不仅仅是验证
    Private Function FloorCheckout2(ByRef str As String) As Boolean
        ' Classifies the text by the positions of its "-" characters and, where it can, rewrites
        ' str (ByRef) into the "~" form. No dash means a plain number; one dash at the start is a
        ' negative floor kept as is; one dash elsewhere is a separator; two or three dashes
        ' require a leading minus. A trailing dash or more than three dashes fails.
        Dim i As Integer
        Dim lenstring As String = Nothing
        lenstring = Trim(str)
        If lenstring = "" Then
            FloorCheckout2 = False
        ElseIf lenstring = "1" Or lenstring = "0" Then  '楼层号不能为0, 1 加入输入1是为无效楼层
            FloorCheckout2 = False
        Else
            i = 0
            If lenstring.Chars(lenstring.Length - 1) = "-"c Then
                '以"-"结尾，无效
                FloorCheckout2 = False
                Exit Function
            Else
                ' Each dash position is stored as both item and key; Collection indexes start at
                ' 1, so bc.Item(1) is the first dash.
                Dim bc As New Microsoft.VisualBasic.Collection()
                For i = 0 To lenstring.Length - 1
                    If lenstring.Chars(i) = "-"c Then
                        bc.Add(i, CStr(i))
                    End If
                Next

                If bc.Count = 0 Then
                    '输入的数据不是由“-”号分隔的数字，而是单一数字，这里要特殊加工，判断是否为数字，如果是，需要判断是否可以转换为数字
                    If IsNumeric(str) Then
                        FloorCheckout2 = True
                        Exit Function
                    Else
                        FloorCheckout2 = False
                        Exit Function
                    End If

                End If

                '没有逻辑，一律不搞，只搞3个: 如果负数，后面一个。 （ 3个数的情况暂时不搞，容易搞混乱，后面一个-，xx-yy-zz）
                Dim number As Integer = 0
                If bc.Count <= 3 Then
                    If bc.Count = 1 Then
                        '第一个值为0时是负数，否则把"-"改为"~"
                        number = CInt(bc.Item(1))
                        ' Example: "2-5" becomes "2~5" and passes, "5-2" fails the order check,
                        ' and "-3" (dash at 0) passes unchanged.
                        If number <> 0 Then
                            str = str.Replace("-"c, "~"c)
                            Dim aa() As String = str.Split("~"c)
                            If CInt(aa(0)) > CInt(aa(1)) Then
                                FloorCheckout2 = False
                                Exit Function
                            End If
                        End If
                        FloorCheckout2 = True

                    ElseIf bc.Count = 2 Then
                        '第一个值必须为0.这个是负数，必须为-1否则为无效值
                        Dim number1 As Integer = CInt(bc.Item(1))
                        Dim number2 As Integer = CInt(bc.Item(2))
                        ' Two dashes must be a negative start followed by a separator, and
                        ' adjacent dashes such as "--3" fail. "-3-2" becomes "-3~2". The end has
                        ' no dash of its own, so it cannot be below the negative start and no
                        ' order check is needed.
                        If number1 <> 0 Then
                            FloorCheckout2 = False
                        ElseIf Math.Abs(number2 - number1) = 1 Then
                            FloorCheckout2 = False
                        Else
                            str = lenstring.Substring(0, number2) & "~" & lenstring.Substring(number2 + 1, lenstring.Length - number2 - 1)
                            FloorCheckout2 = True
                        End If
                    Else
                        '第一个值必须为0.这个是负数，必须为-1否则为无效值，第二位也必须为-1
                        Dim number1 As Integer = CInt(bc.Item(1))
                        Dim number2 As Integer = CInt(bc.Item(2))
                        Dim number3 As Integer = CInt(bc.Item(3))
                        ' With three dashes, there is a leading minus, then a separator, then a
                        ' minus on the end floor right after it. "-3--1" gives "-3~-1", while "-1--3"
                        ' fails.
                        If number1 <> 0 Then
                            FloorCheckout2 = False
                        ElseIf Math.Abs(number2 - number1) = 1 Then
                            FloorCheckout2 = False
                        ElseIf Math.Abs(number3 - number2) <> 1 Then
                            FloorCheckout2 = False
                        ElseIf CInt(lenstring.Substring(0, number2)) > CInt(lenstring.Substring(number2 + 1)) Then
                            FloorCheckout2 = False
                        Else
                            str = lenstring.Substring(0, number2) & "~" & lenstring.Substring(number2 + 1, lenstring.Length - number2 - 1)
                            FloorCheckout2 = True
                        End If
                    End If
                Else
                    '3个数以上，值得大量检查的，太复杂了(实际上用1个,2个-好做到,但是3个-就不太好作了,需要对比-的位置)，无效
                    FloorCheckout2 = False
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Saves the cell's text so CellEndEdit can put it back when a check fails.
    ''' </summary>
    Private Sub grdfloor_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdfloor.CellBeginEdit
        PreValue = CStr(grdfloor.CurrentCell.Value)
    End Sub

    ''' <summary>
    ''' True when each floor from layerfrom+1 to layerto has the same GetFloorHeight as layerfrom.
    ''' Equal bounds give True, and so does layerfrom &gt; layerto, because the loop then never
    ''' runs.
    ''' </summary>
    Private Function IsSameFloorHeight(ByVal layerfrom As Integer, ByVal layerto As Integer) As Boolean
        Dim i As Integer
        Dim tempfloorheight As Integer
        If layerfrom = layerto Then
            IsSameFloorHeight = True
            Exit Function
        Else
            tempfloorheight = GetFloorHeight(layerfrom)
        End If
        For i = layerfrom + 1 To layerto
            If tempfloorheight <> GetFloorHeight(i) Then
                IsSameFloorHeight = False
                Exit Function
            End If
        Next
        IsSameFloorHeight = True
    End Function

    ''' <summary>
    ''' Returns 0 for blank text, and -1 for a "-" past the first character or any character other
    ''' than digits, "-" and ".". Otherwise it returns 1. The text must also pass IsNumeric: "-0.45"
    ''' gives 1, and "3-2" or "-" gives -1.
    ''' </summary>
    Private Function Value_Checkout(ByVal str As String) As Integer
        Dim Count As Integer
        Dim lenstring As String = Nothing
        Count = 0
        lenstring = Trim(str)
        If lenstring = "" Then
            Value_Checkout = 0
            Exit Function
        ElseIf lenstring.LastIndexOf("-") > 0 OrElse Not IsNumeric(lenstring) Then
            Value_Checkout = -1
            Exit Function
        Else
            ' IsNumeric also accepts forms such as "1e5"; this character scan rejects them,
            ' because only digits, "-" and "." may appear.
            For Count = 0 To lenstring.Length - 1
                If Not Char.IsDigit(lenstring.Chars(Count)) And lenstring.Chars(Count) <> "-"c And lenstring.Chars(Count) <> "."c Then
                    Value_Checkout = -1
                    Exit Function
                End If
            Next
        End If
        Value_Checkout = 1
    End Function

    Private Sub txtSWBG_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSWBG.Enter
        PreValue = Me.txtSWBG.Text
    End Sub

    ''' <summary>
    ''' On leaving, invalid text (-1) or blank text (0) is replaced with the value stored on Enter,
    ''' and a result of 1 keeps the text. Example: "3-2" gives -1 and is reverted.
    ''' </summary>
    Private Sub txtSWBG_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSWBG.Leave
        Select Case Value_Checkout(Me.txtSWBG.Text)
            Case -1
                MsgBox("输入不合法")
                Me.txtSWBG.Text = PreValue
                Exit Sub
            Case 0
                MsgBox("输入不能为空", MsgBoxStyle.OkOnly)
                Me.txtSWBG.Text = PreValue
                Exit Sub
            Case 1
        End Select
    End Sub

    Private Sub txtZRBG_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZRBG.Enter
        PreValue = Me.txtZRBG.Text
    End Sub

    ''' <summary>
    ''' Same check as for txtSWBG, with PreValue set by txtZRBG's Enter handler.
    ''' </summary>
    Private Sub txtZRBG_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZRBG.Leave
        Select Case Value_Checkout(Me.txtZRBG.Text)
            Case -1
                MsgBox("输入不合法")
                Me.txtZRBG.Text = PreValue
                Exit Sub
            Case 0
                MsgBox("输入不能为空", MsgBoxStyle.OkOnly)
                Me.txtZRBG.Text = PreValue
                Exit Sub
            Case 1
        End Select
    End Sub

    ''' <summary>
    ''' Both radio handlers ignore the Checked value, so they set the controls the same way whether
    ''' their button became checked or unchecked. Radiode disables the txtqdk/Btnqdk pair and
    ''' Radioqd enables it; both keep txtRule/BtnRule disabled.
    ''' </summary>
    Private Sub Radiode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radiode.CheckedChanged
        '定额模式
        txtqdk.Enabled = False
        Btnqdk.Enabled = False
        txtRule.Enabled = False
        BtnRule.Enabled = False
    End Sub

    Private Sub Radioqd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radioqd.CheckedChanged
        '清单计价
        txtqdk.Enabled = True
        Btnqdk.Enabled = True
        txtRule.Enabled = False
        BtnRule.Enabled = False
    End Sub

    ''' <summary>
    ''' A stored mode of 0 checks Radioqd, and any value other than 0 and -1 checks Radiode. -1,
    ''' meaning a read failure or no row, leaves both buttons as they are.
    ''' </summary>
    Private Sub Loadprj_CaleMode()
        Dim CalMode As Integer
        CalMode = GetProInfoCaleMode()
        If CalMode = -1 Then
            Exit Sub
        ElseIf CalMode = 0 Then
            '0清单计价
            Me.Radioqd.Checked = True
        Else
            '1是定额模式
            Me.Radiode.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Reads mode from the first row of prj_project. It returns -1 when the query fails or the
    ''' table has no rows, a value kept apart from modes 0 and 1.
    ''' </summary>
    Private Function GetProInfoCaleMode() As Integer
        Dim sql As String = "select mode from prj_project"
        Dim da As System.Data.DataSet = New System.Data.DataSet
        Dim nrow As Integer

        ' The shared parameter list is cleared before each statement so parameters left by an
        ' earlier command are not sent with this one.
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, da, "查询当前工程算量模式出错！") Then
            GetProInfoCaleMode = -1
            Exit Function
        End If

        If da.Tables(0).Rows.Count = 0 Then
            GetProInfoCaleMode = -1
            Exit Function
        Else
            nrow = CInt(da.Tables(0).Rows(0).Item(0))
            GetProInfoCaleMode = nrow
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' For a new project, Chagedata runs unless Radioqd is checked. For an existing project it runs
    ''' only when the checked button differs from the stored mode and the user confirms. On cancel,
    ''' the other radio button is checked to undo the switch, which fires the CheckedChanged
    ''' handlers again.
    ''' </summary>
    Private Sub SaveProModeDel()

        If isnew = True Then
            If Me.Radioqd.Checked = False Then
                Chagedata(isnew)
            End If
        Else
            ' A stored mode of -1, or any value other than 0 and 1, matches neither test below, so
            ' the confirmation is shown.
            Dim nmode As Integer = GetProInfoCaleMode()
            If nmode = 0 AndAlso Me.Radioqd.Checked = True Then
                Exit Sub
            ElseIf nmode = 1 AndAlso Me.Radiode.Checked = True Then
                Exit Sub
            Else
                If MessageBox.Show("算量模式改变,将会删除构件相关的清单和定额.", "算量模式", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    Chagedata(isnew)
                Else
                    If Me.Radioqd.Checked Then
                        Me.Radiode.Checked = True
                    Else
                        Me.Radioqd.Checked = True
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' No statement has a WHERE clause, so every row of each listed table is removed. The return
    ''' values of ExecSQLPara are not checked, so each later delete still runs even if an earlier
    ''' one reports an error.
    ''' </summary>
    Private Sub DelQdDeTable()
        Dim sql As String

        '清单项目表 pub_cpt_item_detail表
        sql = "delete pub_cpt_item_detail"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除构件实例清单项目表出错！", CommandType.Text)

        '清单附加尺寸表 ins_cpt_item_detail_add表
        sql = "delete ins_cpt_item_detail_add"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除构件实例附加尺寸表出错！", CommandType.Text)

        '计算结果表 ins_compute_result表
        sql = "delete ins_compute_result"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除计算结果表出错！", CommandType.Text)

        '工程公共清单库表 pub_qdk表
        sql = "delete pub_qdk"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除工程公共清单库表出错！", CommandType.Text)

        '工程公共定额库表 pub_dek表
        sql = "delete pub_dek"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除工程公共定额库表出错！", CommandType.Text)

        '工程公共项目特征表 sys_qd_xmtz2表
        sql = "delete sys_qd_xmtz2"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除工程公共项目特征表出错！", CommandType.Text)

        'pub_cpt_gj表
        sql = "delete pub_cpt_gj"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除工程公共项目特征表出错！", CommandType.Text)

        'pub_cpt_formula表
        sql = "delete pub_cpt_formula"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除工程公共项目特征表出错！", CommandType.Text)

        'pub_fb表
        sql = "delete from pub_fb"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "", CommandType.Text)

    End Sub

End Class
