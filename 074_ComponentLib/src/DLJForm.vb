' Drives the isolated-foundation conversion dialog over a CadCore drawing. The user first picks
' annotation layers and edge-line layers from the drawing into two lists, kept in zffnocol and
' zlfnocol and keyed by the list text. The user then converts all objects, a window selection, or
' one clicked point. Each conversion path gathers edge objects into zlinecol and keyword-matched
' texts into zbzcol, pairs them with ComPoleClass or PointComPoleClass, and writes results through
' DLJChange. Each mode sets dljChangle.staType (1 extract, 2 point, 3 window, 4 delete) and
' configures the CAD selection tool, and the public Subs LeftClickTiqu, RightClickTiqu,
' ChuanKouChangle, PointChangle and RightClickDelete do the work matching those modes. Layer lists
' and keywords are loaded from CAD_Save_fno and CAD_Save_bsf on load, and written back on close,
' when layer visibility is also restored.
Imports CadLib
Imports Func

Public Class DLJForm
    Public CadObj As CadCore
    ''' <summary>
    ''' Chooses which list RightClickTiqu fills and which prompt Tiqu shows: 0 means ListZF/zffnocol
    ''' for annotations, 1 means ListZL/zlfnocol for edge lines.
    ''' </summary>
    Dim index As Integer = 0 '0为左边，1为右边
    Public ReckonObj As ReckonFormClass
    Public dljChangle As DLJCConverClass
    ''' <summary>
    ''' Each value is keyed by the same "name,number" text shown in ListZF, so removing a list row
    ''' can remove its entry by key. Each add below first checks the list, because a duplicate key
    ''' makes Collection.Add throw.
    ''' </summary>
    Dim zffnocol As New Collection
    Dim zlfnocol As New Collection
    ''' <summary>
    ''' Parallel arrays copied from the window selection in ChuanKouChangle; index i of both arrays
    ''' describes one object, and GetZL/GetZSign read them only when called with True.
    ''' </summary>
    Dim selectFno() As Integer = Nothing
    Dim selectFid() As Integer = Nothing
    ''' <summary>
    ''' zbzcol holds the keyword-matched, prefixed texts from SelectText, and zlinecol holds (fno,
    ''' fid) records of edge objects from GetZL. Both, with zbzLineCol, are handed to the pairing
    ''' class.
    ''' </summary>
    Dim zbzcol As New Collection
    Dim zlinecol As New Collection
    Dim zbzLineCol As New Collection
    ''' <summary>
    ''' Distinct layer numbers hidden by left clicks during extraction; Tiqu clears it each time
    ''' extraction starts.
    ''' </summary>
    Dim pub_fnos As New Collection
    ''' <summary>
    ''' Working collections for one GetZSign run; GetZSign clears them before and after its
    ''' filtering.
    ''' </summary>
    Dim ComTextCol As New Collection
    Dim textKeyCol As New Collection
    Dim textCol As New Collection
    ''' <summary>
    ''' Keywords split from TextBzKey at each conversion start; SelectText keeps a text only if it
    ''' contains one of them.
    ''' </summary>
    Dim keys() As String
    ''' <summary>
    ''' Key under which both layer lists and the keywords are stored in CAD_Save_fno and
    ''' CAD_Save_bsf.
    ''' </summary>
    Dim save_gj_name As String = "独立基础"
    ''' <summary>
    ''' Holds the encoded numbers of layers flagged shown at the last Get_Visiable_fno call;
    ''' FormClosed makes these visible again.
    ''' </summary>
    Dim visiableFno As New Collection '显示的fno集合
    Dim beforeNameStr As String = ""
    ''' <summary>
    ''' Set on the first FormClosed so the restore-and-save work runs only once.
    ''' </summary>
    Public closedBn As Boolean = False
    ''' <summary>
    ''' Starts True, so the call during Load collapses the settings panel and leaves the flag False
    ''' for the next toggle.
    ''' </summary>
    Dim isSheZhi As Boolean = True

    ''' <summary>
    ''' Must be called before the user acts, because the button and click handlers use CadObj,
    ''' ReckonObj and dljChangle directly.
    ''' </summary>
    Public Sub Init(ByVal cad As CadCore, ByVal Reckon As ReckonFormClass, ByVal dljChangle As DLJCConverClass)
        Me.CadObj = cad
        Me.ReckonObj = Reckon
        Me.dljChangle = dljChangle
    End Sub
    Private Sub DLJForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Called with Nothing arguments to collapse the settings panel at start; the handler does
        ' not read its arguments.
        BtnSheZhi_Click(Nothing, Nothing)
        ' Lists are filled from saved rows before any pick, so later picks of an already loaded
        ' layer are skipped by the Contains check.
        Load_listzf()
        Load_listzl()
        Load_bsf()
    End Sub
#Region "独立基础提取按钮"
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        index = 0
        Tiqu(ListZF, zffnocol)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        index = 1
        Tiqu(ListZL, zlfnocol)
    End Sub

    ''' <summary>
    ''' Starts extraction mode. It shows each layer flagged layershow=1 and restricts selection to
    ''' those layers. It then hides the layers already in the chosen collection, so only unlisted
    ''' layers remain in view for picking.
    ''' </summary>
    Private Sub Tiqu(ByVal list As ListBox, ByVal fnoCol As Collection)
        pub_fnos.Clear()
        Get_Visiable_fno()
        Set_fno_visiable(visiableFno, True)
        If index = 0 Then
            ' If the query fails or no layer is flagged shown, the mode is not entered and staType
            ' keeps its previous value.
            If SetInitState("请提取独立基础标注的图层") = False Then Exit Sub
        Else
            If SetInitState("请提取独立基础边线的图层") = False Then Exit Sub
        End If
        Dim fno As Integer
        Dim gjFnoLayer As GLayer = New GLayer
        For i = 1 To fnoCol.Count
            fno = fnoCol(i)
            CadObj.GetLayerInfo(fnoCol(i), gjFnoLayer)
            gjFnoLayer.Visiable = False
            CadObj.SetLayerInfo(fnoCol(i), gjFnoLayer)
        Next
        dljChangle.staType = 1
        CadObj.Repaint(1)
    End Sub
    '左键点击
    Sub LeftClickTiqu()
        ' Each selected object's layer is remembered in pub_fnos and hidden, so repeated left
        ' clicks remove layers from view one by one; nothing is added to the lists here.
        CadObj.GetSelectedObj()
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            Dim gjFnoLayer As GLayer = New GLayer
            For i = 0 To CadObj.SelectFno.Length - 1
                ' The key is the layer number itself, so a layer clicked twice is stored once.
                If pub_fnos.Contains(CadObj.SelectFno(i)) = False Then
                    pub_fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                End If
                CadObj.GetLayerInfo(CadObj.SelectFno(i), gjFnoLayer)
                gjFnoLayer.Visiable = False
                CadObj.SetLayerInfo(CadObj.SelectFno(i), gjFnoLayer)
            Next
            CadObj.Repaint(1)
        End If
    End Sub
    '右键点击
    Sub RightClickTiqu()
        ' Adds each distinct selected layer to the list chosen by index, then leaves only the
        ' layers of both lists visible.
        CadObj.GetSelectedObj()
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            Dim fno As Integer
            Dim tmpFnoCol As New Collection
            For i = 0 To CadObj.SelectFno.Length - 1
                If tmpFnoCol.Contains(CadObj.SelectFno(i)) = False Then tmpFnoCol.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
            Next
            Dim layerinfo As String = ""
            For j = 1 To tmpFnoCol.Count
                fno = LayerObjectClass.GetFNO(tmpFnoCol(j))
                layerinfo = GetlayerNameBYfno(fno)
                ' The list text joins the layer name and the number from LayerObjectClass.GetFNO,
                ' for example "Layer1,12". The collection stores the raw selected number under
                ' that text, which is the same pairing Load_listzf rebuilds from saved rows.
                Dim liststr = layerinfo & "," & fno
                If index = 0 Then
                    If ListZF.Items.Contains(liststr) = False Then
                        ListZF.Items.Add(liststr)
                        zffnocol.Add(tmpFnoCol(j), liststr)
                    End If
                Else
                    If ListZL.Items.Contains(liststr) = False Then
                        ListZL.Items.Add(liststr)
                        zlfnocol.Add(tmpFnoCol(j), liststr)
                    End If
                End If
            Next
            ' Refreshes the set of flagged layers and hides them all, then re-shows every layer in
            ' both collections, so the view shows only extracted layers. The refreshed visiableFno
            ' is what FormClosed later restores.
            Get_Visiable_fno()
            Set_fno_visiable(visiableFno, False)
            Dim cctgLayer As GLayer = New GLayer
            For i = 1 To zffnocol.Count
                fno = zffnocol(i)
                CadObj.GetLayerInfo(fno, cctgLayer)
                cctgLayer.Visiable = True
                CadObj.SetLayerInfo(fno, cctgLayer)
            Next
            For i = 1 To zlfnocol.Count
                fno = zlfnocol(i)
                CadObj.GetLayerInfo(fno, cctgLayer)
                cctgLayer.Visiable = True
                CadObj.SetLayerInfo(fno, cctgLayer)
            Next
            CadObj.Repaint(1)
        End If
    End Sub
    Private Function SetInitState(ByVal str As String) As Boolean
        Dim sql As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询fno出错") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Dim fnoTmp(ds.Tables(0).Rows.Count - 1) As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' Layer numbers are offset by paper. With CADpaperid 3 and a stored fno of 12, the
            ' drawing number is 3*100000+12 = 300012; Get_Visiable_fno uses the same encoding.
            fnoTmp(i) = CADpaperid * 100000 + CInt(ds.Tables(0).Rows(i)(0))
        Next
        CadObj.SetTool(ToolInfo.SelectObj, fnoTmp, True)
        CadObj.SetCursor(CursorType.SelectCursor) '设置光标类型
        CadObj.SetTipInfo(TipType.TypeText, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function
    ''' <summary>
    ''' Limits window selection to the layers in both collections. The array grows by one element
    ''' per entry; it stays Nothing if both are empty, but BtnSelect_Click only reaches here with a
    ''' non-empty edge list.
    ''' </summary>
    Private Function SetInitStateByChuangKou() As Boolean
        Dim fnotmp() As Integer = Nothing
        If Not zffnocol Is Nothing AndAlso zffnocol.Count <> 0 Then
            For i = 1 To zffnocol.Count
                If fnotmp Is Nothing Then
                    ReDim fnotmp(0)
                Else
                    ReDim Preserve fnotmp(fnotmp.Length)
                End If
                fnotmp(fnotmp.Length - 1) = zffnocol(i)
            Next
        End If
        If Not zlfnocol Is Nothing AndAlso zlfnocol.Count <> 0 Then
            For i = 1 To zlfnocol.Count
                If fnotmp Is Nothing Then
                    ReDim fnotmp(0)
                Else
                    ReDim Preserve fnotmp(fnotmp.Length)
                End If
                fnotmp(fnotmp.Length - 1) = zlfnocol(i)
            Next
        End If
        CadObj.SetTool(ToolInfo.SelectObj, fnotmp, True)
        CadObj.SetCursor(CursorType.SelectCursor)
        CadObj.SetTipInfo(TipType.TypeText, "请选择转化范围", "")
        CadObj.ClearSelected(True)
        Return True
    End Function
    Private Sub SetInitStateByPointChangle()
        ' Point mode passes no layer filter (Nothing) and uses the platform cursor instead of the
        ' select cursor.
        CadObj.SetTool(ToolInfo.PointObj, Nothing, True)
        CadObj.SetCursor(CursorType.PlatformCursor)
        CadObj.SetTipInfo(TipType.TypeText, "请左键点击要转化的独立基础", "")
        CadObj.ClearSelected(True)
    End Sub
    ''' <summary>
    ''' Returns an empty name when the query fails or the number has no row, which makes list text
    ''' such as ",12".
    ''' </summary>
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        Dim sql As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询实际图层信息不成功") = False Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Return ds.Tables(0).Rows(0)(0)
    End Function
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
    ''' Removes the selected row and, through its text key, the matching collection entry; with no
    ''' row selected it does nothing.
    ''' </summary>
    Private Sub ShangChu(ByVal list As ListBox, ByVal fnoCol As Collection)
        If list.SelectedIndex < 0 Then Exit Sub
        Dim str As String = list.Items(list.SelectedIndex)
        If fnoCol.Contains(str) Then fnoCol.Remove(str)
        list.Items.RemoveAt(list.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Empties the list from the top, removing the keyed collection entry for each row as it goes.
    ''' </summary>
    Private Sub ShangChuAll(ByVal list As ListBox, ByVal fnoCol As Collection)
        Do While 1
            If list.Items Is Nothing OrElse list.Items.Count = 0 Then
                Exit Do
            Else
                Dim str As String = list.Items(0)
                If fnoCol.Contains(str) Then fnoCol.Remove(str)
                list.Items.RemoveAt(0)
            End If
        Loop
    End Sub

#End Region
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
#Region "自动转化"
    '自动转化
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        ' Only the edge list is required. With an empty annotation list the conversion still runs,
        ' but GetZSign collects no texts.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("独立基础边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim marqueeFrm As New MarqueeProgressClass
        Try
            marqueeFrm.StartProgress("正在进行独立基础转化")
            ' Both ASCII and full-width commas become the ideographic comma before splitting, so
            ' "A,B，C" gives the three keys A, B and C.
            Dim keyString As String = TextBzKey.Text.Replace(",", "、").Replace("，", "、")
            keys = keyString.Split("、")
            beforeNameStr = Trim(TextNameBefore.Text)
            GetZL(False) '获取boundary的线
            GetZSign(False) '获取zbz里面包含钢筋信息的自定义图层
            '连接标注和线然后生成接合关系
            DlJChanglehs()
        Finally
            ' Runs even if gathering or conversion throws, so the progress display always ends.
            marqueeFrm.EndProgress()
        End Try
        ' changleDone is False when DlJChanglehs found no floor-plan paper, so the completion
        ' message is skipped after that method's own warning.
        If changleDone Then MsgBox("转化独立基础完成", MsgBoxStyle.Information, "转化完成")
        CadObj.PanelDraw.Focus()
    End Sub
    '窗口转化
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("独立基础边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        '设置当前状态
        SetInitStateByChuangKou()
        dljChangle.staType = 3
    End Sub
    ''' <summary>
    ''' Converts the current window selection. The selected fno/fid pairs are copied to
    ''' selectFno/selectFid, and GetZL(True)/GetZSign(True) keep only those that lie on listed
    ''' layers. Unlike BtnChange_Click, it shows no completion message.
    ''' </summary>
    Sub ChuanKouChangle()

        CadObj.GetSelectedObj()
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid
        Dim marqueeFrm As New MarqueeProgressClass
        Try
            marqueeFrm.StartProgress("正在进行独立基础转化")

            Dim keyString As String = TextBzKey.Text.Replace(",", "、").Replace("，", "、")
            keys = keyString.Split("、")
            beforeNameStr = Trim(TextNameBefore.Text)
            GetZL(True) '获取boundary的线
            GetZSign(True) '获取zbz里面包含钢筋信息的自定义图层
            '连接标注和线然后生成接合关系
            DlJChanglehs()
        Finally
            marqueeFrm.EndProgress()
        End Try
        CadObj.ClearSelected(True)
    End Sub
    Dim changleDone As Boolean = False
    ''' <summary>
    ''' Works in two stages. First, ComPoleClass pairs the collected texts and lines and fills
    ''' PoleCol and UnionCol. Then DLJChange builds foundations from them on the floor-plan paper,
    ''' using the height from TextHeight and the name prefix.
    ''' </summary>
    Private Sub DlJChanglehs()
        Dim paperid As Integer
        Dim layerfrom As Integer
        '获取该楼层的建筑平面图的paperid
        layerfrom = PaperClass.Getlayerfrom(CadObj.CurPaper) '获取当前层的层
        paperid = PaperClass.GetPaperId("建筑平面图", layerfrom)
        ' Reset before the paper check so that a missing floor plan reports failure to
        ' BtnChange_Click.
        changleDone = False
        If paperid = 0 Then
            MsgBox("该楼层的建筑平面图未设置", MsgBoxStyle.Information, "信息提示")
            Exit Sub
        End If
        changleDone = True
        Dim dljcLinkangles As ComPoleClass = New ComPoleClass
        Dim PoleCol As New Collection
        Dim UnionCol As New Collection


        dljcLinkangles.CadObj = CadObj
        dljcLinkangles.ReckonObj = ReckonObj
        dljcLinkangles.ProjectPath = ReckonObj.ProjectPath
        dljcLinkangles.paperid = paperid


        dljcLinkangles.SetCol(zbzcol, zlinecol, zbzLineCol)
        dljcLinkangles.Init()
        ' Receives the two new collections, which ChanglePole reads afterwards.
        dljcLinkangles.ComPole(PoleCol, UnionCol)
        Dim dljcChanglehs As DLJChange = New DLJChange
        dljcChanglehs.CadObj = CadObj
        dljcChanglehs.ReckonObj = ReckonObj
        dljcChanglehs.ProjectPath = ReckonObj.ProjectPath
        ' TextHeight_Leave keeps this box numeric by resetting non-numeric text to 1000 when the
        ' box loses focus.
        dljcChanglehs.hd = CInt(TextHeight.Text)
        dljcChanglehs.beforename = beforeNameStr
        dljcChanglehs.paperid = paperid
        dljcChanglehs.Init()
        ' NewStep is called before ChanglePole changes anything, as RightClickDelete also does
        ' before deleting; BtnCheXiao undoes through CadObj.UnDo.
        CadObj.NewStep()
        dljcChanglehs.ChanglePole(PoleCol, UnionCol, BtnIsNeedChangle.Checked)

        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
    End Sub
#End Region
#Region "点选转化"
    '点选转化
    Private Sub BtnPoint_Click(sender As Object, e As EventArgs) Handles BtnPoint.Click
        ' Point mode gathers all edge objects and keyword texts once, here. Each later
        ' PointChangle call reuses these collections until another conversion start gathers them
        ' again.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("独立基础边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If

        '设置当前状态
        Dim keyString As String = TextBzKey.Text.Replace(",", "、").Replace("，", "、")
        keys = keyString.Split("、")
        beforeNameStr = Trim(TextNameBefore.Text)
        GetZL(False) '获取boundary的线
        GetZSign(False) '获取zbz里面包含钢筋信息的自定义图层
        SetInitStateByPointChangle()
        dljChangle.staType = 2
    End Sub
    ''' <summary>
    ''' Same two stages as DlJChanglehs, but PointComPoleClass also receives the clicked point.
    ''' changleDone is not touched and no completion message is shown.
    ''' </summary>
    Sub PointChangle(ByVal pt As PointDouble)
        Dim paperid As Integer
        Dim layerfrom As Integer
        '获取该楼层的建筑平面图的paperid
        layerfrom = PaperClass.Getlayerfrom(CadObj.CurPaper) '获取当前层的层
        paperid = PaperClass.GetPaperId("建筑平面图", layerfrom)
        ' A missing floor-plan paper stops only this click; staType stays 2, so point mode remains
        ' active.
        If paperid = 0 Then
            MsgBox("该楼层的建筑平面图未设置", MsgBoxStyle.Information, "信息提示")
            Exit Sub
        End If
        Dim dljcLinkangles As PointComPoleClass = New PointComPoleClass
        Dim PoleCol As New Collection
        Dim UnionCol As New Collection

        dljcLinkangles.CadObj = CadObj
        dljcLinkangles.ReckonObj = ReckonObj
        dljcLinkangles.ProjectPath = ReckonObj.ProjectPath
        dljcLinkangles.paperid = paperid


        dljcLinkangles.SetColpt(zbzcol, zlinecol, zbzLineCol, pt)
        dljcLinkangles.Init()
        dljcLinkangles.PointComPole(PoleCol, UnionCol)
        Dim dljcChanglehs As DLJChange = New DLJChange
        dljcChanglehs.CadObj = CadObj
        dljcChanglehs.ReckonObj = ReckonObj
        dljcChanglehs.ProjectPath = ReckonObj.ProjectPath
        dljcChanglehs.hd = CInt(TextHeight.Text)
        dljcChanglehs.beforename = beforeNameStr
        dljcChanglehs.paperid = paperid
        dljcChanglehs.Init()
        CadObj.NewStep()
        dljcChanglehs.ChanglePole(PoleCol, UnionCol, BtnIsNeedChangle.Checked)

        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
    End Sub
#End Region
#Region "撤消和recover"
    Private Sub BtnCheXiao_Click(sender As Object, e As EventArgs) Handles BtnCheXiao.Click
        CadObj.UnDo()
    End Sub
    Private Sub BtnSheZhi_Click(sender As Object, e As EventArgs) Handles BtnSheZhi.Click
        If isSheZhi = True Then
            SplitZong.Panel2Collapsed = True
        Else
            SplitZong.Panel2Collapsed = False
        End If
        isSheZhi = Not isSheZhi
    End Sub
#End Region
#Region "删除"
    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        SetDeleteState()
    End Sub
    ''' <summary>
    ''' Delete mode restricts selection to the two converted-foundation layers of the current
    ''' floor's floor-plan paper.
    ''' </summary>
    Private Sub SetDeleteState()
        Dim paperid As Integer
        Dim layerfrom As Integer
        '获取该楼层的建筑平面图的paperid
        layerfrom = PaperClass.Getlayerfrom(CadObj.CurPaper) '获取当前层的层
        paperid = PaperClass.GetPaperId("建筑平面图", layerfrom)
        Dim fnotmp(1) As Integer
        fnotmp(0) = CadObj.GetRealFno(paperid, DJCTClass.CTCNO)
        fnotmp(1) = CadObj.GetRealFno(paperid, DJCTClass.CTFCNO)
        CadObj.SetTool(ToolInfo.SelectObj, fnotmp, True)
        CadObj.SetCursor(CursorType.SelectCursor)
        CadObj.SetTipInfo(TipType.TypeText, "选择独立基础", "")
        CadObj.ClearSelected(True)
        dljChangle.staType = 4
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Each selected object is removed from both foundation layers using the same fid, so one
    ''' foundation is expected to share its fid across the two layers. SelectFno and SelectFid are
    ''' read as parallel arrays.
    ''' </summary>
    Sub RightClickDelete()
        CadObj.GetSelectedObj()
        If CadObj.SelectFid Is Nothing = False Then
            CadObj.NewStep()
            For i = 0 To CadObj.SelectFid.Length - 1
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DJCTClass.CTCNO), CadObj.SelectFid(i))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), DJCTClass.CTFCNO), CadObj.SelectFid(i))
            Next
        End If
        CadObj.ClearSelected(True)
    End Sub
