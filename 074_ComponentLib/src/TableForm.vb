' Turns a table drawn in the CAD drawing into a list of named, sized components, then saves those
' components. BtnSelect_Click hides the form and arms a box selection limited to the shown layers.
' A right click in the drawing copies the selection into selectFno/selectFid and runs MCDChangle
' or GirderChangle, depending on ComboBoxLX; any key press cancels instead. The extraction sorts
' text into typed names and size texts, redraws line work on a temporary layer to find closed
' cells, then pairs names with sizes through AddGrid or AddGridBYSize to fill GridName.
' BtnChange_Click later reads each grid row, looks up graphic and class ids, and adds a component;
' Init must have set CadObj and ReckonObj first.
Imports Func
Imports CadLib
Imports System.Text.RegularExpressions
Public Class TableForm
    ''' <summary>
    ''' Cleared at the start of each box selection.
    ''' </summary>
    Private SelectCol As New Collection
    Private getSign As New GetSignsLineClass '画图
    Public CadObj As CadCore '主体显示类
    Public ReckonObj As ReckonFormClass
    ''' <summary>
    ''' Parallel arrays in which selectFno(i) and selectFid(i) identify the same drawing object.
    ''' Both are copied from CadObj on the right click, and every extraction routine exits early
    ''' when selectFno is Nothing or empty.
    ''' </summary>
    Private selectFno() As Integer = Nothing  '框选集合的fno
    Private selectFid() As Integer = Nothing    '框选集合的fid
    ''' <summary>
    ''' Matches the whole string: two digit groups joined by one of ×, X, x or *. "300×600" and
    ''' "250*500" match, while "300 x 600" (inner spaces) and "300×600×20" do not. Callers Trim the
    ''' caption first, so leading and trailing blanks are tolerated.
    ''' </summary>
    Private sizeRegex As Regex = New Regex("^\d+(×|X|x|\*)\d+$")
    ''' <summary>
    ''' Set to True only in FormClosed.
    ''' </summary>
    Public IsClose As Boolean = False

    ''' <summary>
    ''' Must run before any button that starts a selection, because those paths dereference CadObj
    ''' and ReckonObj without checking them.
    ''' </summary>
    Public Sub Init(ByVal cad As CadCore, ByVal Reckon As ReckonFormClass)
        CadObj = cad
        ReckonObj = Reckon
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLX.SelectedIndexChanged
        ' Index 0 shows Panel1, which holds the identifiers that MCDChangle reads. Any other index
        ' shows Panel2, which holds the beam identifiers that GirderChangle reads. This mirrors
        ' the branch taken in ComponentSelectRightClick.
        If ComboBoxLX.SelectedIndex = 0 Then
            SplitSetUp.Panel1Collapsed = False
            SplitSetUp.Panel2Collapsed = True
        Else
            SplitSetUp.Panel1Collapsed = True
            SplitSetUp.Panel2Collapsed = False
        End If
    End Sub

    Private Sub TableForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a freshly loaded combo box, index 0 is a change from no selection, so the
        ' SelectedIndexChanged handler above runs and Panel1 is shown. The other combo boxes get
        ' their first entry so that the Text and SelectedIndex reads during extraction have a
        ' value.
        ComboBoxLX.SelectedIndex = 0
        ComBoxM.SelectedIndex = 0
        ComboBoxC.SelectedIndex = 0
        ComboBoxD.SelectedIndex = 0
        ComboBoxGS.SelectedIndex = 0
    End Sub

    '框选提取按钮
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        SelectCol.Clear()
        ' The form stays hidden while the user boxes objects. It is shown again by the failure
        ' branch below or by either CAD callback.
        Me.Visible = False

        ReckonObj.SetCurComponet(getSign)

        ' On failure the hide and the current component are undone, and the CAD handlers are never
        ' attached.
        If SetInitState("选择转化表的范围") = False Then
            Me.Visible = True
            ReckonObj.SetCurComponet(Nothing)
            Exit Sub
        End If

        ' Handlers are attached only after the canvas was prepared. Each callback removes both of
        ' them, so one selection session gets exactly one right-click or key-press response.
        AddHandler CadObj.ComponentRightClick, AddressOf ComponentSelectRightClick  '添加cad右键点击事件
        AddHandler CadObj.ComponentKeyPress, AddressOf ComponentSelectKeyPress       '添加cad按键事件
    End Sub

    '删除选中的按钮
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        ' CurrentRow is Nothing when the grid has no current row, and the button then does
        ' nothing.
        If GridName.CurrentRow Is Nothing Then
            Exit Sub
        End If
        GridName.Rows.Remove(GridName.CurrentRow)
    End Sub

    '取消按钮
    Private Sub BtnColose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnColose.Click
        Close()
    End Sub

    '设置画布状态
    Private Function SetInitState(ByVal str As String) As Boolean
        ' Prepares the drawing for box selection over the fno values of layers flagged shown. It
        ' returns False, leaving the drawing tool unchanged, when the query fails or finds no
        ' rows.
        Dim thestr As String, g_ds As DataSet

        '选择要查询的字段信息
        thestr = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        g_ds = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(thestr, g_ds, "查询fno出错") = False Then
            Return False
        End If

        If g_ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Dim resultFno(g_ds.Tables(0).Rows.Count - 1) As Integer, i As Integer

        For i = 0 To g_ds.Tables(0).Rows.Count - 1
            ' Each fno is combined with the current paper id. For example, CADpaperid 3 and fno 12
            ' give 3 * 100000 + 12 = 300012.
            resultFno(i) = CADpaperid * 100000 + CInt(g_ds.Tables(0).Rows(i)(0)) '取图号
        Next

        ' The combined ids go to SetTool with CanBox. The cursor, the prompt str and an empty
        ' selection are then set, so the next box starts fresh.
        CadObj.SetTool(ToolInfo.CanBox, resultFno, True)
        CadObj.SetCursor(CursorType.CurArrow)
        CadObj.SetTipInfo(TipType.CommandTip, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function

    'cad右键点击事件委托函数，左键是100
    Private Sub ComponentSelectRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' The selection is read before the handlers are removed and before the grid is cleared.
        ' The extraction therefore works on exactly what was boxed at the moment of the click.
        CadObj.GetSelectedObj()
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid

        ' Removing both handlers here stops later clicks or key presses in the drawing from
        ' reaching this form.
        RemoveHandler CadObj.ComponentRightClick, AddressOf ComponentSelectRightClick
        RemoveHandler CadObj.ComponentKeyPress, AddressOf ComponentSelectKeyPress

        GridName.Rows.Clear()

        Dim marquee As New MarqueeProgressClass
        ' Finally ends the progress marquee even if extraction throws. The restoring steps after
        ' the Try block run only when extraction returns normally.
        Try
            marquee.StartProgress("正在进行表转化")
            If ComboBoxLX.SelectedIndex = 0 Then
                MCDChangle()
            Else
                GirderChangle()
            End If
        Finally
            marquee.EndProgress()
        End Try

        ' Undoes what BtnSelect_Click set: the form is shown again, and the cursor, prompt, status
        ' tip and current component are reset.
        Me.Visible = True
        CadObj.SetCursor(CursorType.CurstomPointer)
        CadObj.SetTipInfo(TipType.CommandTip, "", "")
        CadObj.SetStatusTip("")
        ReckonObj.SetCurComponet(Nothing)
    End Sub

    'Cad按键事件委托函数
    Private Sub ComponentSelectKeyPress(ByVal key As Integer)
        ' Cancel path: any key ends the session with the same restoring steps as a right click,
        ' but the selection is not read and the grid is not touched.
        RemoveHandler CadObj.ComponentKeyPress, AddressOf ComponentSelectKeyPress
        RemoveHandler CadObj.ComponentRightClick, AddressOf ComponentSelectRightClick

        Me.Visible = True
        CadObj.SetCursor(CursorType.CurstomPointer)
        CadObj.SetTipInfo(TipType.CommandTip, "", "")
        CadObj.SetStatusTip("")
        ReckonObj.SetCurComponet(Nothing)
    End Sub

    '转换表
    Private Sub ZHTable()
        ' Extraction on paper 0 that keeps every text with an empty type. It otherwise follows the
        ' same line-drawing, closed-loop and matching steps as MCDChangle, and ComboBoxGS picks
        ' the pairing routine.
        Dim alltext As New Collection, closes() As Collection, closeCom As CloseClass
        Dim areaTable As Collection, girderLine As GirderBreakClass
        Dim tempcol As Collection, onetext As text
        Dim obj As GraphicsBlock, graphy As GraphyRec
        Dim namecol As New Collection, namecol_1 As New Collection
        Dim unioncol As New Collection, temprow As row

        If selectFno Is Nothing Then Exit Sub
        If selectFno.Length = 0 Then Exit Sub
        graphy = New GraphyRec

        '普通构件划线
        girderLine = New GirderBreakClass
        girderLine.CadObj = CadObj
        ' The temporary line layer for paper 0. The same id is handed to CloseClass and later
        ' cleared by DeleteTempDrawing(0).
        girderLine.fno = getSign.GetRealCNO(0, BaseComponet.TCNO)

        Dim temptext As text, scale As Double, i As Integer, j As Integer
        For i = 0 To selectFno.Length - 1
            obj = CadObj.GetObjValue(selectFno(i), selectFid(i), graphy)

            '文本加入集合
            If TypeOf obj Is TextObjectBlock Then
                temptext = New text
                temptext.fno = selectFno(i)
                temptext.fid = selectFid(i)
                temptext.tstr = graphy.caption
                temptext.type = ""
                alltext.Add(temptext)
            ElseIf TypeOf obj Is PolyLineBlock Then
                '计算总的长度，
                '由于每一段都不相同  设定一个长度值为标准

                girderLine.GirderLines(selectFno(i), selectFid(i))

            ElseIf TypeOf obj Is UnionBlock Then
                ' UnionBlock.data is a 1-based Collection. Only its polyline members are redrawn,
                ' each from its first two points, ps(0) and ps(1).
                For j = 1 To DirectCast(obj, UnionBlock).data.Count
                    If TypeOf (DirectCast(obj, UnionBlock).data(j)) Is PolyLineBlock Then
                        girderLine.DrawLine(DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(0), DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(1), graphy.type)
                    End If
                Next
            End If
        Next

        ' CalParam runs before GetAllClose on the same temporary layer. Closes then receives one
        ' Collection of points per closed loop.
        closeCom = New CloseClass
        closes = Nothing
        closeCom.CalParam(CadObj, girderLine.fno)
        closeCom.GetAllClose(CadObj, girderLine.fno, closes)

        If closes Is Nothing OrElse closes.Length = 0 Then
            DeleteTempDrawing(0)
            Exit Sub
        End If

        '小于4个直接舍弃掉
        For i = 0 To closes.Length - 1
            If closes(i).Count >= 4 Then
                Dim tempunion As New UnionBlock
                CreateUnion(closes(i), tempunion)
                unioncol.Add(tempunion)
            End If
        Next
        ' The temporary drawing is deleted on both exit paths, after the unions have been built
        ' from the loops.
        DeleteTempDrawing(0)
        '匹配数据
        TextSelectUnion(alltext, unioncol, namecol, namecol_1)
        TextSelectUnion(namecol_1, unioncol, Nothing, Nothing)

        If ComboBoxGS.SelectedIndex = 0 Then
            AddGrid(alltext, namecol_1)
        Else
            AddGridBYSize(alltext, namecol_1)
        End If
    End Sub

    '提取门窗洞表
    Private Sub MCDChangle()
        ' Builds a door, window and opening table. The three identifiers are read from ComBoxM,
        ' ComboBoxC and ComboBoxD, and the temporary layer is placed under the paper that
        ' GetPaperId returns for "柱网平面图".
        Dim alltext As New Collection, closes() As Collection, closeCom As CloseClass
        Dim areaTable As Collection, girderLine As GirderBreakClass, strtemp As String
        Dim tempcol As Collection, onetext As text
        Dim obj As GraphicsBlock, graphy As GraphyRec
        Dim namecol As New Collection, namecol_1 As New Collection
        Dim unioncol As New Collection, temprow As row
        Dim IdfsStr As String = ComBoxM.Text
        Dim IdfeStr As String = ComboBoxC.Text
        Dim IdfsdString As String = ComboBoxD.Text

        Dim CurPaperlayer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim layerno1 = PaperClass.GetPaperId("柱网平面图", CurPaperlayer)
        getSign.InitLayer("临时图层", layerno1)

        If selectFno Is Nothing Then Exit Sub
        If selectFno.Length = 0 Then Exit Sub
        graphy = New GraphyRec
        ' Clearing before drawing keeps lines left from an earlier run out of the closed-loop
        ' search that follows.
        DeleteTempDrawing(layerno1) '删除临时图层

        '普通构件划线
        girderLine = New GirderBreakClass
        girderLine.CadObj = CadObj
        girderLine.fno = getSign.GetRealCNO(layerno1, BaseComponet.TCNO)

        Dim scale As Double, i As Integer, j As Integer
        For i = 0 To selectFno.Length - 1
            ' The object and its record are fetched separately; caption and type below come from
            ' the record in graphy.
            obj = CadObj.GetObjValue(selectFno(i), selectFid(i))
            CadObj.GetRecByfid(selectFno(i), selectFid(i), graphy)

            '划线
            If TypeOf obj Is TextObjectBlock Then
                ' Identifiers are tested in the order 门, 窗, 洞, and the first one contained in the
                ' caption sets the type, so a caption holding two identifiers gets the earlier
                ' type. A blank identifier is skipped because Contains("") is True and would match
                ' every caption.
                If Trim(IdfsStr).Length <> 0 AndAlso graphy.caption.Contains(IdfsStr) Then
                    Dim textmen As New text
                    textmen.fno = selectFno(i)
                    textmen.fid = selectFid(i)
                    textmen.tstr = graphy.caption
                    textmen.type = "门"
                    alltext.Add(textmen)
                ElseIf Trim(IdfeStr).Length <> 0 AndAlso graphy.caption.Contains(IdfeStr) Then
                    Dim textmen As New text
                    textmen.fno = selectFno(i)
                    textmen.fid = selectFid(i)
                    textmen.tstr = graphy.caption
                    textmen.type = "窗"
                    alltext.Add(textmen)
                ElseIf Trim(IdfsdString).Length <> 0 AndAlso graphy.caption.Contains(IdfsdString) Then
                    Dim textmen As New text
                    textmen.fno = selectFno(i)
                    textmen.fid = selectFid(i)
                    textmen.tstr = graphy.caption
                    textmen.type = "洞"
                    alltext.Add(textmen)
                ElseIf ComboBoxGS.SelectedIndex = 0 Then
                    If sizeRegex.IsMatch(Trim(graphy.caption)) Then
                        Dim textnum As New text
                        textnum.fno = selectFno(i)
                        textnum.fid = selectFid(i)
                        textnum.tstr = graphy.caption
                        namecol.Add(textnum)
                    Else
                        '文本加入集合
                        Dim temptext As New text
                        temptext.fno = selectFno(i)
                        temptext.fid = selectFid(i)
                        temptext.tstr = graphy.caption
                        namecol_1.Add(temptext)
                    End If
                Else
                    ' In the other size mode, a plain number such as "900" counts as one size
                    ' part, to be paired two at a time by AddGridBYSize.
                    If IsNumeric(graphy.caption) Then
                        Dim textnum As New text
                        textnum.fno = selectFno(i)
                        textnum.fid = selectFid(i)
                        textnum.tstr = graphy.caption
                        namecol.Add(textnum)
                    Else
                        '文本加入集合
                        Dim temptext As New text
                        temptext.fno = selectFno(i)
                        temptext.fid = selectFid(i)
                        temptext.tstr = graphy.caption
                        namecol_1.Add(temptext)
                    End If
                End If
            ElseIf TypeOf obj Is PolyLineBlock Then
                '计算总的长度，
                '由于每一段都不相同  设定一个长度值为标准

                girderLine.GirderLines(selectFno(i), selectFid(i))

            ElseIf TypeOf obj Is UnionBlock Then
                For j = 1 To DirectCast(obj, UnionBlock).data.Count
                    If TypeOf (DirectCast(obj, UnionBlock).data(j)) Is PolyLineBlock Then
                        girderLine.DrawLine(DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(0), DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(1), graphy.type)
                    End If
                Next
            End If
        Next

        closeCom = New CloseClass
        closes = Nothing
        closeCom.CalParam(CadObj, girderLine.fno)
        closeCom.GetAllClose(CadObj, girderLine.fno, closes)

        If closes Is Nothing OrElse closes.Length = 0 Then
            DeleteTempDrawing(layerno1) '删除临时图层
            Exit Sub
        End If

        '小于4个直接舍弃掉
        For i = 0 To closes.Length - 1
            ' Loops with fewer than four points are skipped. Since CreateUnion makes one segment
            ' per consecutive point pair, every kept union has at least three segments.
            If closes(i).Count >= 4 Then
                Dim tempunion As New UnionBlock
                CreateUnion(closes(i), tempunion)
                unioncol.Add(tempunion)
            End If
        Next
        DeleteTempDrawing(layerno1) '删除临时图层
        '匹配
        TextSelectUnion(alltext, unioncol, namecol_1, namecol)
        TextSelectUnion(namecol, unioncol, Nothing, Nothing)

        ' Index 0 pairs each name with one full-size text; any other index pairs it with two
        ' numeric texts.
        If ComboBoxGS.SelectedIndex = 0 Then
            AddGrid(alltext, namecol)
        Else
            AddGridBYSize(alltext, namecol)
        End If

    End Sub

    '提取梁表
    Private Sub GirderChangle()
        ' Same flow as MCDChangle, but for a beam table with five identifiers and the "结构平面图"
        ' paper. Here the temporary layer is cleared and girderLine is set up before the
        ' empty-selection check.
        Dim closes() As Collection, closeCom As CloseClass
        Dim areaTable As Collection, girderLine As GirderBreakClass, strtemp As String
        Dim tempcol As Collection, onetext As text
        Dim obj As GraphicsBlock, graphy As GraphyRec
        Dim namecol As New Collection, namecol_1 As Collection
        Dim unioncol As New Collection, temprow As row
        Dim IdfsKL As String = ComboBoxKL.Text
        Dim IdfsL As String = ComboBoxL.Text
        Dim IdfsDL As String = ComboBoxDL.Text
        Dim IdfsJL As String = ComboBoxJL.Text
        Dim IdfsLL As String = ComboBoxLL.Text
        Dim CurPaperlayer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim layerno1 = PaperClass.GetPaperId("结构平面图", CurPaperlayer)
        getSign.InitLayer("临时图层", layerno1)

        DeleteTempDrawing(layerno1) '删除临时图层

        '普通构件划线
        girderLine = New GirderBreakClass
        girderLine.CadObj = CadObj
        girderLine.fno = getSign.GetRealCNO(layerno1, BaseComponet.TCNO)


        Dim sizetext As New Collection, nametext As New Collection
        Dim scale As Double, i As Integer, j As Integer

        If selectFno Is Nothing Then Exit Sub
        If selectFno.Length = 0 Then Exit Sub
        graphy = New GraphyRec

        For i = 0 To selectFno.Length - 1
            obj = CadObj.GetObjValue(selectFno(i), selectFid(i))
            CadObj.GetRecByfid(selectFno(i), selectFid(i), graphy)

            '划线
            If TypeOf obj Is TextObjectBlock Then

                ' Tests run in the order KL, DL, JL, LL and finally L. The 次梁 identifier therefore
                ' applies only to captions containing none of the other four.
                If Trim(IdfsKL).Length <> 0 AndAlso graphy.caption.Contains(IdfsKL) Then
                    Dim textkl As New text
                    textkl.fno = selectFno(i)
                    textkl.fid = selectFid(i)
                    textkl.tstr = graphy.caption
                    textkl.type = "框架梁"
                    sizetext.Add(textkl)
                ElseIf Trim(IdfsDL).Length <> 0 AndAlso graphy.caption.Contains(IdfsDL) Then
                    Dim textkl As New text
                    textkl.fno = selectFno(i)
                    textkl.fid = selectFid(i)
                    textkl.tstr = graphy.caption
                    textkl.type = "独立梁"
                    sizetext.Add(textkl)
                ElseIf Trim(IdfsJL).Length <> 0 AndAlso graphy.caption.Contains(IdfsJL) Then
                    Dim textkl As New text
                    textkl.fno = selectFno(i)
                    textkl.fid = selectFid(i)
                    textkl.tstr = graphy.caption
                    textkl.type = "基础梁"
                    sizetext.Add(textkl)
                ElseIf Trim(IdfsLL).Length <> 0 AndAlso graphy.caption.Contains(IdfsLL) Then
                    Dim textkl As New text
                    textkl.fno = selectFno(i)
                    textkl.fid = selectFid(i)
                    textkl.tstr = graphy.caption
                    textkl.type = "连梁"
                    sizetext.Add(textkl)
                ElseIf Trim(IdfsL).Length <> 0 AndAlso graphy.caption.Contains(IdfsL) Then
                    Dim textkl As New text
                    textkl.fno = selectFno(i)
                    textkl.fid = selectFid(i)
                    textkl.tstr = graphy.caption
                    textkl.type = "次梁"
                    sizetext.Add(textkl)
                ElseIf ComboBoxGS.SelectedIndex = 0 Then
                    If sizeRegex.IsMatch(Trim(graphy.caption)) Then
                        Dim textnum As New text
                        textnum.fno = selectFno(i)
                        textnum.fid = selectFid(i)
                        textnum.tstr = graphy.caption
                        namecol.Add(textnum)
                    Else
                        '文本加入集合
                        Dim temptext As New text
                        temptext.fno = selectFno(i)
                        temptext.fid = selectFid(i)
                        temptext.tstr = graphy.caption
                        nametext.Add(temptext)
                    End If
                Else
                    If IsNumeric(graphy.caption) Then
                        Dim textnum As New text
                        textnum.fno = selectFno(i)
                        textnum.fid = selectFid(i)
                        textnum.tstr = graphy.caption
                        namecol.Add(textnum)
                    Else
                        '文本加入集合
                        Dim temptext As New text
                        temptext.fno = selectFno(i)
                        temptext.fid = selectFid(i)
                        temptext.tstr = graphy.caption
                        nametext.Add(temptext)
                    End If
                End If
            ElseIf TypeOf obj Is PolyLineBlock Then
                '计算总的长度，
                '由于每一段都不相同  设定一个长度值为标准


                girderLine.GirderLines(selectFno(i), selectFid(i))

            ElseIf TypeOf obj Is UnionBlock Then
                For j = 1 To DirectCast(obj, UnionBlock).data.Count
                    If TypeOf (DirectCast(obj, UnionBlock).data(j)) Is PolyLineBlock Then
                        girderLine.DrawLine(DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(0), DirectCast(DirectCast(obj, UnionBlock).data(j), PolyLineBlock).ps(1), graphy.type)
                    End If
                Next
            End If
        Next

        closeCom = New CloseClass
        closes = Nothing

        closeCom.CalParam(CadObj, girderLine.fno)
        closeCom.GetAllClose(CadObj, girderLine.fno, closes)

        If closes Is Nothing OrElse closes.Length = 0 Then
            DeleteTempDrawing(layerno1) '删除临时图层
            Exit Sub
        End If

        '小于4个直接舍弃掉
        For i = 0 To closes.Length - 1
            If closes(i).Count >= 4 Then
                Dim tempunion As New UnionBlock
                CreateUnion(closes(i), tempunion)
                unioncol.Add(tempunion)
            End If
        Next
        DeleteTempDrawing(layerno1) '删除临时图层
        '匹配
        TextSelectUnion(sizetext, unioncol, nametext, namecol)
        TextSelectUnion(namecol, unioncol, Nothing, Nothing)
        If ComboBoxGS.SelectedIndex = 0 Then
            AddGrid(sizetext, namecol)
        Else
            AddGridBYSize(sizetext, namecol)
        End If
    End Sub

    '获取名称
    Private Function GetTextStr(ByVal pts() As PointDouble, ByVal strs() As String) As String
        ' Orders text pieces along the reading direction and joins them. The direction comes only
        ' from pts(0) and pts(1): within 5 degrees of 90 or 270 counts as vertical and sorts by Y,
        ' anything else sorts by X. For example, X values 40, 10, 25 with strs "C", "A", "B" give
        ' "ABC". Both arrays are reordered in place, so the caller sees the new order.
        Dim angle As Double = ComponentMath.GetLineAngle(pts(0), pts(1))
        Dim tempPt As PointDouble, tempstr As String
        If Math.Abs(angle - 90) < 5 OrElse Math.Abs(angle - 270) < 5 Then
            ' Exchange sort that swaps each point together with its string, so strs(i) stays
            ' attached to pts(i).
            For i = 0 To pts.Length - 2
                For j = i + 1 To pts.Length - 1
                    If pts(i).Y > pts(j).Y Then
                        tempPt = pts(i)
                        pts(i) = pts(j)
                        pts(j) = tempPt
                        tempstr = strs(i)
                        strs(i) = strs(j)
                        strs(j) = tempstr
                    End If
                Next
            Next

        Else
            For i = 0 To pts.Length - 2
                For j = i + 1 To pts.Length - 1
                    If pts(i).X > pts(j).X Then
                        tempPt = pts(i)
                        pts(i) = pts(j)
                        pts(j) = tempPt
                        tempstr = strs(i)
                        strs(i) = strs(j)
                        strs(j) = tempstr
                    End If
                Next
            Next

        End If

        ' Assigning to the function name builds the return value piece by piece; an empty strs
        ' gives "".
        GetTextStr = ""
        For i = 0 To strs.Length - 1
            GetTextStr += strs(i)
        Next
    End Function

    '添加表格
    Private Sub AddGrid(ByVal namecol As Collection, ByVal sizecol As Collection)
        ' Greedy one-to-one pairing of names with size texts. Each matched name and size are
        ' removed from their Collections and become a row; names without a candidate stay behind.
        Dim temprow As row, onecol As row
        Dim mindistance As Double
        Dim templist As ArrayList, tempReversar As TableRowReverserClass, obj As TextObjectBlock
        Dim Rectan_Point As PointDouble, textmbr As MBRVar, minnum As Integer, maxmum As Double
        Dim newRow As row, nameEntry As text, sizeEntry As text, gridRow As row, angel_1 As Double
        Dim N As Integer
        If sizecol Is Nothing Then Exit Sub
        ' Nothing to pair when sizecol is Nothing or namecol is empty.
        If namecol.Count = 0 Then Exit Sub

        templist = New ArrayList
        Dim mindex As Integer = 1
        textmbr = New MBRVar

        '由于现在只有构件名称的方向与构件尺寸的方向相同，并且矩形尺寸的方向不与构件名称一样，所以确定构件名称的方向
        Do While mindex <= namecol.Count
            nameEntry = namecol(mindex)
            Call LayerObjectClass.GetMbrValue(nameEntry.obj, textmbr)
            Rectan_Point = New PointDouble((textmbr.XMax + textmbr.XMin) / 2, (textmbr.YMax + textmbr.YMin) / 2)
            obj = CadObj.GetObjValue(nameEntry.fno, nameEntry.fid)
            ' The angle handed to SameRowTable is 360 minus the text's own angle.
            angel_1 = 360 - obj.Angle
            Dim matched As Boolean = False
            For i = 1 To sizecol.Count
                sizeEntry = sizecol(i)
                ' Among the sizes SameRowTable accepts, the smallest reported mindistance wins.
                ' Ties keep the earlier index, because only a strictly smaller distance replaces
                ' it.
                If SameRowTable(nameEntry.obj, sizeEntry.obj, angel_1, mindistance) = True Then
                    If matched = False Then
                        minnum = i
                        maxmum = mindistance
                        matched = True
                    Else
                        If mindistance < maxmum Then
                            minnum = i
                            maxmum = mindistance
                        End If
                    End If
                End If
            Next

            If matched = True Then '确定此构件是一对一的。
                newRow = New row
                newRow.name = nameEntry.tstr
                newRow.type = nameEntry.type
                ' The centre of the name's bounding box, stored on the row before the rows are
                ' sorted.
                newRow.pts = Rectan_Point
                sizeEntry = sizecol(minnum)
                newRow.size = sizeEntry.tstr

                sizecol.Remove(minnum)
                namecol.Remove(mindex)
                templist.Add(newRow)
            Else
                mindex += 1
            End If
        Loop

        tempReversar = New TableRowReverserClass
        ' Grid order follows the TableRowReverserClass comparer, not the order in which matches
        ' were made.
        templist.Sort(tempReversar)

        For N = 0 To templist.Count - 1
            gridRow = CType(templist.Item(N), row)
            GridName.Rows.Add(gridRow.name, gridRow.size, gridRow.type)
        Next

    End Sub

    '按尺寸搜索来添加表格
    Private Sub AddGridBYSize(ByVal namecol As Collection, ByVal sizecol As Collection)
        ' Like AddGrid, but each name needs two size texts accepted by SameRowTable: the nearest
        ' and the second nearest, joined as "nearest×second". A name with only one candidate stays
        ' unmatched.
        Dim temprow As row, onecol As row
        Dim mindistance As Double, minnum As Integer, maxmum As Integer
        Dim templist As ArrayList, tempReversar As TableRowReverserClass, obj As TextObjectBlock
        Dim Rectan_Point As PointDouble, textmbr As MBRVar, minnum1 As Double, maxmum1 As Double
        Dim newRow As row, nameEntry As text, sizeEntry As text, gridRow As row, angel_1 As Double, text_temp As text
        Dim N As Integer
        Dim bool As Boolean, ifsame As Boolean
        If sizecol Is Nothing Then Exit Sub
        If namecol.Count = 0 Then Exit Sub

        templist = New ArrayList
        Dim mindex As Integer = 1
        textmbr = New MBRVar

        '由于现在只有构件名称的方向与构件尺寸的方向相同，并且矩形尺寸的方向不与构件名称一样，所以确定构件名称的方向
        Do While mindex <= namecol.Count
            nameEntry = namecol(mindex)
            Call LayerObjectClass.GetMbrValue(nameEntry.obj, textmbr)
            Rectan_Point = New PointDouble((textmbr.XMax + textmbr.XMin) / 2, (textmbr.YMax + textmbr.YMin) / 2)
            obj = CadObj.GetObjValue(nameEntry.fno, nameEntry.fid)
            angel_1 = 360 - obj.Angle
            ' bool marks that a first candidate was seen and ifsame that a second was seen.
            ' minnum/minnum1 hold the nearest index and distance, and maxmum/maxmum1 the second
            ' nearest. With distances 8, 3, 5 at indices 1, 2, 3, the result is nearest 2 (3) and
            ' second 3 (5), giving text 2 & "×" & text 3.
            bool = False
            ifsame = False
            For i = 1 To sizecol.Count
                sizeEntry = sizecol(i)
                If SameRowTable(nameEntry.obj, sizeEntry.obj, angel_1, mindistance) = True Then
                    If bool = False Then
                        minnum = i
                        minnum1 = mindistance
                        bool = True
                    Else
                        If ifsame = False Then
                            If mindistance < minnum1 Then
                                maxmum = minnum
                                maxmum1 = minnum1
                                minnum = i
                                minnum1 = mindistance
                            Else
                                maxmum = i
                                maxmum1 = mindistance
                            End If
                            ifsame = True
                        Else
                            If mindistance < minnum1 Then
                                maxmum = minnum
                                maxmum1 = minnum1
                                minnum = i
                                minnum1 = mindistance
                            Else
                                If mindistance < maxmum1 Then
                                    maxmum = i
                                    maxmum1 = mindistance
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            If bool = True And ifsame = True Then '确定此构件是一对一的。
                newRow = New row
                newRow.name = nameEntry.tstr
                newRow.type = nameEntry.type
                newRow.pts = Rectan_Point
                text_temp = sizecol.Item(minnum)
                sizeEntry = sizecol(maxmum)
                newRow.size = text_temp.tstr & "×" & sizeEntry.tstr

                ' The larger index is removed first so the smaller one still points at the same
                ' item. With indices 2 and 5, removing 2 first would shift item 5 to index 4.
                If minnum > maxmum Then
                    sizecol.Remove(minnum)
                    sizecol.Remove(maxmum)
                Else
                    sizecol.Remove(maxmum)
                    sizecol.Remove(minnum)
                End If
                namecol.Remove(mindex)
                templist.Add(newRow)
            Else
                mindex += 1
            End If
        Loop

        tempReversar = New TableRowReverserClass
        templist.Sort(tempReversar)

        For N = 0 To templist.Count - 1
            gridRow = templist.Item(N)
            GridName.Rows.Add(gridRow.name, gridRow.size, gridRow.type)
        Next

    End Sub

    '转化按钮
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        ' Turns each grid row into a component. Column 0 is the name, column 1 the size and column
        ' 2 the type. Rows with an unusable size or a failed graphic lookup are skipped, and a
        ' message is shown once every row has been handled.
        Dim EndStr As String, Caption_1 As String
        Dim mindex As Integer, temp As String, temp1() As String
        Dim Labels() As Integer, bool As Boolean, gdno As Integer, cpt_id As Integer

        For mindex = 0 To GridName.Rows.Count - 1
            Caption_1 = GridName.Rows(mindex).Cells(0).Value
            ' Separators are checked in the order *, ×, x, X, and the first one found does the
            ' split; a row with none is skipped. For example, "300x600" splits into "300" and
            ' "600".
            If CStr(GridName.Rows(mindex).Cells(1).Value).Contains("*") Then
                temp = GridName.Rows(mindex).Cells(1).Value
                temp1 = temp.Split("*"c)
            ElseIf CStr(GridName.Rows(mindex).Cells(1).Value).Contains("×") Then
                temp = GridName.Rows(mindex).Cells(1).Value
                temp1 = temp.Split("×"c)
            ElseIf CStr(GridName.Rows(mindex).Cells(1).Value).Contains("x") Then
                temp = GridName.Rows(mindex).Cells(1).Value
                temp1 = temp.Split("x"c)
            ElseIf CStr(GridName.Rows(mindex).Cells(1).Value).Contains("X") Then
                temp = GridName.Rows(mindex).Cells(1).Value
                temp1 = temp.Split("X"c)
            Else
                Continue For
            End If

            ' Exactly two numeric parts are required, so "300×600×20" and "300×a" are both
            ' skipped. Labels receives the two values as integers.
            If temp1 Is Nothing OrElse temp1.Length <> 2 Then Continue For
            bool = True
            ReDim Labels(temp1.Length - 1)
            For i = 0 To temp1.Length - 1
                If IsNumeric(temp1(i)) = False Then bool = False : Exit For
                Labels(i) = CInt(temp1(i))
            Next
            If bool = False Then Continue For
            EndStr = GridName.Rows(mindex).Cells(1).Value
            ' Every separator is normalised to × for the stored description, so "300*600" becomes
            ' "300×600".
            EndStr = EndStr.Replace("*", "×").Replace("x", "×").Replace("X", "×")

            ' 门, 窗 and 洞 rows look up the "矩形立面" graphic, while the beam types look up "矩形". A
            ' failed lookup skips the row.
            Select Case CStr(GridName.Rows(mindex).Cells(2).Value)
                Case "门" : If GetGraphyType("矩形立面", "门", gdno, cpt_id) = False Then Continue For
                Case "窗" : If GetGraphyType("矩形立面", "窗", gdno, cpt_id) = False Then Continue For
                Case "洞" : If GetGraphyType("矩形立面", "洞", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
                Case "框架梁" : If GetGraphyType("矩形", "框架梁", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
                Case "次梁" : If GetGraphyType("矩形", "次梁", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
                Case "独立梁" : If GetGraphyType("矩形", "独立梁", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
                Case "基础梁" : If GetGraphyType("矩形", "基础梁", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
                Case "连梁" : If GetGraphyType("矩形", "连梁", gdno, cpt_id) = False Then Continue For '返回分类和图形的标示
            End Select

            Addpub_gj(cpt_id, Caption_1, EndStr, gdno, Labels) '添加构件

        Next
        ' After the loop, the current component and the drawing selection are cleared, and focus
        ' returns to the drawing panel once the message is dismissed.
        ReckonObj.SetCurComponet(Nothing)
        CadObj.ClearSelected(True)
        MsgBox("转化表完成", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "转化完成")
        CadObj.PanelDraw.Focus()
    End Sub

    '获取图形id
    Private Function GetGraphyType(ByVal graphyName As String, ByVal typename As String, ByRef graphytype As Integer, ByRef cpt_id As Integer) As Boolean
        ' The two ? placeholders are bound in the order they are added: graphyName, then typename.
        ' From the first row, a.id goes into graphytype and b.id into cpt_id. The function returns
        ' False, with both ByRef values unchanged, when the query fails or returns no rows.
        Dim thestr As String, g_ds As DataSet
        thestr = "select a.id ,b.id from pub_cpt_graphy a,pub_cpt_class b where a.pid=b.id  and a.name =? and b.typename =?"
        g_ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(graphyName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(typename, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(thestr, g_ds, "查询图片id 出错") = False Then
            Return False
        End If

        If g_ds Is Nothing OrElse g_ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        graphytype = g_ds.Tables(0).Rows(0).Item(0)
        cpt_id = g_ds.Tables(0).Rows(0).Item(1)
        g_ds.Dispose()
        g_ds = Nothing
        Return True
    End Function

    '添加构件
    Private Sub Addpub_gj(ByVal cpt_id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal values() As Integer)
        Dim retcptid As Integer
        ' A repeat with the same graphic and values is skipped. A repeat that differs is added
        ' under the name from GetCopyName. A new item is added under its own name.
        If AddCptClass.IsRepeatItem(cpt_id, name, descript) = True Then
            If AddCptClass.IsCompletelySame(cpt_id, name, descript, graphytype, values, retcptid) = True Then
                Exit Sub
            Else
                Dim tempname As String = DBOperationClass.GetCopyName(cpt_id, name)
                AddCptClass.AddPubCpt(cpt_id, retcptid, tempname, descript, graphytype, values)
            End If
        Else
            AddCptClass.AddPubCpt(cpt_id, retcptid, name, descript, graphytype, values)
        End If
        Exit Sub

    End Sub

    '获取构件名称到文本的最短线距
    Private Function Getminlength(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal pts() As PointDouble) As Double
        ' Returns the smallest GetPtToLine distance from any point of pts to the line through pt0
        ' and pt1, or 0 when pts is Nothing or empty.
        If pts Is Nothing OrElse pts.Length = 0 Then Return 0
        Dim distance As Double = ComponentMath.GetPtToLine(pt0, pt1, pts(0))
        For i = 1 To pts.Length - 1
            If distance > ComponentMath.GetPtToLine(pt0, pt1, pts(i)) Then
                distance = ComponentMath.GetPtToLine(pt0, pt1, pts(i))
            End If
        Next

        Return distance
    End Function

    '删除临时图层
    Public Sub DeleteTempDrawing(ByVal paperid As Integer)
        ' Deletes every object on the TCNO and TFCNO temporary layers for paperid. A layer that
        ' returns Nothing or no objects is skipped.
        Dim alltemp() As Integer = Nothing, i As Integer
        CadObj.GetAllObjs(getSign.GetRealCNO(paperid, BaseComponet.TCNO), alltemp) '获取所有图层上的元素
        If alltemp IsNot Nothing AndAlso alltemp.Length > 0 Then
            For i = 0 To alltemp.Length - 1
                CadObj.DeleteObject(getSign.GetRealCNO(paperid, BaseComponet.TCNO), alltemp(i)) '删除内容
            Next
        End If

        Dim newitem() As Integer = Nothing
        CadObj.GetAllObjs(getSign.GetRealCNO(paperid, BaseComponet.TFCNO), newitem)
        If newitem Is Nothing Then Exit Sub
        If newitem.Length = 0 Then Exit Sub
        For i = 0 To newitem.Length - 1
            CadObj.DeleteObject(getSign.GetRealCNO(paperid, BaseComponet.TFCNO), newitem(i))
        Next
    End Sub

    '合并联合体
    Private Sub CreateUnion(ByVal col As Collection, ByRef union As UnionBlock)
        ' Rebuilds one closed loop as a single UnionBlock. The fno of the first point is used for
        ' every lookup. Each consecutive pair of points (i-1, i) becomes one segment, whose kind
        ' is decided by the object at point i's fid. A polyline gives a straight line from p1 to
        ' p2; anything else is rebuilt as an arc, with its centre and radius taken from the MBR
        ' and its angles from p1 and p2. Five points give four segments.
        Dim point As UserPoint, obj As GraphicsBlock
        Dim arclist() As ArcBlock, linelist() As PolyLineBlock, fno As Integer, fid As Integer, i As Integer
        Dim beginAngle, EndAngle, Radius As Double, origion As PointDouble, p3 As PointDouble
        point = col.Item(1)
        fno = point.fno
        obj = Nothing
        linelist = Nothing
        arclist = Nothing
        For i = 2 To col.Count
            point = col.Item(i)
            fid = point.fid
            obj = CadObj.GetObjValue(fno, fid)

            If TypeOf obj Is PolyLineBlock Then
                Dim p1 As PointDouble, p2 As PointDouble
                p1 = CType(col.Item(i - 1), UserPoint).Pt
                p2 = CType(col.Item(i), UserPoint).Pt
                obj = LayerObjectClass.ConstructGraphy(p1, p2)
                If linelist Is Nothing Then
                    ReDim linelist(0)
                Else
                    ' Each array grows by one slot per segment. An array stays Nothing when the
                    ' loop has no segments of that kind.
                    ReDim Preserve linelist(linelist.Length)
                End If
                linelist(linelist.Length - 1) = obj

            Else

                Dim p1 As PointDouble, p2 As PointDouble
                p1 = CType(col.Item(i - 1), UserPoint).Pt
                p2 = CType(col.Item(i), UserPoint).Pt
                origion = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                beginAngle = 0
                EndAngle = 0
                LayerObjectClass.GetBegEndPtAngle(p1, p2, CType(obj, ArcBlock), beginAngle, EndAngle)
                obj = LayerObjectClass.ConstructGraphy(origion, Radius, beginAngle, EndAngle)
                If arclist Is Nothing Then
                    ReDim arclist(0)
                Else
                    ReDim Preserve arclist(arclist.Length)
                End If
                arclist(arclist.Length - 1) = obj

            End If
        Next
        union = LayerObjectClass.ConstructGraphy(linelist, arclist)
    End Sub

    Private Sub TableForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Resets the component mode to None whenever the form closes, whichever path closed it.
        ReckonObj.SetComponentMode(ComponentType.None)
        IsClose = True        '关闭窗口，标识为1
    End Sub
End Class
