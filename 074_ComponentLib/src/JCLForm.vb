' Turns beam outlines and beam label text in a CAD drawing into beam objects, working from layers
' the user picks as label layers (zffnocol, ListZF) and edge layers (zlfnocol, ListZL), which are
' saved to CAD_Save_fno when the form closes. Buttons install a selection tool and set
' jclClass.staType; the public methods LeftClickTiqu, RightClickTiqu, ChuanKouChangle and
' RightClickDelete then act on CadObj's current selection. A conversion clears the shared
' collections, GetZL groups edge lines by angle and arcs by centre, and GetZSign sorts label text
' by the regex fields into name-only, size-only and named-with-size Lbz items. Name-only labels
' then borrow sizes from nearby size text, same-named labels or pub_cpt tables before JclChangle
' passes everything to ComGirderClass and JCLChange.
Imports System.Text.RegularExpressions
Imports CadLib
Imports Func

Public Class JCLForm
    Dim CadObj As CadCore
    Dim ReckonObj As ReckonFormClass
    ''' <summary>
    ''' Which list the extraction mode fills: 0 sends picked layers to ListZF and zffnocol (labels),
    ''' any other value to ListZL and zlfnocol (edges).
    ''' </summary>
    Dim index As Integer = 0

    Dim getSign As New GetSignsLineClass
    ''' <summary>
    ''' Layer numbers combined with a paper id by GetRealCNO in JclChangle; ZCNO goes with one paper
    ''' and CTCNO with the other to build ComGirderClass.zqFnos.
    ''' </summary>
    Public ZCNO As Integer = 101
    Public CTCNO As Integer = 201
    ''' <summary>
    ''' Keyed by the "layername,layerfno" text shown in ListZF, each value is the full fno whose
    ''' layer part GetFNO extracts; the shared key lets ShangChu remove list entry and fno together.
    ''' </summary>
    Dim zffnocol As New Collection
    ''' <summary>
    ''' Same scheme as zffnocol for ListZL, the layers holding beam edge lines.
    ''' </summary>
    Dim zlfnocol As New Collection
    ''' <summary>
    ''' Distinct fnos hidden by LeftClickTiqu during one extraction; Tiqu empties it when extraction
    ''' starts.
    ''' </summary>
    Dim pub_fnos As New Collection

    Dim SelectCol As New Collection
    ''' <summary>
    ''' Parallel arrays copied from CadObj in ChuanKouChangle: selectFno(k) and selectFid(k)
    ''' identify one selected object, so every reader walks them by the same index.
    ''' </summary>
    Dim selectFno() As Integer = Nothing
    Dim selectFid() As Integer = Nothing

    ''' <summary>
    ''' LbzLineCol and LbzArcCol are flat lists filled by GraphicsLbZAdd, unlike the grouped lines
    ''' and arcs fields.
    ''' </summary>
    Dim LbzLineCol As New Collection
    Dim LbzArcCol As New Collection
    Dim lbzTextCol As New Collection
    ''' <summary>
    ''' Label buckets built by NameIsTrue: LbzNameCol holds labels with a name but no size,
    ''' lbzTextCol labels with a size, CUbzcol bare sizes with no name; LbzSelectSize and
    ''' LbzOnlyNameGetWidth move items from LbzNameCol into lbzTextCol.
    ''' </summary>
    Dim LbzNameCol As New Collection
    Dim CUbzcol As New Collection

    ''' <summary>
    ''' Each element is itself a Collection: lines holds one group per line angle, arcs one group
    ''' per arc centre, both built by GraphicsAdd.
    ''' </summary>
    Dim lines As New Collection
    Dim arcs As New Collection

    ''' <summary>
    ''' Whole-text size such as "250x600": digits, one of ×, x, X or *, then digits.
    ''' </summary>
    Dim regexSize As New Regex("^\d+(×|x|X|\*)\d+$")
    ''' <summary>
    ''' A name containing L, a parenthesised word and an optional size, e.g. "KL1(5) 350×700";
    ''' tested before regex5 because regex5 also matches that text and would take "KL1(5)" as the
    ''' whole name.
    ''' </summary>
    Dim regex1 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|x|X|\*)\d+))$")
    ''' <summary>
    ''' Same shape with nothing after the closing parenthesis, so it marks a name-only label such as
    ''' "KL2(3)".
    ''' </summary>
    Dim regex3 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)+$")
    ''' <summary>
    ''' Any text containing L; tested last as the catch-all, so text reaching it is treated as a
    ''' bare name.
    ''' </summary>
    Dim regex4 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)$")
    ''' <summary>
    ''' Name, whitespace, then a size with no span count; since the text is trimmed before matching,
    ''' only the size alternative can satisfy the end anchor.
    ''' </summary>
    Dim regex5 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\s+(\s*|(\s*\d+\s*(×|X|x|\*)\d+))$") '可能会有这种形式的 如 L1 250 x600 
    ''' <summary>
    ''' Like regex1 but the size ends in a second height after a slash, e.g. "KL1(2) 300×600/800";
    ''' regex1 rejects the trailing "/800", so such text reaches this test.
    ''' </summary>
    Dim regex6 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|x|X|\*)\d+/\d+))$")
    ''' <summary>
    ''' Text fragments and their keys handed to ComTextClass.init; emptied by ColClear and again
    ''' midway through GetZSignByChuangKou.
    ''' </summary>
    Dim textCol As New Collection
    Dim textKeyCol As New Collection

    ''' <summary>
    ''' Value used as gj_name when CAD_Save_fno rows are read by Load_listzf and Load_listzl and
    ''' replaced by Set_Save_cad_fno.
    ''' </summary>
    Dim save_gj_name As String = "基础梁"
    ''' <summary>
    ''' Full fnos of layers marked shown in prj_layerCAD_set, gathered by Get_Visiable_fno so
    ''' extraction and closing can make them visible again.
    ''' </summary>
    Dim visiableFno As New Collection
    Public jclClass As JCLConverClass
    ''' <summary>
    ''' Prefix from TextNameBefore put in front of every parsed beam name.
    ''' </summary>
    Dim beforeNameStr As String = ""

    ''' <summary>
    ''' Must run before the form is used: every CAD, reckon and mode call below goes through these
    ''' three references.
    ''' </summary>
    Public Sub Init(cad As CadCore, Reckon As ReckonFormClass, girderClass As JCLConverClass)
        CadObj = cad
        ReckonObj = Reckon
        jclClass = girderClass
    End Sub

    ''' <summary>
    ''' Calling BtnSheZhi_Click first flips isSheZhi from True, so the settings panel starts
    ''' collapsed; then the saved layer choices are restored into both lists.
    ''' </summary>
    Private Sub GirderChangleForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BtnSheZhi_Click(Nothing, Nothing)
        Load_listzf()
        Load_listzl()
    End Sub
    ''' <summary>
    ''' Restores saved label layers (isbz=1) into ListZF. Each row's fno is stored in zffnocol under
    ''' the display text "name,layerfno"; the Contains check on the list skips repeats, which would
    ''' otherwise make Collection.Add fail on a duplicate key. A failed query or no rows leaves the
    ''' list as it was.
    ''' </summary>
    Private Sub Load_listzf()
        Dim sqr As String = "select * from CAD_Save_fno where gj_name=? and isbz=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If Not g_db.QueryInterfacePara(sqr, ds, "查询保存CAD图层出错") Then
            Exit Sub
        End If
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            Dim fno As Integer
            Dim layername As String = ""
            Dim layerfno As Integer
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i)("fno")
                layername = ds.Tables(0).Rows(i)("name")
                ' GetFNO yields the layer part shown to the user, while zffnocol keeps the full
                ' fno for CAD calls.
                layerfno = Func.LayerObjectClass.GetFNO(fno)
                Dim str As String = layername & "," & layerfno
                If Not ListZF.Items.Contains(str) Then
                    ListZF.Items.Add(str)
                    zffnocol.Add(fno, str)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same as Load_listzf for edge layers, chosen by isline=1 into ListZL and zlfnocol.
    ''' </summary>
    Private Sub Load_listzl()
        Dim sqr As String = "select * from CAD_Save_fno where gj_name=? and isline=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If Not g_db.QueryInterfacePara(sqr, ds, "查询保存CAD图层出错") Then
            Exit Sub
        End If
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            Dim fno As Integer
            Dim layername As String = ""
            Dim layerfno As Integer
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i)("fno")
                layername = ds.Tables(0).Rows(i)("name")
                layerfno = Func.LayerObjectClass.GetFNO(fno)
                Dim str As String = layername & "," & layerfno
                If Not ListZL.Items.Contains(str) Then
                    ListZL.Items.Add(str)
                    zlfnocol.Add(fno, str)
                End If
            Next
        End If
    End Sub
    '提取标注
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        ' index tells RightClickTiqu which list receives the layers picked next.
        index = 0
        Tiqu(ListZF, zffnocol)
    End Sub
    '提取边线
    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        index = 1
        Tiqu(ListZL, zlfnocol)
    End Sub
    ''' <summary>
    ''' Starts layer extraction: makes every layer marked shown visible, limits selection to those
    ''' layers with a prompt, then hides the layers already in fnoCol so only unpicked layers remain
    ''' clickable. If SetInitState fails the layers stay visible and staType is left unchanged.
    ''' </summary>
    Private Sub Tiqu(list As ListBox, fnoCol As Collection)
        pub_fnos.Clear()
        Get_Visiable_fno()
        Set_fno_visiable(visiableFno, True)
        If index = 0 Then
            If Not SetInitState("请提取基础梁标注的图层") Then
                Exit Sub
            End If
        Else
            If Not SetInitState("请提取基础梁边线的图层") Then
                Exit Sub
            End If
        End If
        Dim fno As Integer
        Dim layer As New CadLib.GLayer
        For i As Integer = 1 To fnoCol.Count
            fno = fnoCol.Item(i)
            ' fnoCol values are full fnos, passed straight to the layer calls.
            CadObj.GetLayerInfo(fnoCol.Item(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(fnoCol.Item(i), layer)
        Next
        ' Mode 1 records that layer extraction is the active step.
        jclClass.staType = 1
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Each left click hides the layers of the selected objects and records their fnos in pub_fnos,
    ''' so picked layers disappear from view and later clicks land on other layers; an empty
    ''' selection does nothing.
    ''' </summary>
    Public Sub LeftClickTiqu()
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFno.Length = 0 Then
            Exit Sub
        End If
        Dim layer As New CadLib.GLayer
        For i As Integer = 0 To CadObj.SelectFno.Length - 1
            ' pub_fnos is keyed by the fno itself, so the Contains test avoids a duplicate key
            ' when two selected objects share a layer.
            If Not pub_fnos.Contains(CadObj.SelectFno(i)) Then
                pub_fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
            End If
            CadObj.GetLayerInfo(CadObj.SelectFno(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(CadObj.SelectFno(i), layer)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Ends extraction: each distinct selected fno becomes a "layername,layerfno" entry in the list
    ''' chosen by index, then visibility is reset so the layers in either list stand out.
    ''' </summary>
    Public Sub RightClickTiqu()
        '处理当前右键选择的fno
        CadObj.GetSelectedObj()
        Dim selectedFnoCol As New Collection
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            For i As Integer = 0 To CadObj.SelectFno.Length - 1
                If Not selectedFnoCol.Contains(CadObj.SelectFno(i)) Then
                    selectedFnoCol.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                End If
            Next
        End If
        Dim layerfno As Integer
        Dim layername As String = ""
        For i As Integer = 1 To selectedFnoCol.Count
            layerfno = Func.LayerObjectClass.GetFNO(selectedFnoCol.Item(i))
            layername = GetlayerNameBYfno(layerfno)
            ' Two full fnos with the same GetFNO part give the same text, so only the first is
            ' added to the list and collection.
            Dim str As String = layername & "," & layerfno
            If index = 0 Then
                If Not ListZF.Items.Contains(str) Then
                    ListZF.Items.Add(str)
                    zffnocol.Add(selectedFnoCol.Item(i), str)
                End If
            Else
                If Not ListZL.Items.Contains(str) Then
                    ListZL.Items.Add(str)
                    zlfnocol.Add(selectedFnoCol.Item(i), str)
                End If
            End If
        Next
        '触发后的处理
        Get_Visiable_fno()
        ' All layers marked shown are hidden first, then the layers of both lists are made visible
        ' again.
        Set_fno_visiable(visiableFno, False)
        Dim layer As New CadLib.GLayer
        For i As Integer = 1 To zffnocol.Count
            layerfno = zffnocol(i)
            CadObj.GetLayerInfo(layerfno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(layerfno, layer)
        Next
        For i As Integer = 1 To zlfnocol.Count
            layerfno = zlfnocol(i)
            CadObj.GetLayerInfo(layerfno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(layerfno, layer)
        Next
        CadObj.Repaint(1)
    End Sub
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        ShangChu(ListZF, zffnocol)
    End Sub


    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        ShangChu(ListZL, zlfnocol)
    End Sub

    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        ShangChuAll(ListZF, zffnocol)
    End Sub

    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        ShangChuAll(ListZL, zlfnocol)
    End Sub
    ''' <summary>
    ''' Removes the selected list entry and the fno stored under the same text key; with no
    ''' selection (SelectedIndex -1) nothing changes.
    ''' </summary>
    Private Sub ShangChu(list As ListBox, fnoCol As Collection)
        If list.SelectedIndex < 0 Then
            Exit Sub
        Else
            Dim str As String = list.Items(list.SelectedIndex)
            If fnoCol.Contains(str) Then
                fnoCol.Remove(str)
            End If
            list.Items.RemoveAt(list.SelectedIndex)
        End If
    End Sub
    ''' <summary>
    ''' Empties the list from the front, dropping each entry's fno from fnoCol by its text key; an
    ''' empty list ends the loop at once.
    ''' </summary>
    Private Sub ShangChuAll(list As ListBox, fnoCol As Collection)
        While True
            If list.Items Is Nothing OrElse list.Items.Count = 0 Then
                Exit While
            Else
                Dim str As String = list.Items(0)
                If fnoCol.Contains(str) Then
                    fnoCol.Remove(str)
                End If
                list.Items.RemoveAt(0)
            End If
        End While
    End Sub
    '自动转化
    Private Sub BtnSure_Click(sender As Object, e As EventArgs) Handles BtnSure.Click
        ' Only edge layers are required; with no label layers GetZSign's layer loop simply finds
        ' no text.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("基础梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim mp As New MarqueeProgressClass
        Try
            '准备数据
            mp.StartProgress("正在进行基础梁转化")
            ' The collections are shared fields, so they are cleared before GetZL and GetZSign
            ' refill them for JclChangle to read.
            ColClear()
            '获取标注和边线信息
            GetZL(False)
            GetZSign(False)
            JclChangle()
        Finally
            mp.EndProgress()
        End Try
        ' changleDone is set only inside JclChangle, so this message appears only when the paper
        ' for the current floor was found and conversion ran.
        If changleDone Then MsgBox("转化基础梁完成", MsgBoxStyle.Information, "转化完成")
    End Sub

    ''' <summary>
    ''' Result flag of the last JclChangle call, read by BtnSure_Click.
    ''' </summary>
    Dim changleDone As Boolean = False
    ''' <summary>
    ''' Finds the current paper's floor and that floor's paper by name, stopping with a message if
    ''' it is missing. It then builds zqFnos from up to two papers' layers, lets ComGirderClass turn
    ''' the label and edge collections into result and error collections, and passes those to
    ''' JCLChange.ChangleGirder together with archpaperid and the size value.
    ''' </summary>
    Private Sub JclChangle()
        Dim floorfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim archpaperid As Integer = PaperClass.GetPaperId("建筑平面图", floorfrom)
        changleDone = False
        If archpaperid = 0 Then
            MsgBox("该楼层的建筑平面图未设置", MsgBoxStyle.Information, "信息提示")
            Exit Sub
        End If
        changleDone = True

        Dim zqPaperId As Integer = 0
        Dim zqFnos() As Integer = Nothing
        zqPaperId = PaperClass.GetPaperId("柱网平面图", floorfrom)
        If zqPaperId <> 0 Then
            ' Example: paper id 5 gives zqFnos = {500101}; if the second lookup returns 7, ReDim
            ' Preserve makes two elements and the array becomes {500101, 700201}.
            ReDim zqFnos(0)
            zqFnos(0) = GetRealCNO(zqPaperId, ZCNO)
        End If
        ' Uses the same paper name and floor as archpaperid.
        zqPaperId = PaperClass.GetPaperId("建筑平面图", floorfrom)
        If zqPaperId <> 0 Then
            If zqFnos Is Nothing Then
                ReDim zqFnos(0)
            Else
                ReDim Preserve zqFnos(1)
            End If
            zqFnos(zqFnos.Length - 1) = GetRealCNO(zqPaperId, CTCNO)
        End If

        '获取只转化的梁
        Dim ComGirderObj As New ComGirderClass
        ComGirderObj.zqFnos = zqFnos
        ' TextBox1_Leave keeps this text numeric by resetting it to 1000 when focus leaves the
        ' box.
        ComGirderObj.size = CInt(TextBox1.Text)
        ComGirderObj.iszqCheck = CheckByQZ.Checked
        Dim resultCol As Collection
        Dim resultCol2 As Collection
        ComGirderObj.SetCol(LbzLineCol, LbzArcCol, lbzTextCol, LbzNameCol, CUbzcol, lines, arcs, CadObj, "基础梁")
        resultCol = New Collection
        resultCol2 = New Collection
        Dim errorCol As New Collection
        Dim errorCol2 As New Collection
        ' ComGirder fills the four empty collections passed in; both result and error sets go on
        ' to ChangleGirder.
        ComGirderObj.ComGirder(resultCol, resultCol2, errorCol, errorCol2)
        Dim jclChangeObj As New JCLChange
        jclChangeObj.CadObj = CadObj
        jclChangeObj.ReckonObj = ReckonObj
        jclChangeObj.ProjectPath = ReckonObj.ProjectPath
        jclChangeObj.size = CInt(TextBox1.Text)
        jclChangeObj.paperid = archpaperid
        jclChangeObj.Init()
        ' One NewStep precedes all ChangleGirder edits, the same pattern RightClickDelete uses
        ' before its deletions; BtnCheXiao_Click calls CadObj.UnDo.
        CadObj.NewStep()
        ' checkIsNoSize.Checked is passed through as the last argument.
        jclChangeObj.ChangleGirder(resultCol, resultCol2, errorCol, errorCol2, checkIsNoSize.Checked)
        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
    End Sub

    '点选转化
    Private Sub BtnPointChangle_Click(sender As Object, e As EventArgs) Handles BtnPointChangle.Click
        ' Point mode also needs edge layers; data is loaded now, then a selection tool over both
        ' lists is installed and staType 2 recorded.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("基础梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        GetZL(False)
        GetZSign(False)
        SetInitStateByPointChangle()
        jclClass.staType = 2
    End Sub

    ''' <summary>
    ''' Rebuilds the edge and label collections from every chosen layer, clearing them first, under
    ''' a progress indicator.
    ''' </summary>
    Public Sub PointChangle(fno As Integer, fid As Integer)
        Dim mp As New MarqueeProgressClass
        Try
            '准备数据
            mp.StartProgress("正在进行柱转化")
            ColClear()
            '获取标注和边线信息
            GetZL(False)
            GetZSign(False)
        Finally
            mp.EndProgress()
        End Try
    End Sub
    '窗口转化
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        ' Window mode: checks for edge layers, installs a selection tool over both lists and
        ' records staType 3; ChuanKouChangle does the conversion.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("基础梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        SetInitStateByChuangKou()
        jclClass.staType = 3
    End Sub
    '窗口转化触发函数
    Public Sub ChuanKouChangle()
        '选择的范围生成
        CadObj.GetSelectedObj()
        ' The selection is kept in selectFno and selectFid for GetZL(True) and
        ' GetZSignByChuangKou: edges come only from selected objects, while labels are read from
        ' whole layers first.
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid
        Dim mp As New MarqueeProgressClass
        Try
            '准备数据
            mp.StartProgress("正在进行梁转化")
            ColClear()
            '获取标注和边线信息
            GetZL(True)
            GetZSignByChuangKou()
            JclChangle()
        Finally
            mp.EndProgress()
        End Try
    End Sub
    ''' <summary>
    ''' Combines a paper id and a layer number into one fno: paper 3 and layer 201 give 300201. The
    ''' split only holds for layer numbers below 100000.
    ''' </summary>
    Public Function GetRealCNO(ByRef paperid As Integer, fno As Integer) As Integer
        Return paperid * 100000 + fno
    End Function

    ''' <summary>
    ''' Clears all per-run collections; the id counters such as lbzTextId and leLineId are not
    ''' reset, so ids keep rising across runs of the same form.
    ''' </summary>
    Private Sub ColClear()
        LbzLineCol.Clear()
        LbzArcCol.Clear()
        LbzNameCol.Clear()
        textCol.Clear()
        textKeyCol.Clear()
        lbzTextCol.Clear()
        CUbzcol.Clear()
        lines.Clear()
        arcs.Clear()
    End Sub
    '获取文字信息
    Dim lbzLineId, lbzArcid, lbzTextId As Integer
    ''' <summary>
    ''' Collects label text: with bn False every object on each label layer goes to LbzAnalysis,
    ''' with bn True only selected objects on those layers. When CheckComText is ticked the gathered
    ''' text is combined by ComTextClass and each result is classified by NameIsTrue; name-only
    ''' labels are then sized by LbzSelectSize and LbzOnlyNameGetWidth.
    ''' </summary>
    Private Sub GetZSign(bn As Boolean)
        Dim objs() As Integer = Nothing
        Dim fno As Integer
        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol(i)
            If Not bn Then
                CadObj.GetAllObjs(fno, objs)
                If objs Is Nothing OrElse objs.Length = 0 Then
                    Continue For
                Else
                    For j As Integer = 0 To objs.Length - 1
                        LbzAnalysis(fno, objs(j))
                    Next
                End If
            Else
                If selectFno Is Nothing OrElse selectFno.Length = 0 Then
                    Continue For
                Else
                    For k As Integer = 0 To selectFno.Length - 1
                        ' selectFno and selectFid are matched by index k, so selectFid(k) is an
                        ' object on layer fno.
                        If selectFno(k) <> fno Then
                            Continue For
                        Else
                            LbzAnalysis(fno, selectFid(k))
                        End If
                    Next
                End If
            End If
        Next
        '对字体进行组合
        If CheckComText.Checked Then
            Dim resultCol As New Collection
            Dim ComTextObj As New ComTextClass
            ComTextObj.init(textKeyCol, textCol)
            ComTextObj.ComText(resultCol)
            For i As Integer = 1 To resultCol.Count
                Dim textItem As ComText = resultCol(i)
                NameIsTrue(textItem)
            Next
        End If
        ' LbzSelectSize runs first so a name-only label looks for size text beside it; only labels
        ' still unsized fall back to name matching.
        LbzSelectSize()
        LbzOnlyNameGetWidth()
    End Sub
    ''' <summary>
    ''' Window variant in two passes. The first reads every object on the label layers and puts
    ''' labels carrying both name and size into allCol through NameIsTruebyChuangKou. The second
    ''' analyses only selected objects through NameIsTrue, so only labels in the window are
    ''' converted, yet their name-only labels can borrow a size from a same-named label anywhere on
    ''' those layers.
    ''' </summary>
    Private Sub GetZSignByChuangKou()
        Dim allCol As New Collection
        Dim objs() As Integer = Nothing
        Dim fno As Integer

        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol(i)
            CadObj.GetAllObjs(fno, objs)
            If objs Is Nothing OrElse objs.Length = 0 Then
                Continue For
            Else
                For j As Integer = 0 To objs.Length - 1
                    LbzAnalysisByChuangKou(fno, objs(j), allCol)
                Next
            End If
        Next
        '对字体进行组合
        If CheckComText.Checked Then
            Dim resultCol As New Collection
            Dim ComTextObj As New ComTextClass
            ComTextObj.init(textKeyCol, textCol)
            ComTextObj.ComText(resultCol)
            For i As Integer = 1 To resultCol.Count
                Dim textItem As ComText = resultCol(i)
                NameIsTruebyChuangKou(textItem, allCol)
            Next
        End If
        ' Emptied so the second ComTextClass pass starts from what the selection-only LbzAnalysis
        ' calls add, not from the whole-layer text of the first pass.
        textKeyCol.Clear()
        textCol.Clear()
        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol(i)
            '符合要求的判定为梁的名称信息
            If Not selectFno Is Nothing AndAlso selectFno.Length <> 0 Then
                For k As Integer = 0 To selectFno.Length - 1
                    If selectFno(k) <> fno Then
                        Continue For
                    Else
                        LbzAnalysis(fno, selectFid(k))
                    End If
                Next
            End If

        Next
        If CheckComText.Checked Then
            Dim resultCol As New Collection
            Dim ComTextObj As New ComTextClass
            ComTextObj.init(textKeyCol, textCol)
            ComTextObj.ComText(resultCol)
            For j As Integer = 1 To resultCol.Count
                Dim textItem As ComText = resultCol(j)
                NameIsTrue(textItem)
            Next
        End If
        LbzSelectSize()
        '对与梁相关联的只有名称信息的梁的尺寸进行植入
        LbzOnlyNameGetWidthByChuangKou(allCol)
    End Sub

    ''' <summary>
    ''' Running ids for edge lines and arcs created by GraphicsAdd.
    ''' </summary>
    Dim leLineId, leArcId As Integer
    ''' <summary>
    ''' Turns a graphics object into shapes appended to the flat LbzLineCol or LbzArcCol, descending
    ''' into UnionBlock members; other types are ignored. Only the first two polyline points define
    ''' the line.
    ''' </summary>
    Private Sub GraphicsLbZAdd(obj As GraphicsBlock)
        If TypeOf obj Is PolyLineBlock Then
            Dim line As New GirderLineShape
            lbzLineId += 1
            line.id = lbzLineId
            line.Pt1 = CType(obj, PolyLineBlock).ps(0)
            line.pt2 = CType(obj, PolyLineBlock).ps(1)
            line.Angle = ComponentMath.GetLineAngle(line.Pt1, line.pt2)
            line.lineObj = CType(obj, PolyLineBlock)
            LbzLineCol.Add(line)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Arc As New GirderArcShape
            lbzArcid += 1
            Arc.id = lbzArcid
            Arc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Arc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Angles are reflected and swapped: a CAD arc with StartAng 30 and EndAng 90 becomes
            ' StartAngle 270 and EndAngle 330, so start stays below end.
            Arc.StartAngle = 360.0 - CType(obj, ArcBlock).EndAng
            Arc.EndAngle = 360.0 - CType(obj, ArcBlock).StartAng
            Arc.arcobj = CType(obj, ArcBlock)
            LbzArcCol.Add(Arc)
        ElseIf TypeOf obj Is UnionBlock Then
            For j As Integer = 1 To CType(obj, UnionBlock).data.Count
                GraphicsLbZAdd(CType(obj, UnionBlock).data(j))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Classifies one combined string by testing the regexes in a fixed order: bare size, name with
    ''' span count and optional size, name then size, name with span count and two heights, then any
    ''' text containing L. The result is one Lbz in CUbzcol (size only), LbzNameCol (name only) or
    ''' lbzTextCol (name and size). Text matching none, or with a non-numeric size part, is dropped.
    ''' </summary>
    Private Sub NameIsTrue(textItem As ComText)
        Dim beamName As String = ""
        Dim nameC As String = ""
        Dim high As Integer
        Dim beamWidth As Integer
        Dim num As Integer
        Dim numStr As String = ""
        Dim typeStr As String = ""
        If regexSize.IsMatch(Trim(textItem.str)) Then
            '可能会有只有尺寸，没有名称的，这种情况比较难判定
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            Dim whs() = nameC.Split(CChar("×"))
            If Not IsNumeric(whs(0)) Then Exit Sub
            beamWidth = whs(0)
            If Not IsNumeric(whs(1)) Then Exit Sub
            high = whs(1)
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.width = beamWidth
            lbzItem.higth = high
            lbzItem.Lines = Nothing
            CUbzcol.Add(lbzItem)
        ElseIf regex1.IsMatch(Trim(textItem.str)) Then
            '符合混凝土梁名称(Q级)的梁,比如"KL1(5) 350×700"
            beamName = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            beamName = beforeNameStr + beamName
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            ' The text inside the parentheses is the span count: "5" gives 5, "3A" gives 4, "3B"
            ' (any other last character) gives 5, and a non-numeric remainder gives 1.
            numStr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            typeStr = "基础梁"
            If IsNumeric(numStr) Then
                num = CInt(numStr)
            ElseIf IsNumeric(numStr.Substring(0, numStr.Length - 1)) Then
                num = CInt(numStr.Substring(0, numStr.Length - 1))
                If numStr.EndsWith("a") OrElse numStr.EndsWith("A") Then
                    num = num + 1
                Else
                    num = num + 2
                End If
            Else
                num = 1
            End If
            ' Nothing follows the parentheses, so the label is stored as name-only with width and
            ' height still 0, to be filled by LbzSelectSize or LbzOnlyNameGetWidth.
            If regex3.IsMatch(Trim(textItem.str)) Then
                Dim lbzItem As New Lbz
                lbzTextId += 1
                lbzItem.comtext = textItem
                lbzItem.classname = typeStr
                lbzItem.name = beamName
                lbzItem.higth = high
                lbzItem.width = beamWidth
                lbzItem.num = num
                lbzItem.Lines = Nothing
                lbzItem.isOnlyName = True
                lbzItem.widths = Nothing
                lbzItem.higths = Nothing
                LbzNameCol.Add(lbzItem)
            ElseIf regexSize.IsMatch(nameC) Then
                '可能会有只有尺寸，没有名称的，这种情况比较难判定
                Dim whs() = nameC.Split(CChar("×"))
                If Not IsNumeric(whs(0)) Then Exit Sub
                beamWidth = whs(0)
                If Not IsNumeric(whs(1)) Then Exit Sub
                high = whs(1)
                Dim lbzItem As New Lbz
                lbzTextId += 1
                lbzItem.comtext = textItem
                lbzItem.classname = typeStr
                lbzItem.name = beamName
                lbzItem.higth = high
                lbzItem.width = beamWidth
                lbzItem.num = num
                lbzItem.Lines = Nothing
                lbzItem.isOnlyName = False
                lbzItem.widths = Nothing
                lbzItem.higths = Nothing
                lbzTextCol.Add(lbzItem)
            End If
        ElseIf regex5.IsMatch(Trim(textItem.str)) Then
            ' The name is everything before the first space: "L1 250 x600" gives "L1" and size
            ' text "250 x600".
            beamName = Trim(textItem.str).Substring(0, Trim(textItem.str).IndexOf(" "))
            beamName = beforeNameStr + beamName
            '符合混凝土梁名称的梁,比如"KL1  350×700"
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(" ") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            typeStr = "基础梁"
            ' This form carries no span count, so num keeps its initial 0.
            num = num
            Dim whs() = nameC.Split(CChar("×"))
            If Not IsNumeric(whs(0)) Then Exit Sub
            beamWidth = whs(0)
            If Not IsNumeric(whs(1)) Then Exit Sub
            high = whs(1)
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.classname = typeStr
            lbzItem.name = beamName
            lbzItem.higth = high
            lbzItem.width = beamWidth
            lbzItem.num = num
            lbzItem.Lines = Nothing
            lbzItem.isOnlyName = False
            lbzItem.widths = Nothing
            lbzItem.higths = Nothing
            lbzTextCol.Add(lbzItem)
        ElseIf regex6.IsMatch(Trim(textItem.str)) Then
            beamName = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            beamName = beforeNameStr + beamName
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            numStr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            typeStr = "基础梁"
            If IsNumeric(numStr) Then
                num = CInt(numStr)
            ElseIf IsNumeric(numStr.Substring(0, numStr.Length - 1)) Then
                num = CInt(numStr.Substring(0, numStr.Length - 1))
                If numStr.EndsWith("a") OrElse numStr.EndsWith("A") Then
                    num = num + 1
                Else
                    num = num + 2
                End If
            Else
                num = 1
            End If
            ' Width is the number before ×, height the rounded mean of the two heights:
            ' "300×600/800" gives width 300 and height 700.
            beamWidth = CInt(nameC.Substring(0, nameC.IndexOf("×")))
            Dim high11 As Integer = CInt(nameC.Substring(nameC.IndexOf("×") + 1, nameC.IndexOf("/") - nameC.IndexOf("×") - 1))
            Dim high22 As Integer = CInt(nameC.Substring(nameC.IndexOf("/") + 1))
            high = CInt((high11 + high22) * 0.5)
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.classname = typeStr
            lbzItem.name = beamName
            lbzItem.higth = high
            lbzItem.width = beamWidth
            lbzItem.num = num
            lbzItem.Lines = Nothing
            lbzItem.isOnlyName = False
            lbzItem.widths = Nothing
            lbzItem.higths = Nothing
            lbzTextCol.Add(lbzItem)
        ElseIf regex4.IsMatch(Trim(textItem.str)) Then
            ' Name-only label: num is set to 1 and width and height stay 0.
            beamName = Trim(textItem.str)
            beamName = beforeNameStr + beamName
            '只有名称信息的梁可能会和公共构件的梁相关联
            typeStr = "基础梁"
            num = 1
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.classname = typeStr
            lbzItem.name = beamName
            lbzItem.higth = high
            lbzItem.width = beamWidth
            lbzItem.num = num
            lbzItem.Lines = Nothing
            lbzItem.isOnlyName = True
            lbzItem.widths = Nothing
            lbzItem.higths = Nothing
            LbzNameCol.Add(lbzItem)
        End If
    End Sub
    ''' <summary>
    ''' Same parsing as NameIsTrue but keeps only labels with both a name and a size, adding them to
    ''' col; bare sizes and name-only labels leave without effect, since col serves only as a size
    ''' source for LbzOnlyNameGetWidthByChuangKou.
    ''' </summary>
    Private Sub NameIsTruebyChuangKou(textItem As ComText, col As Collection)
        Dim beamName As String = ""
        Dim nameC As String = ""
        Dim high As Integer
        Dim beamWidth As Integer
        Dim num As Integer
        Dim numStr As String = ""
        Dim typeStr As String = ""

        If regexSize.IsMatch(Trim(textItem.str)) Then
            '可能会有只有尺寸，没有名称的，这种情况比较难判定
            Exit Sub
        ElseIf regex1.IsMatch(Trim(textItem.str)) Then
            '符合混凝土梁名称(Q级)的梁,比如"KL1(5) 350×700"
            beamName = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            beamName = beforeNameStr + beamName
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            numStr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            typeStr = "基础梁"
            If IsNumeric(numStr) Then
                num = CInt(numStr)
            ElseIf IsNumeric(numStr.Substring(0, numStr.Length - 1)) Then
                num = CInt(numStr.Substring(0, numStr.Length - 1))
                If numStr.EndsWith("a") OrElse numStr.EndsWith("A") Then
                    num = num + 1
                Else
                    num = num + 2
                End If
            Else
                num = 1
            End If
            If regex3.IsMatch(Trim(textItem.str)) Then
                Exit Sub
            ElseIf regexSize.IsMatch(nameC) Then
                '可能会有只有尺寸，没有名称的，这种情况比较难判定
                Dim whs() = nameC.Split(CChar("×"))
                If Not IsNumeric(whs(0)) Then Exit Sub
                beamWidth = whs(0)
                If Not IsNumeric(whs(1)) Then Exit Sub
                high = whs(1)
                Dim lbzItem As New Lbz
                lbzTextId += 1
                lbzItem.comtext = textItem
                lbzItem.classname = typeStr
                lbzItem.name = beamName
                lbzItem.higth = high
                lbzItem.width = beamWidth
                lbzItem.num = num
                lbzItem.Lines = Nothing
                lbzItem.isOnlyName = False
                lbzItem.widths = Nothing
                lbzItem.higths = Nothing
                col.Add(lbzItem)
            End If
        ElseIf regex5.IsMatch(Trim(textItem.str)) Then
            beamName = Trim(textItem.str).Substring(0, Trim(textItem.str).IndexOf(" "))
            beamName = beforeNameStr + beamName
            '符合混凝土梁名称的梁,比如"KL1  350×700"
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(" ") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            typeStr = "基础梁"
            num = num
            Dim whs() = nameC.Split(CChar("×"))
            If Not IsNumeric(whs(0)) Then Exit Sub
            beamWidth = whs(0)
            If Not IsNumeric(whs(1)) Then Exit Sub
            high = whs(1)
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.classname = typeStr
            lbzItem.name = beamName
            lbzItem.higth = high
            lbzItem.width = beamWidth
            lbzItem.num = num
            lbzItem.Lines = Nothing
            lbzItem.isOnlyName = False
            lbzItem.widths = Nothing
            lbzItem.higths = Nothing
            col.Add(lbzItem)
        ElseIf regex6.IsMatch(Trim(textItem.str)) Then
            beamName = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            beamName = beforeNameStr + beamName
            nameC = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            numStr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            typeStr = "基础梁"
            If IsNumeric(numStr) Then
                num = CInt(numStr)
            ElseIf IsNumeric(numStr.Substring(0, numStr.Length - 1)) Then
                num = CInt(numStr.Substring(0, numStr.Length - 1))
                If numStr.EndsWith("a") OrElse numStr.EndsWith("A") Then
                    num = num + 1
                Else
                    num = num + 2
                End If
            Else
                num = 1
            End If
            beamWidth = CInt(nameC.Substring(0, nameC.IndexOf("×")))
            Dim high11 As Integer = CInt(nameC.Substring(nameC.IndexOf("×") + 1, nameC.IndexOf("/") - nameC.IndexOf("×") - 1))
            Dim high22 As Integer = CInt(nameC.Substring(nameC.IndexOf("/") + 1))
            high = CInt((high11 + high22) * 0.5)
            Dim lbzItem As New Lbz
            lbzTextId += 1
            lbzItem.comtext = textItem
            lbzItem.classname = typeStr
            lbzItem.name = beamName
            lbzItem.higth = high
            lbzItem.width = beamWidth
            lbzItem.num = num
            lbzItem.Lines = Nothing
            lbzItem.isOnlyName = False
            lbzItem.widths = Nothing
            lbzItem.higths = Nothing
            col.Add(lbzItem)
        ElseIf regex4.IsMatch(Trim(textItem.str)) Then
            '只有名称信息的梁可能会和公共构件的梁相关联
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Gives name-only labels candidate sizes. Public components of the beam type are read and
    ''' grouped by name; each label in LbzNameCol then collects the width and height of every sized
    ''' label in lbzTextCol with the same name, followed by every component of that name. A label
    ''' with at least one candidate moves to lbzTextCol, the rest stay. A failed query exits before
    ''' any label is touched.
    ''' </summary>
    Private Sub LbzOnlyNameGetWidth()
        Dim j As Integer = 1
        Dim ds As DataSet = Nothing
        Dim lbzSignsAll As New Collection
        Dim pubClass As Lbz
        Dim mySql As String
        mySql = "select a.id,a.name,c.value from pub_cpt_item a , pub_cpt_class b ,pub_cpt_item_param c " & _
                " where a.pid=b.id and (b.typename='基础梁') and c.pid=a.id order by a.id,c.id "
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(mySql, ds, "查找公共构件出错") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
        Else
            ' Rows are ordered by item then parameter and read in pairs: row j gives name and
            ' width, row j+1 the height, so each item must have two parameter rows. With 5 rows
            ' the loop reads rows 0-1 and 2-3 and skips row 4.
            For j = 0 To ds.Tables(0).Rows.Count - 2 Step 2
                pubClass = New Lbz
                pubClass.name = ds.Tables(0).Rows(j)(1)
                pubClass.width = CInt(ds.Tables(0).Rows(j)(2))
                pubClass.higth = CInt(ds.Tables(0).Rows(j + 1)(2))

                ' lbzSignsAll maps a name to a Collection of all components with that name, since
                ' a name can occur more than once.
                If lbzSignsAll.Contains(pubClass.name) Then
                    CType(lbzSignsAll(pubClass.name), Collection).Add(pubClass)
                Else
                    Dim colpub As New Collection
                    colpub.Add(pubClass)
                    lbzSignsAll.Add(colpub, pubClass.name)
                End If

            Next
        End If

        Dim i As Integer = 1
        While i <= LbzNameCol.Count
            Dim lbzItem As Lbz = LbzNameCol(i)
            For j = 1 To lbzTextCol.Count
                Dim lbztext As Lbz = lbzTextCol(j)
                ' Labels moved into lbzTextCol by this loop keep isOnlyName True, so this test
                ' stops them from serving as sources for later labels.
                If lbztext.isOnlyName Then Continue For
                If lbzItem.name = lbztext.name Then
                    If lbzItem.widths Is Nothing Then
                        ReDim lbzItem.widths(0)
                        ReDim lbzItem.higths(0)
                    Else
                        ' Grows each array by one: with 2 entries, ReDim Preserve (2) gives length
                        ' 3 and the new value goes to index 2.
                        ReDim Preserve lbzItem.widths(lbzItem.widths.Length)
                        ReDim Preserve lbzItem.higths(lbzItem.higths.Length)
                    End If
                    lbzItem.widths(lbzItem.widths.Length - 1) = lbztext.width
                    lbzItem.higths(lbzItem.higths.Length - 1) = lbztext.higth
                End If
            Next
            If lbzSignsAll.Contains(lbzItem.name) Then
                For j = 1 To CType(lbzSignsAll(lbzItem.name), Collection).Count
                    Dim lbztext As Lbz = CType(lbzSignsAll(lbzItem.name), Collection)(j)
                    If lbzItem.widths Is Nothing Then
                        ReDim lbzItem.widths(0)
                        ReDim lbzItem.higths(0)
                    Else
                        ReDim Preserve lbzItem.widths(lbzItem.widths.Length)
                        ReDim Preserve lbzItem.higths(lbzItem.higths.Length)
                    End If
                    lbzItem.widths(lbzItem.widths.Length - 1) = lbztext.width
                    lbzItem.higths(lbzItem.higths.Length - 1) = lbztext.higth
                Next

            End If
            ' Remove shifts later items down, so i only advances when the current label stays.
            If lbzItem.widths Is Nothing OrElse lbzItem.widths.Length = 0 Then
                i += 1
            Else
                lbzTextCol.Add(lbzItem)
                LbzNameCol.Remove(i)
            End If

        End While
    End Sub

    ''' <summary>
    ''' Same as LbzOnlyNameGetWidth except same-named sizes come from allcol, the sized labels found
    ''' on the whole label layers, instead of lbzTextCol.
    ''' </summary>
    Private Sub LbzOnlyNameGetWidthByChuangKou(allcol As Collection)
        Dim j As Integer = 1
        Dim ds As DataSet = Nothing
        Dim lbzSignsAll As New Collection
        Dim pubClass As Lbz
        Dim mySql As String
        mySql = "select a.id,a.name,c.value from pub_cpt_item a , pub_cpt_class b ,pub_cpt_item_param c " & _
                " where a.pid=b.id and (b.typename='基础梁') and c.pid=a.id order by a.id,c.id "
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(mySql, ds, "查找公共构件出错") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
        Else
            For j = 0 To ds.Tables(0).Rows.Count - 2 Step 2
                pubClass = New Lbz
                pubClass.name = ds.Tables(0).Rows(j)(1)
                pubClass.width = CInt(ds.Tables(0).Rows(j)(2))
                pubClass.higth = CInt(ds.Tables(0).Rows(j + 1)(2))

                If lbzSignsAll.Contains(pubClass.name) Then
                    CType(lbzSignsAll(pubClass.name), Collection).Add(pubClass)
                Else
                    Dim colpub As New Collection
                    colpub.Add(pubClass)
                    lbzSignsAll.Add(colpub, pubClass.name)
                End If

            Next
        End If

        Dim i As Integer = 1
        While i <= LbzNameCol.Count
            Dim lbzItem As Lbz = LbzNameCol(i)
            For j = 1 To allcol.Count
                Dim lbztext As Lbz = allcol(j)
                If lbztext.isOnlyName Then Continue For
                If lbzItem.name = lbztext.name Then
                    If lbzItem.widths Is Nothing Then
                        ReDim lbzItem.widths(0)
                        ReDim lbzItem.higths(0)
                    Else
                        ReDim Preserve lbzItem.widths(lbzItem.widths.Length)
                        ReDim Preserve lbzItem.higths(lbzItem.higths.Length)
                    End If
                    lbzItem.widths(lbzItem.widths.Length - 1) = lbztext.width
                    lbzItem.higths(lbzItem.higths.Length - 1) = lbztext.higth
                End If
            Next
            If lbzSignsAll.Contains(lbzItem.name) Then
                For j = 1 To CType(lbzSignsAll(lbzItem.name), Collection).Count
                    Dim lbztext As Lbz = CType(lbzSignsAll(lbzItem.name), Collection)(j)
                    If lbzItem.widths Is Nothing Then
                        ReDim lbzItem.widths(0)
                        ReDim lbzItem.higths(0)
                    Else
                        ReDim Preserve lbzItem.widths(lbzItem.widths.Length)
                        ReDim Preserve lbzItem.higths(lbzItem.higths.Length)
                    End If
                    lbzItem.widths(lbzItem.widths.Length - 1) = lbztext.width
                    lbzItem.higths(lbzItem.higths.Length - 1) = lbztext.higth
                Next

            End If
            If lbzItem.widths Is Nothing OrElse lbzItem.widths.Length = 0 Then
                i += 1
            Else
                lbzTextCol.Add(lbzItem)
                LbzNameCol.Remove(i)
            End If

        End While
    End Sub

    '处理梁标注信息
    Private Sub LbzSelectSize()
        ' Pairs name-only labels with bare size text. Each label's string is laid out as an Arial
        ' path at its TextSize and the bounds height sets the reach; the first CUbzcol entry at
        ' the same angle and closer than twice that height supplies width and height, is removed
        ' so it cannot pair twice, and the label moves to lbzTextCol with isOnlyName False.
        Dim j As Integer = 1
        Dim j2 As Integer
        Dim bn As Boolean = False
        Dim rep As New Collection
        Dim lbzItem As Lbz
        Dim distance As Double
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        Dim rectangF As RectangleF

        While j <= LbzNameCol.Count
            bn = False
            lbzItem = CType(LbzNameCol(j), Lbz)
            path.Reset()
            Using ff As New FontFamily("arial")
                path.AddString(lbzItem.comtext.str, ff, 2, lbzItem.comtext.textObj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
            End Using
            rectangF = path.GetBounds()
            For j2 = 1 To CUbzcol.Count
                Dim lbz2 As Lbz = CType(CUbzcol(j2), Lbz)
                If Not ComponentMath.IsSameAngle(lbzItem.comtext.angle, lbz2.comtext.angle) Then
                    Continue For
                Else
                    distance = CADComponentMath.GetTextToTextLen(lbzItem.comtext, lbz2.comtext)
                    ' Example: a bounds height of 3.5 accepts size text up to 7 units away.
                    If distance < rectangF.Height * 2 Then
                        lbzItem.width = lbz2.width
                        lbzItem.higth = lbz2.higth
                        lbzItem.isOnlyName = False
                        CUbzcol.Remove(j2)
                        bn = True
                        Exit For
                    End If
                End If
            Next
            ' Removing shifts later labels down, so j only advances when nothing matched.
            If bn Then
                LbzNameCol.Remove(j)
                lbzTextCol.Add(lbzItem)
            Else
                j += 1
            End If

        End While
        path.Dispose()

    End Sub

    '获取边线信息
    Private Sub GetZL(bn As Boolean)
        ' Collects edge geometry into lines and arcs: bn False takes every object on each edge
        ' layer, bn True only selected objects on those layers, matched to the layer by index in
        ' selectFno.
        Dim obj As GraphicsBlock
        Dim objs() As Integer = Nothing
        Dim fno As Integer
        For i As Integer = 1 To zlfnocol.Count
            fno = zlfnocol(i)
            If Not bn Then
                CadObj.GetAllObjs(fno, objs)
                If objs Is Nothing OrElse objs.Length = 0 Then
                    Continue For
                Else
                    For j As Integer = 0 To objs.Length - 1
                        obj = CadObj.GetObjValue(fno, objs(j))
                        GraphicsAdd(obj)
                    Next
                End If
            Else
                If selectFno Is Nothing OrElse selectFno.Length = 0 Then
                    Continue For
                Else
                    For k As Integer = 0 To selectFno.Length - 1
                        If selectFno(k) <> fno Then
                            Continue For
                        Else
                            obj = CadObj.GetObjValue(fno, selectFid(k))
                            GraphicsAdd(obj)
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    '按角度分组直线，按圆心分组圆弧
    Private Sub GraphicsAdd(obj As GraphicsBlock)
        ' A new line joins the first group whose first line has the same angle by
        ' ComponentMath.IsSameAngle, otherwise it starts a new group; arcs likewise join the first
        ' group whose first arc has the same centre. Because only the first member is compared,
        ' each group's angle or centre is fixed by the shape that arrived first. UnionBlock
        ' members are added one by one; other types are ignored.
        Dim col As Collection
        Dim angle As Double
        Dim originPt As PointDouble
        If TypeOf obj Is PolyLineBlock Then
            Dim line As New GirderLineShape
            leLineId += 1
            line.id = leLineId
            line.Pt1 = CType(obj, PolyLineBlock).ps(0)
            line.pt2 = CType(obj, PolyLineBlock).ps(1)
            line.Angle = ComponentMath.GetLineAngle(line.Pt1, line.pt2)
            line.lineObj = CType(obj, PolyLineBlock)
            For i As Integer = 1 To lines.Count
                col = CType(lines(i), Collection)
                Dim firstLine As GirderLineShape = col(1)
                angle = firstLine.Angle
                If ComponentMath.IsSameAngle(line.Angle, angle) Then
                    col.Add(line)
                    Exit Sub
                End If
            Next
            col = New Collection
            col.Add(line)
            lines.Add(col)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Arc As New GirderArcShape
            leArcId += 1
            Arc.id = leArcId
            Arc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Arc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Same reflection of the arc angles as in GraphicsLbZAdd.
            Arc.StartAngle = 360.0 - CType(obj, ArcBlock).EndAng
            Arc.EndAngle = 360.0 - CType(obj, ArcBlock).StartAng
            Arc.arcobj = CType(obj, ArcBlock)
            For i As Integer = 1 To arcs.Count
                col = CType(arcs(i), Collection)
                Dim firstArc As GirderArcShape = col(1)
                originPt = firstArc.OriginPt
                If ComponentMath.IsSamePoint(Arc.OriginPt, originPt) Then
                    col.Add(Arc)
                    Exit Sub
                End If
            Next
            col = New Collection
            col.Add(Arc)
            arcs.Add(col)
        ElseIf TypeOf obj Is UnionBlock Then
            For j As Integer = 1 To CType(obj, UnionBlock).data.Count
                GraphicsAdd(CType(obj, UnionBlock).data(j))
            Next
        End If
    End Sub

    '数据库中设置当前显示的CAD图层
    Private Sub SetLayer()
        '设置图层显示状态
        Dim sqr As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        ' For each chosen layer that has a prj_layer_cad row, sets layershow to 0 for its file and
        ' layer name and hides it in CadObj; layers without a row are skipped entirely.
        Dim fno As Integer
        Dim layername As String = ""
        Dim filename As String = ""
        For i As Integer = 1 To zffnocol.Count
            fno = Func.LayerObjectClass.GetFNO(zffnocol(i))
            If Not GetlayerNameBYfno(fno, layername, filename) Then
                Continue For
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqr, True, "图层处理", CommandType.Text)

            Dim layer As New CadLib.GLayer
            CadObj.GetLayerInfo(zffnocol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(zffnocol(i), layer)
        Next
        For i As Integer = 1 To zlfnocol.Count
            fno = Func.LayerObjectClass.GetFNO(zlfnocol(i))
            If Not GetlayerNameBYfno(fno, layername, filename) Then
                Continue For
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqr, True, "图层处理", CommandType.Text)
            Dim layer As New CadLib.GLayer
            CadObj.GetLayerInfo(zlfnocol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(zlfnocol(i), layer)
        Next
    End Sub

    ''' <summary>
    ''' Looks up a layer's name and file by its GetFNO part; returns False on a failed query or no
    ''' row, leaving the ByRef values unchanged.
    ''' </summary>
    Private Function GetlayerNameBYfno(fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        Dim sqr As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqr, ds, "查询实际图层信息不成功") Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        layername = ds.Tables(0).Rows(0)(0)
        filename = ds.Tables(0).Rows(0)(1)
        Return True
    End Function
    ''' <summary>
    ''' Any non-numeric size is replaced with 1000 when the box loses focus.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If Not IsNumeric(TextBox1.Text) Then
            MsgBox("输入的数据不是数字，设置为默认值", MsgBoxStyle.Information, "错误信息")
            TextBox1.Text = 1000
        End If
    End Sub
    ''' <summary>
    ''' Replaces the saved layer choices: all CAD_Save_fno rows for save_gj_name are deleted, then
    ''' each distinct fno of zffnocol is inserted with last arguments 1,0 and each of zlfnocol with
    ''' 0,1, ids counting up from GetTableNextID. col is cleared between lists, so an fno in both
    ''' lists gets one row for each.
    ''' </summary>
    Private Sub Set_Save_cad_fno()
        Func.DBOperationClass.Delete_CAD_Save_fno_bygjname(save_gj_name)
        Dim id As Integer = Func.DBOperationClass.GetTableNextID("CAD_Save_fno")
        Dim fno As Integer
        Dim col As New Collection
        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol(i)
            Dim layerfno As Integer = Func.LayerObjectClass.GetFNO(fno)
            Dim layername As String = GetlayerNameBYfno(layerfno)
            If Not col.Contains(fno) Then
                Func.DBOperationClass.Insert_CAD_Save_fno(id, save_gj_name, fno, layername, 1, 0)
                col.Add(fno, fno)
                id += 1
            End If
        Next
        col.Clear()
        For i As Integer = 1 To zlfnocol.Count
            fno = zlfnocol(i)
            Dim layerfno As Integer = Func.LayerObjectClass.GetFNO(fno)
            Dim layername As String = GetlayerNameBYfno(layerfno)
            If Not col.Contains(fno) Then
                Func.DBOperationClass.Insert_CAD_Save_fno(id, save_gj_name, fno, layername, 0, 1)
                col.Add(fno, fno)
                id += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds visiableFno from the layers marked layershow=1, turned into full fnos: with
    ''' CADpaperid 4, layer fno 12 becomes 400012. A failed query or no rows leaves it empty.
    ''' </summary>
    Private Sub Get_Visiable_fno()
        visiableFno.Clear()
        Dim str As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b " & _
                            " where a.fileName=b.filename and a.layername=b.layername and a.layershow=1"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(str, ds, "查询显示的CAD图层出错") Then
            Exit Sub
        End If
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                visiableFno.Add(CInt(ds.Tables(0).Rows(i)(0)) + 100000 * PubModule.CADpaperid)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the visibility of every fno in col; Nothing or an empty collection does nothing.
    ''' </summary>
    Private Sub Set_fno_visiable(col As Collection, bn As Boolean)
        If col Is Nothing Then Exit Sub
        If col.Count = 0 Then Exit Sub
        Dim layer As CadLib.GLayer
        For i As Integer = 1 To col.Count
            layer = New CadLib.GLayer
            CadObj.GetLayerInfo(col(i), layer)
            layer.Visiable = bn
            CadObj.SetLayerInfo(col(i), layer)
        Next
    End Sub
    ''' <summary>
    ''' Name-only lookup; returns an empty string on a failed query or no row, and that empty name
    ''' then appears in the list text.
    ''' </summary>
    Private Function GetlayerNameBYfno(fno As Integer) As String
        Dim sqr As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqr, ds, "查询实际图层信息不成功") Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return ""
        End If
        Return ds.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Limits selection to the layers marked shown, as full fnos built like GetRealCNO with
    ''' PubModule.CADpaperid, then sets cursor, the prompt str and an empty selection. Returns
    ''' False, without touching cursor or prompt, when the query fails or no layer is shown.
    ''' </summary>
    Private Function SetInitState(str As String) As Boolean
        Dim strSql As String = "select fno from prj_layer_cad a,prj_layerCAD_set b " & _
                               "where a.fileName=b.filename and a.layername=b.layername and b.layershow=1 "
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, ds, "查询fno出错") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            Dim fnos(ds.Tables(0).Rows.Count - 1) As Integer
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                fnos(i) = PubModule.CADpaperid * 100000 + CInt(ds.Tables(0).Rows(i)(0))
            Next
            CadObj.SetTool(ToolInfo.stSelectObjByCurLayer, fnos, True)
        End If
        CadObj.SetCursor(CursorType.ctSelect)
        CadObj.SetTipInfo(TipType.stInfo, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function

    ''' <summary>
    ''' Builds one fno array of label layers followed by edge layers, growing it by one per entry,
    ''' and limits selection to it with a window prompt. If both lists are empty the array stays
    ''' Nothing.
    ''' </summary>
    Private Function SetInitStateByChuangKou() As Boolean
        Dim fnos() As Integer = Nothing
        If Not zffnocol Is Nothing AndAlso zffnocol.Count <> 0 Then
            For i As Integer = 1 To zffnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = CInt(zffnocol(i))
            Next
        End If
        If Not zlfnocol Is Nothing AndAlso zlfnocol.Count <> 0 Then
            For i As Integer = 1 To zlfnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = CInt(zlfnocol(i))
            Next
        End If
        CadObj.SetTool(ToolInfo.stSelectObjByCurLayer, fnos, True)
        CadObj.SetCursor(CursorType.ctSelect)
        CadObj.SetTipInfo(TipType.stInfo, "请选择转化范围", "")
        CadObj.ClearSelected(True)
        Return True
    End Function

    ''' <summary>
    ''' Same layer set as SetInitStateByChuangKou, with a click prompt for point mode.
    ''' </summary>
    Private Sub SetInitStateByPointChangle()
        Dim fnos() As Integer = Nothing
        If Not zffnocol Is Nothing AndAlso zffnocol.Count <> 0 Then
            For i As Integer = 1 To zffnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = CInt(zffnocol(i))
            Next
        End If
        If Not zlfnocol Is Nothing AndAlso zlfnocol.Count <> 0 Then
            For i As Integer = 1 To zlfnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = CInt(zlfnocol(i))
            Next
        End If
        CadObj.SetTool(ToolInfo.stSelectObjByCurLayer, fnos, True)
        CadObj.SetCursor(CursorType.ctSelect)
        CadObj.SetTipInfo(TipType.stInfo, "请左键点击要转化的基础梁边线", "")
        CadObj.ClearSelected(True)
    End Sub
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Guards the close handler so layer restoring and saving happen only once per form instance.
    ''' </summary>
    Public closedBn As Boolean = False
    ''' <summary>
    ''' Makes the layers that were marked shown visible again, repaints, saves both layer lists to
    ''' CAD_Save_fno and resets jclClass.
    ''' </summary>
    Private Sub JCLForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Not closedBn Then
            closedBn = True
            Set_fno_visiable(visiableFno, True)
            visiableFno.Clear()
            CadObj.Repaint(1)
            Set_Save_cad_fno()
            jclClass.ResetState()
        End If

    End Sub

    Private Sub BtnCheXiao_Click(sender As Object, e As EventArgs) Handles BtnCheXiao.Click
        CadObj.UnDo()
    End Sub
    ''' <summary>
    ''' True while the settings panel is open; the toggle run at load collapses it.
    ''' </summary>
    Dim isSheZhi As Boolean = True
    Private Sub BtnSheZhi_Click(sender As Object, e As EventArgs) Handles BtnSheZhi.Click
        If isSheZhi Then
            SplitZong.Panel2Collapsed = True
        Else
            SplitZong.Panel2Collapsed = False
        End If
        isSheZhi = Not isSheZhi
    End Sub

    Private Sub SplitContainer1_Panel1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub

    Private Sub TextNameBefore_TextChanged(sender As Object, e As EventArgs) Handles TextNameBefore.TextChanged
        beforeNameStr = TextNameBefore.Text
    End Sub


    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        SetDeleteState()
    End Sub

    ''' <summary>
    ''' Delete mode: the selection tool covers four DrawJCLClass layers of the current floor's
    ''' paper, found the same way as in JclChangle, and staType 4 is recorded.
    ''' </summary>
    Private Sub SetDeleteState()
        Dim fnos(3) As Integer
        Dim floorfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim archPaperId As Integer = PaperClass.GetPaperId("建筑平面图", floorfrom)
        fnos(0) = CadObj.GetRealFno(archPaperId, DrawJCLClass.JCLCNO)
        fnos(1) = CadObj.GetRealFno(archPaperId, DrawJCLClass.JCLCNO1)
        fnos(2) = CadObj.GetRealFno(archPaperId, DrawJCLClass.JCLFCNO)
        fnos(3) = CadObj.GetRealFno(archPaperId, DrawJCLClass.JCLMSCNO)
        CadObj.SetTool(ToolInfo.stSelectObjByCurLayer, fnos, True)
        CadObj.SetCursor(CursorType.ctSelect)
        CadObj.SetTipInfo(TipType.stInfo, "选择基础梁", "")
        CadObj.ClearSelected(True)
        jclClass.staType = 4
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Deletes each selected object by its fid from the four layers that LayerObjectClass.Swalefno
    ''' derives from its fno and each DrawJCLClass layer number, all inside one NewStep. SelectFno
    ''' and SelectFid are read by the same index; with no selection only the selection is cleared.
    ''' </summary>
    Public Sub RightClickDelete()
        CadObj.GetSelectedObj()
        If CadObj.SelectFid IsNot Nothing Then
            CadObj.NewStep()
            For i As Integer = 0 To CadObj.SelectFid.Length - 1
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DrawJCLClass.JCLCNO), CadObj.SelectFid(i))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DrawJCLClass.JCLCNO1), CadObj.SelectFid(i))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DrawJCLClass.JCLFCNO), CadObj.SelectFid(i))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DrawJCLClass.JCLMSCNO), CadObj.SelectFid(i))
            Next
        End If
        CadObj.ClearSelected(True)
    End Sub
End Class
