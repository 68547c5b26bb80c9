' Lets the user edit the dimension values of the component instances on one paper, then stores
' each changed size set as a shared public component and redraws the CAD drawing. Loading fills
' the grid with instances, builds Paramvalue (one size collection per instance id) from the public
' map data, and draws the current row's graphic with editable text boxes into a bitmap on pnlShow.
' Leaving an edited box checks the input, marks the row's column 4 as "TRUE", rebuilds that row's
' Paramvalue entry from the panel boxes and refreshes the description. The OK button then runs
' ComPubCptPame on each marked row, which either repoints the instance to an existing public
' component with identical values or copies the current one with the new values, before redrawing
' and saving. Every query first clears and refills the shared g_db.SqlParameters, so two database
' calls must never be interleaved.
Imports ComponentLib
Imports CadLib
Imports Func

''' <summary>
''' Callers set Cadobj, PaperId, className, typeName and curfloor before showing the form, because
''' the Load handler reads them at once.
''' </summary>
Public Class CptSizeUpdataWin
    ''' <summary>
    ''' CAD document passed to ReDraw and saved when OK is pressed.
    ''' </summary>
    Public Cadobj As CadCore
    ''' <summary>
    ''' Matched against ins_cpt_item.pid, both when loading the grid and when ComIntCptSameNamePId
    ''' looks for instances on this paper.
    ''' </summary>
    Public PaperId As Integer = 0
    ''' <summary>
    ''' Passed with typeName to GetCptClassID to find the public class id, and passed to ReDraw as
    ''' the component type for BaseComponet.GetCPTClass.
    ''' </summary>
    Public className As String = ""
    '父节点的类型
    Public typeName As String = ""
    ''' <summary>
    ''' Only copied into txtcurfloor for display.
    ''' </summary>
    Public curfloor As String = ""
    '画图控件
    Dim bmp As Bitmap                       '描画位图                        
    Dim textboxname() As TextBox            '文本框名   
    ''' <summary>
    ''' Text of the box when it was entered or clicked; TextLeave restores it on invalid input and
    ''' compares against it to tell whether anything changed.
    ''' </summary>
    Dim textValue As String = Nothing
    ''' <summary>
    ''' Filled by Drawgraphy; item i is Nothing or an Integer array of parameter ids that text box i
    ''' adds its value to. This is used when the graphic is a custom area (ZDYAreaClass.IsZDYArea).
    ''' </summary>
    Public index As New Collection      '构件图形数据构件图形的第一个参数标号结构为1,0;1,1...
    'textbox的集合类型
    Private pnl As Windows.Forms.Control.ControlCollection
    ''' <summary>
    ''' Numeric name of that box. Boxes are named "1", "2"..., so Controls(TxtNum) in the zero-based
    ''' collection is the control after it when the boxes were added in name order.
    ''' </summary>
    Private TxtNum As Integer
    ''' <summary>
    ''' When True, TextLeave only resets the colours and skips validation and saving.
    ''' </summary>
    Private isclearctrol As Boolean = False
    Private textCol As New Collection


    'paramvalue的值
    Dim Paramvalue As Collection

    ''' <summary>
    ''' Processes only rows that TextLeave marked. Each row's current sizes are matched or saved as
    ''' a public component, and then the drawing is redrawn with that row's public component.
    ''' </summary>
    Private Sub Button_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Exit.Click
        Dim MarquePro As New MarqueeProgressClass
        Try
            ' The progress display is closed in Finally, even when a database call throws. In that
            ' case the exception propagates, and the Save and close below do not run.
            MarquePro.StartProgress("正在取数据")
            Dim i As Integer
            For i = 0 To gridcomponent.Rows.Count - 1
                ' Column 4 holds the string "TRUE" only after a real edit. Column 3 holds the
                ' recomputed description, which becomes the descript of any newly inserted public
                ' component.
                If CStr(gridcomponent.Rows(i).Cells(4).Value) = "TRUE" Then
                    '构件公有ID
                    Dim pid As Integer = DBOperationClass.GetPubId(gridcomponent.Rows(i).Cells(0).Value)
                    Dim values() As Integer = Nothing
                    Dim graphyId As Integer = DBOperationClass.GetGraphytype(pid)
                    GetParamValues(gridcomponent.Rows(i).Cells(0).Value, values)
                    ComPubCptPame(gridcomponent.Rows(i).Cells(0).Value, values, gridcomponent.Rows(i).Cells(3).Value)
                    ' Read again because ComPubCptPame may have changed ins_cpt_item.pub_id to a
                    ' matching or newly inserted public component, and the redraw must use that
                    ' id.
                    pid = DBOperationClass.GetPubId(gridcomponent.Rows(i).Cells(0).Value)
                    ReDraw(Cadobj, className, pid, GetPubTypeId(pid))
                End If
            Next
        Finally
            MarquePro.EndProgress()
        End Try
        ' Saves the CAD document once more after all rows, even if no row was marked.
        Cadobj.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCacel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCacel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters: the grid must hold rows before LoadGraphyParam reads them, and
    ''' LoadPub_cpt_graphy exits while Paramvalue is still Nothing. Column 0 (instance id) stays
    ''' editable in code, and column 4 is the modified flag.
    ''' </summary>
    Private Sub CptSizeUpdataWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.gridcomponent.Columns(1).ReadOnly = True
        Me.gridcomponent.Columns(2).ReadOnly = True
        Me.gridcomponent.Columns(3).ReadOnly = True
        Me.txtcurfloor.Text = Me.curfloor
        LoadIns_cpt_item()          '读取实例构件
        LoadGraphyParam()
        LoadPub_cpt_graphy()                        '加载所选构件相应的图形对象
    End Sub

    '加载实例构件表
    Private Sub LoadIns_cpt_item()
        ' Cleared first so that a reload does not duplicate rows.
        Me.gridcomponent.Rows.Clear()
        '构件实例类别
        Dim sqlstring$ = "select a.id,a.orderid,b.name,b.descript,b.graphytype from ins_cpt_item as a , pub_cpt_item as b where b.pid=? and a.pid=? and a.pub_id=b.id and b.id=a.pub_id order by a.orderid asc"
        Dim dataset1 As DataSet = Nothing
        '公共构件库的构件类别
        Dim classId As Integer = DBOperationClass.GetCptClassID(typeName, className)
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classId)
        g_db.SqlParameters.Add(Me.PaperId)
        ' On query failure or no rows the grid stays empty, so Paramvalue ends up empty and no
        ' graphic is drawn.
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查询构件不成功！") = False Then Exit Sub
        If dataset1.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i%
        Dim row As DataRow
        For Each row In dataset1.Tables(0).Rows
            ' Column 1 shows a running 1-based number rather than the stored orderid; orderids 5,
            ' 7, 9 appear as 1, 2, 3.
            i = i + 1
            Me.gridcomponent.Rows.Add(row("id"), i, row("name"), row("descript"))
        Next
        If Not dataset1 Is Nothing Then dataset1.Dispose() : dataset1 = Nothing
    End Sub

    '显示公共图形
    Private Sub LoadPub_cpt_graphy()
        ' A Bitmap cannot be created with a zero width or height, so nothing is drawn while the
        ' panel is collapsed.
        If Me.pnlShow.Width = 0 Or Me.pnlShow.Height = 0 Then Exit Sub
        If Me.gridcomponent.CurrentRow Is Nothing Then Exit Sub
        ' Paramvalue is still Nothing if CurrentCellChanged fires while LoadIns_cpt_item adds
        ' rows, which happens before LoadGraphyParam has run.
        If Paramvalue Is Nothing Then Exit Sub
        ' Frees the previous row's bitmap before a new one replaces it.
        If Me.bmp IsNot Nothing Then Me.bmp.Dispose()
        Me.bmp = New Bitmap(Me.pnlShow.Width, Me.pnlShow.Height)
        Dim cptId As Integer = Me.gridcomponent.CurrentRow.Cells(0).Value               '实例构件的ID
        Dim pubId As Integer = DBOperationClass.GetPubId(cptId)              '公有构件的ID
        Dim graphyid As Integer = DBOperationClass.GetGraphytype(pubId)        '图形的标号
        Dim rfg As New FuncGraphyClass
        Dim value() As Integer = Nothing    '尺寸的值
        ' Sizes come from the in-memory Paramvalue entry, so edits not yet saved are shown when
        ' the user returns to a row.
        GetParamValues(cptId, value)           '得到尺寸值
        Dim textcoll As New Collection
        ' If Drawgraphy hands back a different bitmap in Me.bmp, the blank one made above is
        ' disposed; if it draws into the same one, the reference is unchanged and it is kept.
        Dim blankBmp As Bitmap = Me.bmp
        ' Drawgraphy fills textcoll with the editable boxes and Me.index with the box-to-parameter
        ' map. The GetParamValues overload that rebuilds an entry later finds those boxes in
        ' pnlShow.Controls by the names "1".."n".
        rfg.Drawgraphy(graphyid, pnlShow, Me.bmp, value, pubId, textcoll, Me.index)                 '得到实例构件公共值并给实调用构建公共图形函数
        If blankBmp IsNot Me.bmp Then blankBmp.Dispose()
        If Not textcoll Is Nothing Then       '文本框Textcollection
            ' The same five handlers that textDid attaches; each set of boxes made by Drawgraphy
            ' gets them once here.
            For i As Integer = 1 To textcoll.Count
                AddHandler CType(textcoll.Item(i), TextBox).KeyDown, AddressOf TextKeyDown
                AddHandler CType(textcoll.Item(i), TextBox).Leave, AddressOf TextLeave
                AddHandler CType(textcoll.Item(i), TextBox).Enter, AddressOf TextEnter
                AddHandler CType(textcoll.Item(i), TextBox).Click, AddressOf TextClick
                AddHandler CType(textcoll.Item(i), TextBox).TextChanged, AddressOf TextChange
            Next
        End If
        ' Forces a repaint so that pnlShow_paint copies the new bitmap.
        Me.pnlShow.Refresh()                  'Panelpaint
    End Sub

    '获取图形控件参数值
    Private Sub LoadGraphyParam()
        ' Builds Paramvalue from the stored public map values of every grid row. For example,
        ' pMaps {300, 500} for instance 12 becomes the entry "12" -> {"1":300, "2":500}.
        If gridcomponent Is Nothing Then Exit Sub
        Me.Paramvalue = New Collection
        For index As Integer = 0 To Me.gridcomponent.Rows.Count - 1
            Dim instId As Integer = Me.gridcomponent.Rows(index).Cells(0).Value
            Dim pubId As Integer = DBOperationClass.GetPubId(instId)
            Dim graphyId As Integer = DBOperationClass.GetGraphytype(pubId)
            Dim pMaps() As Integer = Nothing
            DBOperationClass.GetMapInfoById(pubId, pMaps)
            Dim Values As New Collection
            For j As Integer = 0 To pMaps.Length - 1
                ' Keys start at "1" so that GetParamValues can read them back in order by CStr(i).
                Values.Add(pMaps(j), j + 1)
            Next
            ' The Collection key is a string, so later lookups must use CStr(instId); a duplicate
            ' instance id would throw here.
            Me.Paramvalue.Add(Values, instId)
        Next
    End Sub
    '参数newparamlist改变,进行赋值
    Private Sub SetGraphyParam()

    End Sub

    ' 画本层图形
    Private Sub pnlShow_paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlShow.Paint
        ' Draws nothing until LoadPub_cpt_graphy has created a bitmap.
        If (bmp IsNot Nothing) Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub

    '得构件的公有类型标号
    Private Function GetPubTypeId(ByVal pubid As Integer) As Integer
        Dim sqlstring$
        sqlstring = "select graphytype from pub_cpt_item where id=?"
        Dim dataset1 As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共构件类型出错！") = False Then Return -1
        If dataset1.Tables(0).Rows.Count = 0 Then Return -1
        Return dataset1.Tables(0).Rows(0).Item("graphytype")
    End Function