#End Region
#Region "标注和标识符"
    '获取标注
    Private Sub GetZSign(ByVal bn As Boolean)
        ' With bn False, every object on each annotation layer goes to IsAddInZbzcol; with bn
        ' True, only window-selected objects whose layer matches do.
        Dim fno As Integer
        Dim fid() As Integer = Nothing
        zbzcol.Clear()
        ComTextCol.Clear()
        textKeyCol.Clear()
        textCol.Clear()
        For j = 1 To zffnocol.Count
            fno = zffnocol(j)
            If bn = False Then
                CadObj.GetAllObjs(fno, fid)
                If Not fid Is Nothing AndAlso fid.Length <> 0 Then
                    For i = 0 To fid.Length - 1
                        IsAddInZbzcol(fno, fid(i))
                    Next
                End If
            Else
                If Not selectFno Is Nothing AndAlso selectFno.Length <> 0 Then
                    For i = 0 To selectFno.Length - 1
                        If selectFno(i) = fno Then
                            IsAddInZbzcol(fno, selectFid(i))
                        End If
                    Next
                End If
            End If
        Next
        ' When CheckComText is checked, ComTextClass combines texts from textKeyCol and textCol
        ' into ComTextCol before keyword filtering.
        If CheckComText.Checked Then
            '组合字体
            Dim ctclass As ComTextClass = New ComTextClass
            ctclass.init(textKeyCol, textCol)
            ctclass.ComText(ComTextCol)
        End If
        ' zbzcol keeps the filtered texts after the working collections are cleared below.
        SelectText()
        ComTextCol.Clear()
        textKeyCol.Clear()
        textCol.Clear()
    End Sub
    ''' <summary>
    ''' Walks a UnionBlock tree depth-first and adds each polyline segment to zbzLineCol. A polyline
    ''' of n points gives n-1 segments, so 4 points give 3 LineShape values; other block types add
    ''' nothing.
    ''' </summary>
    Private Sub GetUnionLine(ByVal obj As UnionBlock)
        For i = 1 To obj.data.Count
            If TypeOf obj.data(i) Is PolyLineBlock Then
                Dim tmp() As PointDouble = CType(obj.data(i), PolyLineBlock).ps
                For j = 0 To tmp.Length - 2
                    Dim pt As LineShape = Nothing
                    pt.Pt1 = tmp(j)
                    pt.pt2 = tmp(j + 1)
                    zbzLineCol.Add(pt)
                Next
            ElseIf TypeOf obj.data(i) Is UnionBlock Then
                GetUnionLine(obj.data(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each text is added at most once, at its first matching keyword, with beforeNameStr in front;
    ''' texts that match no keyword are dropped.
    ''' </summary>
    Private Sub SelectText()
        Dim comtext As ComText
        For i = 1 To ComTextCol.Count
            comtext = ComTextCol(i)
            For j = 0 To keys.Length - 1
                If comtext.str.Contains(keys(j)) Then
                    comtext.str = Trim(beforeNameStr) & comtext.str
                    zbzcol.Add(comtext)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds zlinecol from (fno, fid) records: all edge objects when bn is False, or only the
    ''' window-selected ones when bn is True. tmp is reset before each record so no field carries
    ''' over.
    ''' </summary>
    Private Sub GetZL(ByVal bn As Boolean)
        Dim fno As Integer
        Dim fid() As Integer = Nothing
        zlinecol.Clear()
        Dim tmp As gjfnofid
        For j = 1 To zlfnocol.Count
            fno = zlfnocol(j)
            If bn = False Then
                CadObj.GetAllObjs(fno, fid)
                If Not fid Is Nothing AndAlso fid.Length <> 0 Then
                    For i = 0 To fid.Length - 1
                        tmp = Nothing
                        tmp.fno = fno
                        tmp.fid = fid(i)
                        zlinecol.Add(tmp)
                    Next
                End If
            Else
                If Not selectFno Is Nothing AndAlso selectFno.Length <> 0 Then
                    For i = 0 To selectFno.Length - 1
                        If selectFno(i) = fno Then
                            tmp = Nothing
                            tmp.fno = fno
                            tmp.fid = selectFid(i)
                            zlinecol.Add(tmp)
                        End If
                    Next
                End If
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' For each listed layer whose name and file are found, stores layershow = 0 in
    ''' prj_layerCAD_set and hides that layer in the drawing.
    ''' </summary>
    Private Sub SetLayer() '设置那些不要显示的图层显示
        Dim sql As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        Dim layername As String = "", filename As String = "", fno As Integer
        For i = 1 To zffnocol.Count
            fno = LayerObjectClass.GetFNO(zffnocol(i))
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sql, True, "图层处理", CommandType.Text)
            Dim gjFnoLayer As GLayer = New GLayer
            CadObj.GetLayerInfo(zffnocol(i), gjFnoLayer)
            gjFnoLayer.Visiable = False
            CadObj.SetLayerInfo(zffnocol(i), gjFnoLayer)
        Next
        For i = 1 To zlfnocol.Count
            fno = LayerObjectClass.GetFNO(zlfnocol(i))

            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sql, True, "图层处理", CommandType.Text)
            Dim gjFnoLayer As GLayer = New GLayer
            CadObj.GetLayerInfo(zlfnocol(i), gjFnoLayer)
            gjFnoLayer.Visiable = False
            CadObj.SetLayerInfo(zlfnocol(i), gjFnoLayer)
        Next
    End Sub
    ''' <summary>
    ''' Unlike the one-argument overload, this one reports failure by returning False and leaves the
    ''' ByRef values unchanged.
    ''' </summary>
    Private Function GetlayerNameBYfno(ByVal fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        Dim sql As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(sql, ds, "查询实际图层信息不成功") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        layername = ds.Tables(0).Rows(0)(0)
        filename = ds.Tables(0).Rows(0)(1)
        Return True
    End Function
    '加载图层
    Private Sub Load_listzf()
        ' Rebuilds ListZF from rows saved with isbz=1 under save_gj_name. The text pairs the saved
        ' name with GetFNO of the saved number, the same format RightClickTiqu uses, while the
        ' collection keeps the saved number itself.
        Dim sql As String
        sql = "select * from CAD_Save_fno where gj_name=? and isbz=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(sql, ds, "查询保存CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim layername As String = ""
            Dim fno, realfno As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i).Item("fno")
                layername = ds.Tables(0).Rows(i).Item("name")
                realfno = LayerObjectClass.GetFNO(fno)
                Dim liststr = layername & "," & realfno
                If ListZF.Items.Contains(liststr) = False Then
                    ListZF.Items.Add(liststr)
                    zffnocol.Add(fno, liststr)
                End If
            Next
        End If
    End Sub
    Private Sub Load_listzl()
        Dim sql As String
        ' Same as Load_listzf, but for edge layers, reading rows with isline=1.
        sql = "select * from CAD_Save_fno where gj_name=? and isline=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(sql, ds, "查询保存CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            Dim layername As String = ""
            Dim fno, realfno As Integer
            For i = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i).Item("fno")
                layername = ds.Tables(0).Rows(i).Item("name")
                realfno = LayerObjectClass.GetFNO(fno)
                Dim liststr = layername & "," & realfno
                If ListZL.Items.Contains(liststr) = False Then
                    ListZL.Items.Add(liststr)
                    zlfnocol.Add(fno, liststr)
                End If
            Next
        End If
    End Sub
    '加载标识符
    Private Sub Load_bsf()
        ' Only the first saved keyword row is used.
        Dim sql As String
        sql = "select bsfStr from CAD_Save_bsf where gj_name=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(sql, ds, "cad标识符出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            TextBzKey.Text = ds.Tables(0).Rows(0)(0)
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    Private Sub TextHeight_Leave(sender As Object, e As EventArgs) Handles TextHeight.Leave
        ' Runs on focus loss, so the box holds a number by the time a conversion reads it with
        ' CInt.
        If Not IsNumeric(TextHeight.Text) Then
            MsgBox("输入的数据不是数字，设置为默认值", MsgBoxStyle.Information, "错误信息")
            TextHeight.Text = 1000
        End If
    End Sub
    '保存图层信息，记录搜集过的图层信息，方便下次再找
    Private Sub Set_Save_cad_fno()
        ' Replaces all saved rows for save_gj_name. Annotation layers are written with flags (1,0)
        ' and edge layers with (0,1), using consecutive ids starting from GetTableNextID. addFnos
        ' skips repeats within one list and is cleared between lists, so a layer in both lists
        ' gets two rows.
        Dim next_id As Integer
        Dim fno As Integer
        Dim layername As String
        ' This local index hides the form's index field inside this method.
        Dim index As Integer
        Dim addFnos As New Collection '增加过的

        DBOperationClass.Delete_CAD_Save_fno_bygjname(save_gj_name)
        next_id = DBOperationClass.GetTableNextID("CAD_Save_fno")
        For index = 1 To zffnocol.Count
            fno = zffnocol(index)
            Dim realfno As Integer = LayerObjectClass.GetFNO(fno)
            layername = GetlayerNameBYfno(realfno)
            If addFnos.Contains(fno) = True Then Continue For
            DBOperationClass.Insert_CAD_Save_fno(next_id, save_gj_name, fno, layername, 1, 0)
            addFnos.Add(fno, fno)
            next_id += 1
        Next
        addFnos.Clear()
        For index = 1 To zlfnocol.Count
            fno = zlfnocol(index)
            Dim realfno As Integer = LayerObjectClass.GetFNO(fno)
            layername = GetlayerNameBYfno(realfno)
            If addFnos.Contains(fno) = True Then Continue For
            DBOperationClass.Insert_CAD_Save_fno(next_id, save_gj_name, fno, layername, 0, 1)
            addFnos.Add(fno, fno)
            next_id += 1
        Next
    End Sub
    '保存标识符
    Private Sub Set_Save_bsf()

        ' Old keywords are deleted first, so an empty keyword box leaves nothing saved.
        Dim next_id As Integer
        Dim str As String
        DBOperationClass.Delete_CAD_Save_bsf(save_gj_name)
        str = TextBzKey.Text
        If str = Nothing Then Exit Sub
        If str.Length = 0 Then Exit Sub
        next_id = DBOperationClass.GetTableNextID("CAD_Save_bsf")
        DBOperationClass.Insert_CAD_Save_bsf(next_id, save_gj_name, str)
    End Sub
    '获取显示的cad图层
    Private Sub Get_Visiable_fno()
        ' If the query fails or returns no rows, the set stays empty and callers then show or hide
        ' nothing through it.
        Dim tmp As Integer
        visiableFno.Clear()
        Dim sql As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b  where a.fileName=b.filename and a.layername=b.layername and a.layershow=1"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "查询显示的CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To ds.Tables(0).Rows.Count - 1
                tmp = ds.Tables(0).Rows(i)(0)
                visiableFno.Add(tmp + 100000 * CADpaperid)
            Next
        End If
    End Sub

    '设置
    Private Sub Set_fno_visiable(ByVal col As Collection, ByVal bn As Boolean)
        ' Reads, changes and writes back each layer's GLayer, using a fresh GLayer per layer so no
        ' settings carry over between layers.
        If col Is Nothing = False Then
            If col.Count = 0 Then Exit Sub
            Dim gjFnoLayer As GLayer
            For i = 1 To col.Count
                gjFnoLayer = New GLayer
                CadObj.GetLayerInfo(col(i), gjFnoLayer)
                gjFnoLayer.Visiable = bn
                CadObj.SetLayerInfo(col(i), gjFnoLayer)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Restores the layers shown at the last Get_Visiable_fno, saves both layer lists and the
    ''' keywords, then resets dljChangle; closedBn limits this to one run.
    ''' </summary>
    Private Sub DLJForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If closedBn = False Then
            closedBn = True
            Set_fno_visiable(visiableFno, True)
            visiableFno.Clear()
            CadObj.Repaint(1)
            Set_Save_cad_fno() '保存图层信息
            Set_Save_bsf() '保存标识符
            dljChangle.ResetState()
        End If
    End Sub
End Class