#Region "Textbox的事件"
    ''' <summary>
    ''' Records the current text as the baseline for TextLeave, shows the box in editing colours and
    ''' selects all of it so that typing replaces the value.
    ''' </summary>
    Public Sub TextClick(ByVal sender As System.Object, ByVal e As System.EventArgs)             '鼠标点击事件                   
        textValue = CType(sender, Windows.Forms.TextBox).Text
        CType(sender, Windows.Forms.TextBox).BackColor = Color.White
        CType(sender, Windows.Forms.TextBox).ForeColor = Color.Black
        CType(sender, Windows.Forms.TextBox).Select(0, CType(sender, Windows.Forms.TextBox).Text.Length)            '文本全选
    End Sub
    ''' <summary>
    ''' Does the same as TextClick when focus arrives by keyboard, so the baseline is set however
    ''' the box is entered.
    ''' </summary>
    Public Sub TextEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)             '获取焦点时事件               
        textValue = CType(sender, Windows.Forms.TextBox).Text
        CType(sender, Windows.Forms.TextBox).BackColor = Color.White
        CType(sender, Windows.Forms.TextBox).ForeColor = Color.Black
        CType(sender, Windows.Forms.TextBox).Select(0, CType(sender, Windows.Forms.TextBox).Text.Length)            '文本全选
    End Sub
    Public Sub TextChange(ByVal sender As System.Object, ByVal e As System.EventArgs)             '文字改变时事件                
        ' Widens the box to (length + 1) * 6 pixels at 14 high as the user types; "1000" gives 30
        ' x 14.
        CType(sender, Windows.Forms.TextBox).Size = New System.Drawing.Size((CType(sender, Windows.Forms.TextBox).Text.Length + 1) * 6, 14)            '改变文本框的宽度数字的位数
    End Sub
    Public Sub TextKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)           '按下键时发生的事件
        ' Moves to the next box on Enter or Tab. The box name is parsed as an integer, so a box
        ' with a non-numeric name throws here.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then                     '判断是按下Enter键还是TAB键
            Dim txtcount As Integer = CType(sender, Windows.Forms.TextBox).Parent.Controls.Count                                                                  '获取控件中TEXTBOX的个数
            Dim num As Integer = CType(CType(sender, Windows.Forms.TextBox).Name, Integer)
            ' Stored so that TextLeave can select the same next box again after its refresh.
            Me.TxtNum = num
            Me.pnl = CType(sender, Windows.Forms.TextBox).Parent.Controls
            ' Wraps to the first control once num reaches the count; with three boxes, Enter in
            ' box "3" selects Controls(0).
            If num < txtcount Then CType(sender, Windows.Forms.TextBox).Parent.Controls(num).Select() Else CType(sender, Windows.Forms.TextBox).Parent.Controls(0).Select()
        End If
    End Sub
    Public Sub TextLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Returns the box to its display colours, whatever the outcome below.
        CType(sender, Windows.Forms.TextBox).BackColor = Color.Black
        CType(sender, Windows.Forms.TextBox).ForeColor = Color.FromArgb(65280)
        If Me.isclearctrol = True Then Exit Sub
        ' IsNumeric also accepts decimals such as "12.5", which the Integer conversion below
        ' rounds.
        If Not IsNumeric(CType(sender, Windows.Forms.TextBox).Text) Then
            MsgBox("输入不符合规则，请重新输入(如1000)")
            ' Restores the text saved on Enter or Click, so invalid input never reaches
            ' Paramvalue.
            CType(sender, Windows.Forms.TextBox).Text = Me.textValue
            Exit Sub
        End If
        If Me.gridcomponent.CurrentRow Is Nothing Then Exit Sub
        ' Unchanged text leaves the row unmarked, so OK does not rewrite it.
        If Me.textValue = CType(sender, Windows.Forms.TextBox).Text Then Exit Sub
        ' Flags the row for Button_Exit_Click.
        Me.gridcomponent.CurrentRow.Cells(4).Value = "TRUE"
        ' This local holds the instance id and hides the Me.index field inside this method.
        Dim index As Integer = Me.gridcomponent.CurrentRow.Cells(0).Value  '得实例构件ID
        Dim cptcoll As Collection = Me.Paramvalue.Item(CStr(index))
        ' Replaces the value stored under this box's name, or under "0" when the name is not a
        ' key. Remove then Add moves the item to the end, which does not matter because values are
        ' read by key.
        If cptcoll.Contains(CType(sender, Windows.Forms.TextBox).Name) = True Then
            cptcoll.Remove(CType(sender, Windows.Forms.TextBox).Name)
            cptcoll.Add(CType(CType(sender, Windows.Forms.TextBox).Text, Integer), CType(sender, Windows.Forms.TextBox).Name)
        ElseIf cptcoll.Contains("0") = True Then
            cptcoll.Remove("0")
            cptcoll.Add(CType(CType(sender, Windows.Forms.TextBox).Text, Integer), "0")
        Else
            MsgBox("")
        End If
        Dim pubId As Integer = DBOperationClass.GetPubId(index)
        Dim graphyId As Integer = DBOperationClass.GetGraphytype(pubId)
        ' Rebuilds the whole Paramvalue entry for this instance from every box on the panel,
        ' replacing the single value set above.
        GetParamValues(graphyId, index)                         '刷新构件参数
        ' Ordinary graphics get a description built from the new sizes. Custom areas get the next
        ' numbered custom-section label from GetDescrip.
        If Not ZDYAreaClass.IsZDYArea(graphyId) Then
            Dim values() As Integer = Nothing
            GetParamValues(index, values)                          '刷新构件参数
            Me.gridcomponent.CurrentRow.Cells(3).Value = DBOperationClass.GetCptDestring(pubId, values)
        Else
            Me.gridcomponent.CurrentRow.Cells(3).Value = GetDescrip(pubId, graphyId, Me.gridcomponent.CurrentRow.Cells(2).Value)
        End If

        ' Shrinks the box to len * 6 pixels once editing ends, one character narrower than the
        ' TextChange width.
        CType(sender, Windows.Forms.TextBox).Size = New System.Drawing.Size((CType(sender, Windows.Forms.TextBox).Text.Length) * 6, 14)            '文本宽度
        Me.pnlShow.Refresh()
        ' pnl is Nothing until Enter or Tab has been pressed in some box, so focus is only moved
        ' after keyboard navigation.
        If Me.pnl Is Nothing Then Exit Sub
        Dim txtcount As Integer = Me.pnl.Count
        If Me.TxtNum < txtcount Then Me.pnl.Item(Me.TxtNum).Select() Else Me.pnl.Item(0).Select()
    End Sub

#End Region

#Region "获取公共参数"

    '获取构件公共Id变化实例构件参数并返回
    Private Sub GetParamValues(ByVal insid As Integer, ByRef parmValue() As Integer)
        parmValue = Nothing
        ReDim parmValue(CType(Me.Paramvalue.Item(CStr(insid)), Collection).Count - 1)
        If CType(Me.Paramvalue.Item(CStr(insid)), Collection).Contains("0") Then
            For i As Integer = 1 To CType(Me.Paramvalue.Item(CStr(insid)), Collection).Count - 1
                ' Items may be Integer or text (the non-custom rebuild stores box text); assigning
                ' to the Integer array converts them.
                parmValue(i - 1) = CType(Me.Paramvalue.Item(CStr(insid)), Collection).Item(CStr(i))
            Next
            parmValue(parmValue.Length - 1) = CType(Me.Paramvalue.Item(CStr(insid)), Collection).Item(CStr(0))
        Else
            For i As Integer = 1 To CType(Me.Paramvalue.Item(CStr(insid)), Collection).Count
                parmValue(i - 1) = CType(Me.Paramvalue.Item(CStr(insid)), Collection).Item(CStr(i))
            Next
        End If
    End Sub

    '获取图形控件参数并改变相应构件参数
    Private Sub GetParamValues(ByVal graphyid As Integer, ByVal insid As Integer)
        Dim Newpara As Collection
        Dim i As Integer
        If ZDYAreaClass.IsZDYArea(graphyid) Then
            Dim ZDYpara As New Collection
            ' Boxes are looked up by their names "1".."n", so every index up to the control count
            ' must name a box.
            For i = 1 To Me.pnlShow.Controls.Count
                ZDYpara.Add(Me.pnlShow.Controls(CStr(i)).Text, i)
            Next
            Dim cptcoll As New Collection
            Dim texcoll As New Collection
            For i = 1 To Me.index.Count                                              '构件图形所有数据构件图形的第一个参数标号结构为1,0;1,1...
                Dim ss() As Integer = Me.index.Item(i)
                If Not ss Is Nothing Then
                    ' If a mapped box is missing, the method returns before the old entry is
                    ' removed, so the stored sizes stay as they were.
                    If Not ZDYpara.Contains(i) Then Exit Sub
                    Dim paramv As Integer = ZDYpara(CStr(i))
                    For j As Integer = 0 To ss.Length - 1
                        If cptcoll.Contains(ss(j)) Then
                            Dim zdysize As Integer = cptcoll(CStr(ss(j)))
                            zdysize = zdysize + paramv
                            cptcoll.Remove(CStr(ss(j)))
                            cptcoll.Add(zdysize, ss(j))
                        Else
                            ' texcoll records each parameter id the first time it is seen, which
                            ' fixes the order of the new entry.
                            texcoll.Add(ss(j), ss(j))
                            cptcoll.Add(paramv, ss(j))
                        End If
                    Next
                End If
            Next
            ' The old entry must be removed first, because a Collection key may occur only once.
            Me.Paramvalue.Remove(CStr(insid))
            Newpara = New Collection
            For i = 1 To texcoll.Count
                Dim key As Integer = CType(texcoll(i), Integer)
                Dim value As Integer = cptcoll(CType(key, String))
                ' The stored key drops the sign of the parameter id.
                Newpara.Add(value, CType(Math.Abs(key), String))
            Next
            Me.Paramvalue.Add(Newpara, CType(insid, String))
        Else
            Newpara = New Collection
            For i = 1 To Me.pnlShow.Controls.Count
                ' Stores the box text under keys "1".."n" in control-name order; any "0" key from
                ' the previous entry is not carried over.
                Newpara.Add(Me.pnlShow.Controls(CStr(i)).Text, i)
            Next
            Me.Paramvalue.Remove(CStr(insid))
            Me.Paramvalue.Add(Newpara, insid)
        End If

    End Sub
#End Region

#Region "UpdateParam"
    ''' <summary>
    ''' Writes the panel's values straight into pub_cpt_item_param for public component pid. The
    ''' custom-area branch repeats the summing done in GetParamValues and writes each summed id; the
    ''' other branch writes only the given id and value. It returns False when there are no boxes or
    ''' at the first failed update.
    ''' </summary>
    Private Function UpdatePub_cpt_item_param(ByVal pid As Integer, ByVal id As Integer, ByVal value As Integer) As Boolean
        Dim grapyId As Integer = DBOperationClass.GetGraphytype(pid)
        ' Without boxes there is nothing to read, so nothing is written.
        If Me.pnlShow.Controls.Count = 0 Then Return False
        Dim newpara As New Collection
        For i As Integer = 1 To Me.pnlShow.Controls.Count
            newpara.Add(Me.pnlShow.Controls(CStr(i)).Text, i)
        Next
        Dim sqlstring$ = ""
        If ZDYAreaClass.IsZDYArea(grapyId) Then
            Dim cptcoll As New Collection
            Dim texcoll As New Collection
            For i As Integer = 1 To Me.index.Count                                              '构件图形所有数据构件图形的第一个参数标号结构为1,0;1,1...
                Dim ss() As Integer = Me.index.Item(i)
                If Not ss Is Nothing Then
                    If Not newpara.Contains(i) Then Return False
                    Dim paramv As Integer = newpara(CStr(i))
                    For j As Integer = 0 To ss.Length - 1
                        If cptcoll.Contains(ss(j)) Then
                            Dim zdysize As Integer = cptcoll(CStr(ss(j)))
                            zdysize = zdysize + paramv
                            cptcoll.Remove(CStr(ss(j)))
                            cptcoll.Add(zdysize, ss(j))
                        Else
                            texcoll.Add(ss(j), ss(j))
                            cptcoll.Add(paramv, ss(j))
                        End If
                    Next
                End If
            Next
            For i As Integer = 1 To texcoll.Count
                Dim key As Integer = CType(texcoll(i), Integer)
                Dim value1 As Integer = cptcoll(CType(key, String))
                sqlstring = "Update pub_cpt_item_param set value=? where id=? and pid =?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(value1)
                g_db.SqlParameters.Add(Math.Abs(key))
                g_db.SqlParameters.Add(pid)
                If g_db.ExecSQLPara(sqlstring, True, "更新公共构件图形参数出错！", CommandType.Text) = False Then Return False
            Next

            ' Rows updated before a failure stay updated; no rollback is done.
            Return True

        Else
            '更新公有构件的图形数据
            '当是实例构件时,实例构件的值改变时公共构件表相应的值也改变
            sqlstring = "Update pub_cpt_item_param set value=? where id=? and pid =?"
            g_db.SqlParameters.Clear()
            ' Absolute values are written for both value and id.
            g_db.SqlParameters.Add(Math.Abs(value))
            g_db.SqlParameters.Add(Math.Abs(id))
            g_db.SqlParameters.Add(pid)
            If g_db.ExecSQLPara(sqlstring, True, "更新公共构件图形参数出错！", CommandType.Text) = False Then Return False
            Return True
        End If
    End Function
#End Region

#Region "更新此风实例数据适用于热点显示，预算数据"

    ''' <summary>
    ''' Clicking the panel moves focus to it; when focus leaves a text box this way, that box's
    ''' Leave handler saves the edit.
    ''' </summary>
    Private Sub PanelCpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlShow.Click
        pnlShow.Focus()                 '标签获得焦点
    End Sub

    '获取公共构件属性
    Private Function Getpub_cpt_item_paramValue(ByVal pid As Integer, ByVal id As Integer) As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select value from pub_cpt_item_param where pid =? and id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件参数值出错！") = False Then Return 0
        If dataset.Tables(0).Rows.Count = 0 Then Return 0
        Return CType(dataset.Tables(0).Rows(0)(0), Integer)
    End Function


#End Region

#Region "处理数据事件"

    '调入菜单的当前单元格的单击事件
    Private Sub DataCpt_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridcomponent.CurrentCellChanged
        ' Fires for any change of current cell, including within the same row, so the graphic and
        ' its boxes are rebuilt each time.
        LoadPub_cpt_graphy()
    End Sub

    '根据实例构件取相同名称的实例构件
    Private Sub GetSameCptTable(ByVal cptId As Integer, ByRef pubId() As Integer)
        Dim PubId1 As Integer = DBOperationClass.GetPubId(cptId)
        Dim graphyid As Integer = GetPubTypeId(PubId1)
        Dim dataset As New DataSet
        Dim sqlstring$ = "select id from pub_cpt_item where graphytype=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstring, dataset, "获取公共构件名称出错！") = False Then Exit Sub
        For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            ' The array grows by one element per row; it stays Nothing when no row matches, and an
            ' array passed in is added to rather than replaced.
            If pubId Is Nothing Then
                ReDim pubId(0)
            Else
                ReDim Preserve pubId(pubId.Length)
            End If
            pubId(pubId.Length - 1) = dataset.Tables(0).Rows(i).Item("id")
        Next
        dataset.Dispose()
    End Sub

    '获取ID实例构件参数
    Private Function GetCptValue(ByVal cptId As Integer) As Integer()
        '公有构件的类型ID
        Dim value() As Integer = Nothing
        Dim PubId1 As Integer = DBOperationClass.GetPubId(cptId)
        Dim sqlstring$ = "select value from pub_cpt_item_param where pid=?"
        Dim dataset1 As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PubId1)
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共构件参数出错！") = False Then Return Nothing
        For i As Integer = 0 To dataset1.Tables(0).Rows.Count - 1
            If value Is Nothing Then
                ReDim value(0)
            Else
                ReDim Preserve value(value.Length)
            End If
            value(value.Length - 1) = dataset1.Tables(0).Rows(i).Item("value")
        Next
        Return value
    End Function

    '获取相同名称pubId
    Private Sub GetSameNamePub(ByVal tempubId() As Integer, ByVal pubName As String, ByRef pubId() As Integer)
        If tempubId Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To tempubId.Length - 1
            Dim dataset1 As New DataSet
            Dim sqlstring$ = "select name from pub_cpt_item where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(tempubId(i))
            ' A failed query stops the scan, leaving only the matches found so far.
            If g_db.QueryInterfacePara(sqlstring, dataset1, "获取公共构件名称出错！") = False Then Exit Sub
            If dataset1.Tables(0).Rows.Count = 0 Then Continue For
            If CStr(dataset1.Tables(0).Rows(0).Item("name")) = pubName Then
                If pubId Is Nothing Then
                    ReDim pubId(0)
                Else
                    ReDim Preserve pubId(pubId.Length)
                End If
                pubId(pubId.Length - 1) = tempubId(i)
            End If
        Next
    End Sub

    '获取公共构件实例参数
    Private Sub GetCptValue(ByVal pubId As Integer, ByRef value() As Integer)
        Dim sqlstring$ = "select value from pub_cpt_item_param where pid=?"
        Dim dataset1 As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        ' No ORDER BY is used, and ComPubCptPame compares this list position by position with the
        ' edited sizes.
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共构件参数出错！") = False Then Exit Sub
        For i As Integer = 0 To dataset1.Tables(0).Rows.Count - 1
            If value Is Nothing Then
                ReDim value(0)
            Else
                ReDim Preserve value(value.Length)
            End If
            value(value.Length - 1) = dataset1.Tables(0).Rows(i).Item("value")
        Next
    End Sub

    '更新实例构件
    Private Sub UpdateIntCpt(ByVal cptId As Integer, ByVal Pub_id As Integer)
        Dim sqlstring$ = "update ins_cpt_item set pub_id=? where  id=?"
        Dim dataset1 As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Pub_id)
        g_db.SqlParameters.Add(cptId)
        If g_db.ExecSQLPara(sqlstring, True, "更新实例构件出错！", CommandType.Text) = False Then Exit Sub
    End Sub

    '录入公共构件
    Private Function InsertPub_cpt_item(ByVal pubid As Integer, ByVal sendStr As String, ByRef pubEndid As Integer) As Boolean
        Dim pubnextid As Integer = GetNextPub_cpt_itemId()
        ' Set before any check, so the caller sees 0 when no new id could be read.
        pubEndid = pubnextid
        ' GetNextPub_cpt_itemId returns 0 only when its query fails; an empty table gives 1.
        If pubnextid = 0 Then Return False
        Dim dataset1 As DataSet = Nothing
        Dim sqlstring$ = "select * from pub_cpt_item where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查找公共构件出错") = False Then Return False
        If dataset1 Is Nothing Then Return False
        If dataset1.Tables(0).Rows.Count = 0 Then Return False
        Dim nextOrderid As Integer = GetNextPub_cpt_itemOrderid(dataset1.Tables(0).Rows(0)(0))
        sqlstring = "insert into pub_cpt_item values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(dataset1.Tables(0).Rows(0)(0))
        g_db.SqlParameters.Add(pubnextid)
        g_db.SqlParameters.Add(dataset1.Tables(0).Rows(0).Item("name"))
        g_db.SqlParameters.Add(sendStr)
        g_db.SqlParameters.Add(dataset1.Tables(0).Rows(0).Item("graphytype"))
        g_db.SqlParameters.Add(nextOrderid)
        If g_db.ExecSQLPara(sqlstring, True, "新增出错", CommandType.Text) = False Then Return False
        dataset1.Dispose()
        dataset1 = Nothing
        Return True
    End Function

    '获取公共构件下一个Orderid
    Private Function GetNextPub_cpt_itemOrderid(ByVal pid As Integer) As Integer
        Dim dataset1 As DataSet = Nothing
        Dim sqlstring$ = "select max(orderid) from pub_cpt_item  where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共构件表出错!")
        If Convert.IsDBNull(dataset1.Tables(0).Rows(0)(0)) Then Return 1
        Return dataset1.Tables(0).Rows(0)(0) + 1
    End Function

    '将公共构图形属性输入到实例图形构件属性中
    Private Sub Insertpub_cpt_item_detail(ByVal SourId As Integer, ByVal AimId As Integer)
        Dim calemode As Integer = DBOperationClass.GetProInfoCaleMode
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = ""
        Dim dataset1 As DataSet = Nothing
        ' Mode 1 copies every row. Ids run up from one GetNextDetailid call, and parent_id is
        ' copied unchanged.
        If calemode = 1 Then
            sqlstring = "select * from pub_cpt_item_detail where  pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(SourId)
            If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共清单出错！") = False Then Exit Sub
            If dataset.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim parid As Integer
            parid = DBOperationClass.GetNextDetailid
            For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
                sqlstring = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(parid)
                g_db.SqlParameters.Add(AimId)
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("parent_id"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_no"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_name"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_dw"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("countitem"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("property"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("AddStr"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("calcrule"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("express"))
                ' Insert results are not checked, so the loop continues after a failed insert.
                g_db.ExecSQLPara(sqlstring, True, "增加构件公共清单出错！", CommandType.Text)
                InsertConstSizeOutToCur(dataset.Tables(0).Rows(i).Item("id"), parid)
                parid = parid + 1
            Next
        Else
            ' Other modes copy only rows whose property is '清单' or '措施', ordered by id.
            ' GetNextDetailid is called again for each row, so it must reflect the row just
            ' inserted.
            sqlstring = "select * from pub_cpt_item_detail where  pid=? and (property='清单'or property='措施') order by id "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(SourId)
            If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共清单出错！") = False Then Exit Sub
            If dataset.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim parid As Integer
            Dim pardetail As String
            parid = DBOperationClass.GetNextDetailid
            For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
                parid = DBOperationClass.GetNextDetailid
                pardetail = CStr(dataset.Tables(0).Rows(i).Item("parent_id"))
                sqlstring = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(parid)
                g_db.SqlParameters.Add(AimId)
                g_db.SqlParameters.Add(pardetail)

                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_no"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_name"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("qd_dw"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("countitem"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("property"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("AddStr"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("calcrule"))
                g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("express"))
                g_db.ExecSQLPara(sqlstring, True, "增加构件公共清单出错！", CommandType.Text)
                InsertConstSizeOutToCur(dataset.Tables(0).Rows(i).Item("id"), parid)
                ' For a '清单' row, its child rows (parent_id equal to the source id) are copied as
                ' well, with parent_id set to the new parent's id so the hierarchy is kept.
                If CStr(dataset.Tables(0).Rows(i).Item("property")) = "清单" Then
                    pardetail = CStr(parid)
                    sqlstring = "select * from pub_cpt_item_detail where  parent_id =? order by id "
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("id"))
                    ' A failed child query ends the whole copy, leaving the rows already inserted.
                    If g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共清单出错！") = False Then Exit Sub
                    If dataset1.Tables(0).Rows.Count <> 0 Then
                        For j As Integer = 0 To dataset1.Tables(0).Rows.Count - 1
                            parid = DBOperationClass.GetNextDetailid
                            sqlstring = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(parid)
                            g_db.SqlParameters.Add(AimId)
                            g_db.SqlParameters.Add(pardetail)
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("qd_no"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("qd_name"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("qd_dw"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("countitem"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("property"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("AddStr"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("calcrule"))
                            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(j).Item("express"))
                            g_db.ExecSQLPara(sqlstring, True, "增加构件公共清单出错！", CommandType.Text)
                            InsertConstSizeOutToCur(dataset1.Tables(0).Rows(j).Item("id"), parid)
                        Next
                    End If
                End If
            Next
        End If
        If Not dataset Is Nothing Then dataset.Dispose() : dataset = Nothing
        If Not dataset1 Is Nothing Then dataset1.Dispose() : dataset1 = Nothing
    End Sub


    ''' <summary>
    ''' Copies the ins_cpt_item_detail_add rows of detail outpid to detail inpid, giving them
    ''' consecutive ids from GetTableNextID. It returns True when there is nothing to copy and False
    ''' at the first failed insert.
    ''' </summary>
    Private Function InsertConstSizeOutToCur(ByVal outpid As Integer, ByVal inpid As Integer) As Boolean
        Dim sqlstring$ = Nothing
        Dim Id As Integer
        Dim dataset As New DataSet
        sqlstring = "select * from ins_cpt_item_detail_add where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(outpid)
        If g_db.QueryInterfacePara(sqlstring, dataset, "导入文件出错！") = False Then Return False
        If dataset.Tables(0).Rows.Count = 0 Then Return True
        Id = DBOperationClass.GetTableNextID("ins_cpt_item_detail_add")
        For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            sqlstring = "insert into ins_cpt_item_detail_add values(?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(inpid)                                                '外键
            g_db.SqlParameters.Add(Id)                                               'id
            ' Columns 2 and 3 of the source row are copied as text into the name and value
            ' positions.
            g_db.SqlParameters.Add(CType(dataset.Tables(0).Rows(i).Item(2), String))      'name
            g_db.SqlParameters.Add(CType(dataset.Tables(0).Rows(i).Item(3), String))     'value

            If g_db.ExecSQLPara(sqlstring, False, "导入文件出错！", CommandType.Text) = False Then Return False
            Id = Id + 1
        Next

        Return True
    End Function

    '得到公共构件清单的下一个ID
    Private Function GetNextpub_cpt_item_detail() As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select max(id) from pub_cpt_item_detail"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件表出错!") = False Then Return 1
        If dataset.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(dataset.Tables(0).Rows(0)(0)) Then Return 1
        Return dataset.Tables(0).Rows(0)(0) + 1
    End Function

    '得公共构件实例的Id：
    Private Function GetNextPub_cpt_itemId() As Integer
        Dim dataset1 As DataSet = Nothing
        Dim sqlstring$ = ""
        sqlstring = "select max(id)  from pub_cpt_item"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlstring, dataset1, "查询构件实例公共数据表不成功！") Then Return 0
        If dataset1.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(dataset1.Tables(0).Rows(0)(0)) Then Return 1
        Return dataset1.Tables(0).Rows(0)(0) + 1
    End Function

    '录入公共构件属性
    Private Sub InsertPub_cpt_item_property(ByVal pub_id As Integer, ByVal pubEndid As Integer)
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select * from pub_cpt_item_property where pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pub_id)
        If g_db.QueryInterfacePara(sqlstring, dataset, "得公共构件属性记录不成功！") = False Then Exit Sub
        If dataset Is Nothing Then Exit Sub
        If dataset.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim proId As Integer = DBOperationClass.GetTableNextID("pub_cpt_item_property")
        For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
            sqlstring = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubEndid)
            g_db.SqlParameters.Add(proId)
            g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("name"))
            g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("value"))
            g_db.SqlParameters.Add(dataset.Tables(0).Rows(i).Item("reid"))
            If g_db.ExecSQLPara(sqlstring, True, "插入公共构件属性失败！", CommandType.Text) = False Then Exit Sub
            proId = proId + 1
        Next
    End Sub

    '得下一个Id
    Private Function GetNextpub_cpt_item_propertyid() As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select max(id) from pub_cpt_item_property"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件属性失败！")
        If dataset Is Nothing Then Return 1
        If dataset.Tables Is Nothing Then Return 1
        If dataset.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(dataset.Tables(0).Rows(0)(0)) Then Return 1
        Return dataset.Tables(0).Rows(0)(0) + 1
    End Function

    '录入公共构件图形属性
    Private Sub InsertPub_cpt_item_param(ByVal pubendid As Integer, ByVal value() As Integer)
        If value Is Nothing Then Exit Sub
        Dim sqlstring$ = "insert into pub_cpt_item_param values(?,?,?)"
        For i As Integer = 0 To value.Length - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubendid)
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(value(i))
            If g_db.ExecSQLPara(sqlstring, True, "插入公共实例图形属性失败！", CommandType.Text) = False Then Exit Sub
        Next
    End Sub


    '获取相应的图形类型
    Private Function GetGraphyType(ByVal cpttype As String, ByVal typeStr As String) As Integer
        '公共构件库的构件类别
        Dim classId As Integer = DBOperationClass.GetCptClassID(cpttype, typeStr)
        If classId = 0 Then Return 0
        Dim dataset As DataSet = Nothing
        Dim sqlcommand$ = Nothing
        sqlcommand = "select id from pub_cpt_graphy where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classId)
        If g_db.QueryInterfacePara(sqlcommand, dataset, "查询构件类型表不成功！") = False Then Return 0
        If dataset.Tables(0).Rows.Count = 0 Then Return 0
        Return CType(dataset.Tables(0).Rows(0)(0), Integer)
    End Function


    '获取公共构件实例参数值
    Private Function Getpub_cpt_graphy_paramValue(ByVal pid As Integer, ByVal id As Integer) As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select value from pub_cpt_graphy_param where pid =? and id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件参数值出错！") = False Then Return 0
        If dataset.Tables(0).Rows.Count = 0 Then Return 0
        Return CType(dataset.Tables(0).Rows(0)(0), Integer)
    End Function

#End Region

#Region "获取公共构件名称以及参数"
    '获取公共构件名称ID
    Private Function GetPubCptName(ByVal cptId As Integer) As String
        Dim dataset As New DataSet
        Dim sqlstring$ = "select b.name from ins_cpt_item a, pub_cpt_item b where b.id=a.pub_id and a.id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cptId)
        If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件名称出错！") = False Then Return ""
        Return dataset.Tables(0).Rows(0).Item("name")
    End Function

    '获取公共构件名称
    Private Function GetPubCpt_Name(ByVal pubId As Integer) As String
        Dim dataset As New DataSet
        Dim sqlstring$ = "select name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If g_db.QueryInterfacePara(sqlstring, dataset, "") = False Then Return ""
        Return dataset.Tables(0).Rows(0).Item("name")
    End Function

    '更新公共构件
    Private Sub ComPubCptPame(ByVal cptid As Integer, ByVal parm() As Integer, ByVal desript As String)
        If parm Is Nothing Then Exit Sub
        Dim i As Integer
        Dim curpubid As Integer = DBOperationClass.GetPubId(cptid)
        Dim tempubId() As Integer = Nothing
        ' 获取相同的构件库构件
        GetSameCptTable(cptid, tempubId)
        Dim pubId() As Integer = Nothing                                                      '公共构件库数组长度
        GetSameNamePub(tempubId, GetPubCptName(cptid), pubId)                                 '取相同构件名,放入数组
        ' With no same-type, same-name candidate, nothing is inserted or repointed.
        If pubId Is Nothing Then Exit Sub
        Dim Dvalue() As Integer
        For i = 0 To pubId.Length - 1                                 '需要修改的构件
            Dvalue = Nothing
            GetCptValue(pubId(i), Dvalue)
            If Dvalue Is Nothing Then Continue For
            ' Arrays of different length never match. For equal lengths every position must match:
            ' parm {300, 500} matches {300, 500} but not {300, 600}.
            If Dvalue.Length = parm.Length Then
                Dim r As Boolean = False
                Dim j As Integer
                For j = 0 To Dvalue.Length - 1
                    If Dvalue(j) <> parm(j) Then
                        r = True
                    End If
                Next
                ' An equal candidate that fails ComIntCptSameNamePId is passed over, and the
                ' search goes on with the next one.
                If r = False Then
                    '改变相应得构件图札
                    If curpubid = pubId(i) Then    '当前对象图形参数完全一样
                        Exit Sub                  '退出
                    ElseIf ComIntCptSameNamePId(pubId(i)) = True Then
                        UpdateIntCpt(cptid, pubId(i))
                        Exit Sub      '更新实例构件
                    End If
                End If
            End If
        Next

        ' Reached only when the loop ran to completion, which leaves i equal to pubId.Length.
        If i = pubId.Length Then
            '不存在相同数据的公共构件库，插入构件
            Dim graphyName As String = DBOperationClass.GetClassNameByPubid(curpubid)
            Dim pubtype As Integer = DBOperationClass.GetGraphytype(curpubid) '构件图形类型
            Dim pubname As String = DBOperationClass.GetPubNameByType(curpubid) '图形名称

            Dim pubendid As Integer
            '录入公共构件
            If InsertPub_cpt_item(curpubid, desript, pubendid) = False Then Exit Sub
            '录入公共构件属性
            InsertPub_cpt_item_property(curpubid, pubendid)
            '录入公共构件图形属性
            InsertPub_cpt_item_param(pubendid, parm)
            Insertpub_cpt_item_detail(curpubid, pubendid)
            '更新实例构件
            UpdateIntCpt(cptid, pubendid)
        End If
    End Sub

    ''' <summary>
    ''' For custom areas, looks at public components of the same name whose description starts with
    ''' "自定义截面", takes the largest number after that prefix and returns the prefix with the next
    ''' number. "自定义截面1" and "自定义截面3" give "自定义截面4"; with no such row, only the prefix is returned.
    ''' Other graphics take GetCptDestring(pubid).
    ''' </summary>
    Private Function GetDescrip(ByVal pubid As Integer, ByVal graphyid As Integer, ByVal name As String) As String
        If ZDYAreaClass.IsZDYArea(graphyid) Then
            Dim desript$ = ""
            Dim dataset As DataSet = Nothing
            Dim cpt As String = "自定义截面"
            ' The fixed prefix is placed in the SQL text, and the name is passed as a parameter.
            Dim sqlstring$ = "select * from pub_cpt_item where name=? and descript like '" & cpt & "%'"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(name)
            g_db.QueryInterfacePara(sqlstring, dataset, "")
            If dataset.Tables(0).Rows.Count = 0 Then Return "自定义截面"
            Dim maxid As Integer = 0
            For i As Integer = 0 To dataset.Tables(0).Rows.Count - 1
                Dim num As String = CType(dataset.Tables(0).Rows(i).Item("descript"), String)
                num = num.Replace("自定义截面", "")
                ' Descriptions whose remainder is not numeric are ignored for the count.
                If IsNumeric(num) = True Then
                    If CType(num, Integer) > maxid Then
                        maxid = num
                    End If
                End If
            Next
            Return cpt & CType(maxid + 1, String)
        Else
            Return DBOperationClass.GetCptDestring(pubid)
        End If
    End Function
    '查询实例构件的公有构件的名称和实例构件相同的实例构件
    Private Function ComIntCptSameNamePId(ByVal Curpubid As Integer) As Boolean
        Dim dataset1 As DataSet = Nothing
        '公共构件库的构件类别
        Dim classId As Integer = DBOperationClass.GetCptClassID(typeName, className)
        Dim sqlstring$ = Nothing
        sqlstring = "select id from pub_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classId)
        If g_db.QueryInterfacePara(sqlstring, dataset1, "查询公共构件实例出错！") = False Then Return False
        If dataset1.Tables(0).Rows.Count = 0 Then Return False
        Dim pauid As Integer
        For i As Integer = 0 To dataset1.Tables(0).Rows.Count - 1
            Dim dataset2 As DataSet = Nothing
            sqlstring = "select id from ins_cpt_item where pub_id=? and pid=?" 'pub_id用构件库构件的ID
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CInt(dataset1.Tables(0).Rows(i).Item("id")))
            g_db.SqlParameters.Add(Me.PaperId)
            ' Public ids whose instance query fails or finds no instance on this paper are
            ' skipped.
            If g_db.QueryInterfacePara(sqlstring, dataset2, "查询构件实例不成功！") = False Then Continue For
            If dataset2.Tables(0).Rows.Count = 0 Then Continue For
            If Curpubid = CInt(dataset1.Tables(0).Rows(i).Item("id")) Then Return False
            pauid = dataset2.Tables(0).Rows(0)(0)
            sqlstring = "select * from pub_cpt_item where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(dataset1.Tables(0).Rows(i).Item("id"))
            g_db.QueryInterfacePara(sqlstring, dataset2, "查询构件不成功！")
            If dataset2.Tables(0).Rows.Count = 0 Then Continue For
        Next
        '没有此实例构件，新加须成公共构件实例
        Return True
    End Function

    '获取实例构件公共的最大百笔数
    Private Function GetpubCptMaxparam(ByVal pid As Integer) As Integer
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = "select max(id) from pub_cpt_item_param where pid =? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(sqlstring, dataset, "查询公共构件参数值出错！") = False Then Return 0
        If dataset.Tables(0).Rows.Count = 0 Then Return 0
        Return CType(dataset.Tables(0).Rows(0)(0), Integer)
    End Function

    '重画构件
    Private Sub ReDraw(ByVal CadObj As CadLib.CadCore, ByVal ComType As String, ByVal pubid As Integer, ByVal graphytype As Integer)
        Dim cpt As ComponentLib.BaseComponet = Nothing
        BaseComponet.GetCPTClass(g_db, ComType, cpt)
        If cpt Is Nothing Then Exit Sub
        cpt.ReDraw(CadObj, pubid, graphytype)
        ' Saves after each redraw; Button_Exit_Click saves once more at the end.
        CadObj.Save()
    End Sub

#End Region

#Region "自定义面积处理"
    '获取乱眼面积构件的参数的坐标
    Private Sub GetZDYpt(ByVal graphyid As Integer, ByRef pt() As Point)
        Dim dataset, dataset1 As DataSet
        Dim num As Integer
        Dim sqlstr$ = ""
        dataset = Nothing
        sqlstr = "select * from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstr, dataset, "") = False Then Return
        If dataset.Tables(0).Rows.Count = 0 Then Return
        dataset1 = Nothing
        sqlstr = "select count(*) from pub_cpt_ZDYgraphy_param where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyid)
        If g_db.QueryInterfacePara(sqlstr, dataset1, "") = False Then Return
        If dataset1.Tables(0).Rows.Count = 0 Then Return
        num = dataset1.Tables(0).Rows(0)(0)
        ' When the first row's second column equals 3 (the same value IsEllipse tests), a single
        ' point is returned whose X comes from the row's third column.
        If CInt(dataset.Tables(0).Rows(0)(1)) <> 3 Then                      '判断不是为圆形
            Dim dataset2 As DataSet = Nothing
            sqlstr = "select x1,y1 from pub_cpt_ZDYgraphy_param where pid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            If g_db.QueryInterfacePara(sqlstr, dataset2, "") = False Then Return
            If dataset2.Tables(0).Rows.Count = 0 Then Return
            ' num comes from a count over the same filter as dataset2, so the loop covers every
            ' row of dataset2.
            For i As Integer = 0 To num - 1
                If pt Is Nothing Then
                    ReDim pt(0)
                Else
                    ReDim Preserve pt(pt.Length)
                End If
                pt(i).X = dataset2.Tables(0).Rows(i)(0)
                pt(i).Y = dataset2.Tables(0).Rows(i)(1)
            Next
            '将用分割线的结束端加入数组
            Dim dataset3 As DataSet = Nothing
            sqlstr = "select x2,y2 from pub_cpt_ZDYgraphy_param where pid=? and isline<>2"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(graphyid)
            If g_db.QueryInterfacePara(sqlstr, dataset3, "") = False Then Return
            If dataset3.Tables(0).Rows.Count = 0 Then Return
            If pt Is Nothing Then
                ReDim pt(0)
            Else
                ReDim Preserve pt(pt.Length)
            End If
            pt(pt.Length - 1).X = dataset3.Tables(0).Rows(dataset3.Tables(0).Rows.Count - 1)(0)
            pt(pt.Length - 1).Y = dataset3.Tables(0).Rows(dataset3.Tables(0).Rows.Count - 1)(1)
            ' Marks later repeats on each axis: (1,2), (1,3), (4,3) becomes (1,2), (1000,3),
            ' (4,1000).
            For i As Integer = 0 To pt.Length - 2
                For j As Integer = i + 1 To pt.Length - 1
                    If pt(i).X = pt(j).X Then pt(j).X = 1000
                    If pt(i).Y = pt(j).Y Then pt(j).Y = 1000
                Next
            Next
        Else
            ReDim pt(0)
            pt(0).X = dataset.Tables(0).Rows(0)(2)
        End If
    End Sub
    '判断是否是为X轴上的文本
    Private Function IsTextInXSide(ByVal id As Integer, ByVal pt() As Point) As Boolean
        For i As Integer = 0 To pt.Length - 1
            If id = pt(i).X Then Return True
        Next
        Return False
    End Function
    '获取Xid的数值
    Public Sub GetXValues(ByVal graphyid As Integer, ByVal pid As Integer, ByVal pt As Point, ByRef Value As Integer)
        Dim dataset As DataSet
        Dim sqlstr$ = ""
        dataset = Nothing
        sqlstr = "select id,value from pub_cpt_item_param where pid=? and id=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(Math.Abs(pt.X))
        If g_db.QueryInterfacePara(sqlstr, dataset, "") = False Then Return
        If pt.X <> 1000 Then
            If pt.X > 0 Then
                Value = dataset.Tables(0).Rows(0)(1)
            ElseIf pt.X < 0 Then
                Value = -CInt(dataset.Tables(0).Rows(0)(1))
            Else
                Value = 0
            End If
        End If
    End Sub

    '获取Yid的数值
    Public Sub GetYValues(ByVal graphyid As Integer, ByVal pid As Integer, ByVal pt As Point, ByRef Value As Integer)
        Dim dataset As DataSet
        Dim sqlstr$ = ""
        dataset = Nothing
        sqlstr = "select id,value from pub_cpt_item_param where pid=? and id=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(Math.Abs(pt.Y))
        If g_db.QueryInterfacePara(sqlstr, dataset, "") = False Then Return
        If dataset.Tables(0).Rows.Count = 0 Then Return
        If pt.Y <> 1000 Then
            If pt.Y > 0 Then
                Value = dataset.Tables(0).Rows(0)(1)
            ElseIf pt.Y < 0 Then
                Value = -CInt(dataset.Tables(0).Rows(0)(1))
            Else
                Value = 0
            End If
        End If
    End Sub

    '按顺序排列
    Public Sub ArrangeValue(ByVal values() As Integer, ByVal key() As Integer, ByRef revalues() As Integer, ByRef rekey() As Integer)
        Dim tempvalue, tempkey As Integer
        For i As Integer = 1 To values.Length - 1
            For j As Integer = 0 To i - 1
                If values(i) < values(j) Then
                    tempvalue = values(i)
                    values(i) = values(j)
                    values(j) = tempvalue
                    tempkey = key(i)
                    key(i) = key(j)
                    key(j) = tempkey
                End If
            Next
        Next
        revalues = values
        rekey = key
    End Sub

    '获取排序后的数值及其标号
    Private Sub GetOrderID(ByVal graphyid As Integer, ByVal pid As Integer, ByVal id As Integer, ByVal pt() As Point, ByRef revalues() As Integer, ByRef rekey() As Integer)
        ' The axis is chosen by whether id is an X id. The values of every id on that axis (except
        ' ids marked 1000) are collected with their signed ids and sorted together.
        If IsTextInXSide(id, pt) = True Then         '是否是为X轴上的文本
            Dim coll() As Integer = Nothing
            Dim keycoll() As Integer = Nothing
            Dim value As Integer
            For i As Integer = 0 To pt.Length - 1
                If pt(i).X = 1000 Then Continue For
                GetXValues(graphyid, pid, pt(i), value)
                If coll Is Nothing Then
                    ReDim coll(0)
                Else
                    ReDim Preserve coll(coll.Length)
                End If
                coll(coll.Length - 1) = value
                If keycoll Is Nothing Then
                    ReDim keycoll(0)
                Else
                    ReDim Preserve keycoll(keycoll.Length)
                End If
                keycoll(keycoll.Length - 1) = pt(i).X
            Next
            ' 数据排列
            ReDim Preserve revalues(coll.Length)
            ReDim Preserve rekey(coll.Length)
            ArrangeValue(coll, keycoll, revalues, rekey)
        Else
            Dim coll() As Integer = Nothing
            Dim keycoll() As Integer = Nothing
            Dim value As Integer
            For i As Integer = 0 To pt.Length - 1
                If pt(i).Y = 1000 Then Continue For
                GetYValues(graphyid, pid, pt(i), value)
                If coll Is Nothing Then
                    ReDim coll(0)
                Else
                    ReDim Preserve coll(coll.Length)
                End If
                coll(coll.Length - 1) = value
                If keycoll Is Nothing Then
                    ReDim keycoll(0)
                Else
                    ReDim Preserve keycoll(keycoll.Length)
                End If
                keycoll(keycoll.Length - 1) = pt(i).Y
            Next
            ' 数据排列
            ReDim Preserve revalues(coll.Length - 1)
            ReDim Preserve rekey(coll.Length - 1)
            ArrangeValue(coll, keycoll, revalues, rekey)
        End If

    End Sub

    '不规则图形中线从键入的哪个文本框中读取数据
    Private Function IsDLCTDepth(ByVal graphyID As Integer, ByVal id As Integer) As Boolean
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = ""
        sqlstring = "select IsLine from pub_cpt_ZDYgraphy_param where pid=? and x1=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyID)
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(sqlstring, dataset, "") = False Then Return False
        If dataset.Tables(0).Rows.Count = 0 Then Return False
        If CInt(dataset.Tables(0).Rows(0)(0)) = 2 Then Return True
        Return False
    End Function

    '判断是否是圆
    Private Function IsEllipse(ByVal graphyID As Integer) As Boolean
        Dim dataset As DataSet = Nothing
        Dim sqlstring$ = ""
        sqlstring = "select IsLine from pub_cpt_ZDYgraphy_param where pid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyID)
        If g_db.QueryInterfacePara(sqlstring, dataset, "") = False Then Return False
        If dataset.Tables(0).Rows.Count = 0 Then Return False
        If CInt(dataset.Tables(0).Rows(0)(0)) = 3 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Attaches the same five handlers as LoadPub_cpt_graphy to each box; calling it twice on the
    ''' same boxes makes every handler run twice.
    ''' </summary>
    Private Sub textDid(ByVal textColl As Collection)
        If Not textColl Is Nothing Then       '文本框Textcollection
            For i As Integer = 1 To textColl.Count
                AddHandler CType(textColl.Item(i), Windows.Forms.TextBox).KeyDown, AddressOf TextKeyDown
                AddHandler CType(textColl.Item(i), Windows.Forms.TextBox).Leave, AddressOf TextLeave
                AddHandler CType(textColl.Item(i), Windows.Forms.TextBox).Enter, AddressOf TextEnter
                AddHandler CType(textColl.Item(i), Windows.Forms.TextBox).Click, AddressOf TextClick
                AddHandler CType(textColl.Item(i), Windows.Forms.TextBox).TextChanged, AddressOf TextChange
            Next
        End If
    End Sub
#End Region

End Class
