' Drives the beam conversion dialog. The user first registers which CAD layers hold beam labels
' and which hold beam edge lines. Conversion then runs on the whole floor, on a window selection,
' or after a point-pick state is set. The registered layers sit in two collections whose keys
' mirror the list-box text. staType on the shared girderChangle object records the active
' interactive state: 1 for layer picking, 2 for point, 3 for window, 4 for delete. Every
' conversion runs GetCaptions, ColClear, GetZL, a label pass (GetZSign or GetZSignByChuangKou),
' then GirderChangleHs, and the layer choices round-trip through the CAD_Save_fno table on load
' and on close.
Imports Func
Imports CPT3D
Imports CadLib
Imports CADImport
Imports System.Text.RegularExpressions

''' <summary>
''' Fields hold all state shared between button handlers and the public pick handlers. Init must
''' supply the CAD core, the formula object and the state object before any button, pick or close
''' handler runs, because those handlers all dereference them.
''' </summary>
Public Class GirderChangleForm
    '全局变量定义
    Private CadObj As CadCore
    Private ReckonObj As ReckonFormClass      '计算公式类
    ''' <summary>
    ''' Shared state object: Tiqu, BtnPointChangle, BtnSelect and SetDeleteState set its staType to
    ''' 1, 2, 3 and 4, and the close handler calls ResetState on it. GirderChangleHs declares a
    ''' local of the same name, so inside that method the name means the local instead.
    ''' </summary>
    Private girderChangle As GirderConverClass      '梁转化类
    '控件变量
    Dim index As Integer = 0              '标志位梁标注图层和边线图层
    ''' <summary>
    ''' Layer code passed with the column-grid paper id to CadObj.GetRealFno in GirderChangleHs;
    ''' QCNO plays the same part for the building-plan paper.
    ''' </summary>
    Public ZCNO As Integer = 101            '柱截面
    Public QCNO As Integer = 201             '墙
    ''' <summary>
    ''' Registered label layers. Each item is the stored fno, and its key is the exact ListZF text
    ''' "layername,realfno", so deleting by the selected list text removes the matching item.
    ''' </summary>
    Dim zffnocol As New Collection
    ''' <summary>
    ''' Registered edge layers, kept in step with ListZL under the same "layername,realfno" key
    ''' scheme.
    ''' </summary>
    Dim zlfnocol As New Collection
    ''' <summary>
    ''' Layers clicked during layer picking, keyed by their fno so a repeated click adds nothing;
    ''' Tiqu empties it at the start of every pick session.
    ''' </summary>
    Dim pub_fnos As New Collection

#Region "梁变量定义"
    ''' <summary>
    ''' Filled from the window selection in ChuanKouChangle. Index j of this array and of selectFid
    ''' together describe one selected entity, and only entries whose fno is a registered layer are
    ''' analysed.
    ''' </summary>
    Dim selectFno() As Integer = Nothing        '窗选转化的框选的范围内的图层之前的选择面的fno数组
    Dim selectFid() As Integer = Nothing        '窗选转化的框选的范围内的图层之前的选择的fid数组    
    Dim LbzLineCol As New Collection                 '保存框架梁边线的集合
    Dim LbzArcCol As New Collection                  '保存框架梁弧线的集合
    Dim lbzTextCol As New Collection                     '保存框架梁标注的集合（包括梁名称，宽高，混凝土强度等级）
    Dim LbzNameCol As New Collection                 '保存框架梁标注只有名称，没有尺寸的集合
    ''' <summary>
    ''' Size-only labels without a name. LbzSelectSize pairs each one with at most one nearby
    ''' name-only label and removes it once used.
    ''' </summary>
    Dim CUbzcol As New Collection                          '保存框架梁的没有名称的集合
    ''' <summary>
    ''' Each element is itself a Collection. Its first member serves as the representative that
    ''' GraphicsAdd compares new lines (by angle) or new arcs (by center) against.
    ''' </summary>
    Dim lines As New Collection                               '把直线按方位角相同的放到一个集合中
    Dim arcs As New Collection                                '把弧线按中心在一个极小范围内的放到一个集合中
    '正则表达式
    Dim regex As New Regex("^\d+(×|X|x|\*)\d+$")
    ''' <summary>
    ''' Text that contains l or L, then a parenthesised word such as "(3)" or "(2A)", then only
    ''' spaces or one size, e.g. "KL1(3) 300×600".
    ''' </summary>
    Dim regex1 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|X|x|\*)\d+))$")
    ''' <summary>
    ''' Like regex1 but ending at the closing parenthesis, e.g. "KL1(3)", so the label carries a
    ''' name and count without a size.
    ''' </summary>
    Dim regex3 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)+$")
    ''' <summary>
    ''' Any text containing l or L; NameIsTrue tests it last, as the name-only fallback.
    ''' </summary>
    Dim regex4 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)$")
    ''' <summary>
    ''' Name containing l or L, then at least one whitespace and optionally a size, e.g. "L1
    ''' 250×500", with no parenthesised count.
    ''' </summary>
    Dim regex5 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\s+(\s*|(\s*\d+(×|X|x|\*)\d+))$")
    ''' <summary>
    ''' Like regex1, but the size has a second height after a slash, e.g. "KL2(2) 300×700/500".
    ''' </summary>
    Dim regex6 As New Regex("^((\S|\s)*)(l|L)((\S|\s)*)\(\w+\)(\s*|(\s*\d+(×|x|X|\*)\d+/\d+))$")
    ''' <summary>
    ''' Size-only text with two heights, e.g. "300×700/500".
    ''' </summary>
    Dim regex7 As New Regex("^\d+(×|X|x|\*)\d+/\d+$")

#End Region

#Region "梁转化参数类"

    ''' <summary>
    ''' Handed to ComTextClass.init before text combining; ColClear empties both, and
    ''' GetZSignByChuangKou also empties them between its two passes.
    ''' </summary>
    Dim textCol As New Collection
    Dim textKeyCol As New Collection
    ''' <summary>
    ''' gj_name value under which this form's layer choices are read from and written to
    ''' CAD_Save_fno.
    ''' </summary>
    Dim save_gj_name As String = "梁"
    ''' <summary>
    ''' Layer numbers shown on the current floor, rebuilt by Get_Visiable_fno in the same
    ''' paper-offset form as SetInitState, and shown again when the form closes.
    ''' </summary>
    Dim visiableFno As New Collection

#End Region

    ''' <summary>
    ''' Must run before the form is used; the three references are stored as given and shared with
    ''' every later handler.
    ''' </summary>
    Public Sub Init(ByVal cad As CadCore, ByVal Reckon As ReckonFormClass, ByVal girderClass As GirderConverClass)
        CadObj = cad
        ReckonObj = Reckon
        girderChangle = girderClass
    End Sub
    ''' <summary>
    ''' Toggle for the settings panel. It starts True, so the single call during Load collapses the
    ''' panel and flips it to False.
    ''' </summary>
    Dim isSheZhi As Boolean = True
    ''' <summary>
    ''' Collapses the settings panel first, then fills both layer lists from the saved rows.
    ''' </summary>
    Private Sub GirderChangleForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnSheZhi_Click(Nothing, Nothing)
        Load_listzf()
        Load_listzl()
    End Sub
    ''' <summary>
    ''' 根据数据库数据将标注CAD图层显示在界面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzf()
        Dim fno As Integer
        Dim name As String
        Dim realfno As Integer
        ' Only rows for this form's gj_name flagged isbz=1 become label layers; Load_listzl reads
        ' the isline=1 rows the same way.
        Dim SQLSelect As String = "select * from CAD_Save_fno where gj_name=? and isbz=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name)
        Dim ds As DataSet = Nothing
        ' On a failed query both the list and zffnocol stay as they were.
        If g_db.QueryInterfacePara(SQLSelect, ds, "查询保存CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            name = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i)("fno")
                name = ds.Tables(0).Rows(i)("name")
                ' The list shows the real layer number from LayerObjectClass.GetFNO, while the
                ' stored fno becomes the collection value; a row named A with real number 12 gives
                ' the key "A,12".
                realfno = LayerObjectClass.GetFNO(fno)
                Dim tempStr As String = name & "," & realfno
                ' Checking the list first also keeps Collection.Add from throwing on a duplicate
                ' key when two saved rows produce the same text.
                If ListZF.Items.Contains(tempStr) = False Then
                    ListZF.Items.Add(tempStr)
                    zffnocol.Add(fno, tempStr)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 根据数据库数据将边线CAD图层显示在界面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzl()
        Dim fno As Integer
        Dim name As String
        Dim realfno As Integer
        ' Edge-layer counterpart of Load_listzf: same key format, isline=1 rows, results into
        ' ListZL and zlfnocol.
        Dim SQLSelect As String = "select * from CAD_Save_fno where gj_name=? and isline=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name)
        Dim ds As DataSet = Nothing
        If g_db.QueryInterfacePara(SQLSelect, ds, "查询保存CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            name = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                fno = ds.Tables(0).Rows(i)("fno")
                name = ds.Tables(0).Rows(i)("name")
                realfno = LayerObjectClass.GetFNO(fno)
                Dim tempStr As String = name & "," & realfno
                If ListZL.Items.Contains(tempStr) = False Then
                    ListZL.Items.Add(tempStr)
                    zlfnocol.Add(fno, tempStr)
                End If
            Next
        End If
    End Sub
    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        ' Label mode; Tiqu and the later RightClickTiqu both read this flag.
        index = 0
        Tiqu(ListZF, zffnocol)
    End Sub
    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        ' Edge mode; RightClickTiqu will then add picks to ListZL and zlfnocol.
        index = 1
        Tiqu(ListZL, zlfnocol)
    End Sub
    ''' <summary>
    ''' 梁获取标注图层和边线图层的标注
    ''' </summary>
    ''' <param name="list">梁图层的列表</param>
    ''' <param name="fnoCol">梁图层列的集合</param>
    ''' <remarks></remarks>
    Private Sub Tiqu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Starts a fresh pick session: the picked set is cleared and every layer that the floor's
        ' settings mark as shown is made visible again.
        pub_fnos.Clear()
        Get_Visiable_fno()
        ' The integer 1 converts to True for the Boolean parameter.
        Set_fno_visiable(visiableFno, 1)
        ' When SetInitState finds no shown layers or its query fails, the method stops here,
        ' before any layer is hidden and before staType changes.
        If index = 0 Then
            '梁标注获取
            If SetInitState("请提取梁标注的图层") = False Then Exit Sub
        Else
            '梁边线获取
            If SetInitState("请提取梁边线的图层") = False Then Exit Sub
        End If
        Dim fno As Integer
        Dim layer As New GLayer
        ' Layers already registered for this mode are hidden so they cannot be picked a second
        ' time; fnoCol(i) yields the stored fno value, not the key.
        For i As Integer = 1 To fnoCol.Count
            fno = fnoCol(i)
            CadObj.GetLayerInfo(fnoCol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(fnoCol(i), layer)
        Next
        ' Puts the shared state into layer picking, the state in which LeftClickTiqu and
        ' RightClickTiqu do their work.
        girderChangle.staType = 1
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' 左键选择的构件进行标注提取
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LeftClickTiqu()
        ' Each selected layer is added once to pub_fnos and hidden, and the view is repainted only
        ' when something was selected.
        CadObj.GetSelectedObj()
        If CadObj.SelectFno IsNot Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            Dim layer As GLayer = New GLayer
            For i As Integer = 0 To CadObj.SelectFno.Length - 1
                If pub_fnos.Contains(CadObj.SelectFno(i)) = False Then pub_fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                CadObj.GetLayerInfo(CadObj.SelectFno(i), layer)
                layer.Visiable = False
                CadObj.SetLayerInfo(CadObj.SelectFno(i), layer)
            Next
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' 右键选择的构件取消标注提取
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RightClickTiqu()
        ' Ends a pick session. The distinct layers in the current selection are registered to the
        ' list chosen by index, then visibility is reset so that only registered label and edge
        ' layers remain shown.
        CadObj.GetSelectedObj()
        Dim realFno As Integer
        Dim fnos As New Collection
        If CadObj.SelectFno IsNot Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            For i As Integer = 0 To CadObj.SelectFno.Length - 1
                ' Selecting several entities on one layer yields one entry, because the fno serves
                ' as the collection key.
                If fnos.Contains(CadObj.SelectFno(i)) = False Then
                    fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                End If
            Next
        End If
        Dim layername As String = ""
        Dim key As String
        For j As Integer = 1 To fnos.Count
            ' Builds the same "layername,realfno" key as Load_listzf, so a layer already in the
            ' list is not added again.
            realFno = LayerObjectClass.GetFNO(fnos(j))
            layername = GetlayerNameBYfno(realFno)
            key = layername & "," & realFno
            If index = 0 Then
                If ListZF.Items.Contains(key) = False Then
                    ListZF.Items.Add(key)
                    zffnocol.Add(fnos(j), key)
                End If
            Else
                If ListZL.Items.Contains(key) = False Then
                    ListZL.Items.Add(key)
                    zlfnocol.Add(fnos(j), key)
                End If
            End If
        Next
        ' Every shown layer is hidden first (0 converts to False); the two loops below then
        ' re-show only the registered layers of both kinds, whatever index is.
        Get_Visiable_fno()
        Set_fno_visiable(visiableFno, 0)
        Dim layer As GLayer
        layer = New GLayer
        For j As Integer = 1 To zffnocol.Count
            realFno = zffnocol(j)
            CadObj.GetLayerInfo(realFno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(realFno, layer)
        Next
        For j As Integer = 1 To zlfnocol.Count
            realFno = zlfnocol(j)
            CadObj.GetLayerInfo(realFno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(realFno, layer)
        Next
        CadObj.Repaint(1)
    End Sub

    Private Sub BtnDelZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZF.Click
        ShangChu(ListZF, zffnocol)
    End Sub

    Private Sub BtnDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelLine.Click
        ShangChu(ListZL, zlfnocol)
    End Sub

    Private Sub BtnDelZfAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZfAll.Click
        ShangChuAll(ListZF, zffnocol)
    End Sub

    Private Sub BtnDelZlAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZlAll.Click
        ShangChuAll(ListZL, zlfnocol)
    End Sub
    ''' <summary>
    ''' 删除梁图层(单个)
    ''' </summary>
    ''' <param name="list">梁图层的列表</param>
    ''' <param name="fnoCol">梁图层列的集合</param>
    ''' <remarks></remarks>
    Private Sub ShangChu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Nothing happens without a selection. The collection item is removed by its key before
        ' the list row goes, so the two stay aligned.
        If list.SelectedIndex < 0 Then Exit Sub
        Dim key As String = CType(list.Items(list.SelectedIndex), String)
        If fnoCol.Contains(key) Then
            fnoCol.Remove(key)
        End If
        list.Items.RemoveAt(list.SelectedIndex)
    End Sub
    ''' <summary>
    ''' 删除梁图层(全部)
    ''' </summary>
    ''' <param name="list">梁图层的列表</param>
    ''' <param name="fnoCol">梁图层列的集合</param>
    ''' <remarks></remarks>
    Private Sub ShangChuAll(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Removes row 0 until the list is empty, taking each row's key out of fnoCol; keys with no
        ' matching row are not touched.
        Do While True
            If list.Items Is Nothing OrElse list.Items.Count = 0 Then Exit Do
            Dim key As String = CType(list.Items(0), String)
            If fnoCol.Contains(key) Then
                fnoCol.Remove(key)
            End If
            list.Items.RemoveAt(0)
        Loop
    End Sub
    ''' <summary>
    ''' 初始化梁界面
    ''' </summary>
    ''' <param name="str">文字提示</param>
    Private Function SetInitState(ByVal str As String) As Boolean
        ' Shown layers come from the per-file layer settings joined with the layer table. Only
        ' their fno column is read.
        Dim SQLSelect As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1 "
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(SQLSelect, ds, "查询fno出错") = False Then Return False
        ' No shown layer means nothing can be picked, so the caller stops.
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Dim fnos(ds.Tables(0).Rows.Count - 1) As Integer
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Converts a per-paper layer number into the drawing-wide number used by CadObj, e.g.
            ' paper 3 and fno 17 give 300017; Get_Visiable_fno uses the same formula.
            fnos(i) = CADpaperid * 100000 + ds.Tables(0).Rows(i)(0)
        Next
        ' Makes these layers selectable, sets the pick cursor, shows the prompt and drops any
        ' previous selection.
        CadObj.SetTool(0, fnos, True)
        CadObj.SetCursor(2)
        CadObj.SetTipInfo(4, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function
    Private Function SetInitStateByChuangKou() As Boolean
        ' Collects label layers first, then edge layers, into one array that becomes the
        ' selectable set for the window pick.
        Dim fnos() As Integer = Nothing
        If zffnocol Is Nothing = False AndAlso zffnocol.Count <> 0 Then
            For i As Integer = 1 To zffnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ' Grows the array by one: ReDim Preserve with the old length as the new upper
                    ' bound turns length 2 into length 3, keeping the existing values.
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = zffnocol(i)
            Next
        End If
        If zlfnocol Is Nothing = False AndAlso zlfnocol.Count <> 0 Then
            For i As Integer = 1 To zlfnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = zlfnocol(i)
            Next
        End If
        ' If both collections are empty, fnos stays Nothing; BtnSelect only gets here when edge
        ' layers exist.
        CadObj.SetTool(0, fnos, True)
        CadObj.SetCursor(2)
        CadObj.SetTipInfo(4, "请选择转化范围", "")
        CadObj.ClearSelected(True)
        Return True
    End Function
    Private Sub SetInitStateByPointChangle()
        ' Builds the same label-then-edge array as SetInitStateByChuangKou, changing only the
        ' prompt shown for the point pick.
        Dim fnos() As Integer = Nothing
        If zffnocol Is Nothing = False AndAlso zffnocol.Count <> 0 Then
            For i As Integer = 1 To zffnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = zffnocol(i)
            Next
        End If
        If zlfnocol Is Nothing = False AndAlso zlfnocol.Count <> 0 Then
            For i As Integer = 1 To zlfnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = zlfnocol(i)
            Next
        End If
        CadObj.SetTool(0, fnos, True)
        CadObj.SetCursor(2)
        CadObj.SetTipInfo(4, "请左键点击要转化的梁边线", "")
        CadObj.ClearSelected(True)
    End Sub
    ''' <summary>
    ''' 根据fno获取图层名字
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        ' Returns an empty string when the query fails or the fno has no row, so the caller's key
        ' then starts with the comma.
        Dim SQLQuery As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If g_db.QueryInterfacePara(SQLQuery, ds, "查询实际图层信息不成功") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Return CType(ds.Tables(0).Rows(0)(0), String)
    End Function

    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        ' Both the list and the collection must be non-empty, since window conversion reads edge
        ' entities only through zlfnocol.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        SetInitStateByChuangKou()
        ' Enters the window state, in which ChuanKouChangle converts what the window selected.
        girderChangle.staType = 3
    End Sub

    Public Sub ChuanKouChangle()
        CadObj.GetSelectedObj()
        ' The selection is copied into fields before any parsing, because GetZL and
        ' GetZSignByChuangKou read these arrays rather than calling CadObj again.
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid
        Dim porc As MarqueeProgressClass = New MarqueeProgressClass
        Try

            porc.StartProgress("正在进行梁转化")
            '得到标注的文字填到框架梁/连梁/次梁/独立梁 种
            GetCaptions(TextKL.Text, TextDL.Text, TextLL.Text, TextCL.Text, KJLs, dlls, lls, cls)
            ' ColClear empties the line, text, name, size and grouping collections but leaves
            ' LbzArcCol as it is.
            ColClear()

            ' True restricts edge collection to the selected entities on registered edge layers.
            GetZL(True)
            GetZSignByChuangKou()
            GirderChangleHs()
        Finally
            ' Ending the progress bar in Finally keeps it from staying open when parsing or
            ' conversion throws.
            porc.EndProgress()
        End Try
    End Sub
    Private Sub BtnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSure.Click
        ' Same guard as BtnSelect; without edge layers GetZL would collect nothing.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim porc As MarqueeProgressClass = New MarqueeProgressClass
        Try

            porc.StartProgress("正在进行梁转化")
            '得到标注的文字填到框架梁/连梁/次梁/独立梁 种，再判断名称是否在正确，添加到文字集合中，根据匹配度选择最大的添加到lbzTextCol中，并将名字添加到LbzNameCol中
            GetCaptions(TextKL.Text, TextDL.Text, TextLL.Text, TextCL.Text, KJLs, dlls, lls, cls)
            ColClear()
            ' False means every entity on every registered edge layer is grouped, not just a
            ' selection.
            GetZL(False)
            ' Parses every label entity on every registered label layer.
            GetZSign(False)
            GirderChangleHs()
        Finally
            porc.EndProgress()
        End Try

        ' changleDone is False only when GirderChangleHs found no structural plan for the floor,
        ' and that case has already shown its own message.
        If changleDone Then MsgBox("转化梁完成", MsgBoxStyle.Information, "转化完成")
        CadObj.PanelDraw.Focus()
    End Sub
    Private Sub BtnPointChangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPointChangle.Click
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("梁边线图层没提取", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' Collects edges and labels for the whole floor before the point state starts, then makes
        ' the registered layers pickable.
        ColClear()
        GetZL(False)
        GetZSign(False)
        SetInitStateByPointChangle()
        girderChangle.staType = 2
    End Sub

    ''' <summary>
    ''' Each call rebuilds the working collections from all entities on the registered layers and
    ''' runs the full conversion, the same work as BtnSure.
    ''' </summary>
    Public Sub PointChangle(ByVal fno As Integer, ByVal fid As Integer)

        Dim porc As MarqueeProgressClass = New MarqueeProgressClass
        Try

            porc.StartProgress("正在进行柱转化")
            '得到标注的文字填到框架梁/连梁/次梁/独立梁 种
            GetCaptions(TextKL.Text, TextDL.Text, TextLL.Text, TextCL.Text, KJLs, dlls, lls, cls)
            ColClear()
            GetZL(False)
            GetZSign(False)
            GirderChangleHs()
        Finally
            porc.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Set by GirderChangleHs and read by BtnSure to decide whether to announce completion.
    ''' </summary>
    Dim changleDone As Boolean = False
    ''' <summary>
    ''' Hands the collected edges and labels to ComGirderClass for matching, then to
    ''' GirderChangleClass1, which writes beams onto the floor's structural plan paper.
    ''' </summary>
    Private Sub GirderChangleHs()
        Dim ComGirder As ComGirderClass
        Dim girderChangle As GirderChangleClass1
        ' Derives the floor from the current paper; the other papers are then looked up on that
        ' floor by their type names.
        Dim ssx As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim jgid As Integer = PaperClass.GetPaperId("结构平面图", ssx)
        changleDone = False
        ' A paper id of 0 means the floor has no structural plan, so nothing is written and
        ' changleDone stays False.
        If jgid = 0 Then
            MsgBox("该楼层的结构平面图未设置", MsgBoxStyle.Information, "信息提示")
            Exit Sub
        End If
        changleDone = True
        Dim zqFno, jzFno As Integer
        Dim zqFnos() As Integer = Nothing
        ' Builds the obstruction layer list from at most two entries, the column layer of the
        ' column-grid paper and the wall layer of the building-plan paper. A missing paper simply
        ' leaves its entry out, e.g. only a building plan gives a one-element array.
        zqFno = PaperClass.GetPaperId("柱网平面图", ssx)
        If zqFno <> 0 Then
            ReDim zqFnos(0)
            zqFnos(0) = CadObj.GetRealFno(zqFno, ZCNO)
        End If
        jzFno = PaperClass.GetPaperId("建筑平面图", ssx)
        If jzFno <> 0 Then
            If zqFnos Is Nothing Then
                ReDim zqFnos(0)
            Else
                ' Appends the wall layer after the column layer when the column layer is present.
                ReDim Preserve zqFnos(zqFnos.Length)
            End If
            zqFnos(zqFnos.Length - 1) = CadObj.GetRealFno(jzFno, QCNO)
        End If
        ComGirder = New ComGirderClass
        ComGirder.zqFnos = zqFnos
        ' The text box value is passed as typed; its Leave handler has already replaced
        ' non-numeric input with 1000.
        ComGirder.size = TextBoxMaxLen.Text
        ComGirder.iszqCheck = CheckByQZ.Checked
        ' Passes every working collection, including LbzArcCol, which ColClear never empties.
        ComGirder.SetCol(LbzLineCol, LbzArcCol, lbzTextCol, LbzNameCol, CUbzcol, lines, arcs, CadObj, "次梁")
        Dim col1, col2 As Collection
        col1 = New Collection
        col2 = New Collection

        Dim col3 As New Collection
        Dim col4 As New Collection

        ' ComGirder fills the four empty collections; they are then passed unchanged, in the same
        ' order, to ChangleGirder.
        ComGirder.ComGirder(col1, col2, col3, col4)

        ' This assignment goes to the local GirderChangleClass1, not to the shared state field.
        girderChangle = New GirderChangleClass1
        girderChangle.CadObj = CadObj
        girderChangle.ReckonObj = ReckonObj
        girderChangle.ProjectPath = ReckonObj.ProjectPath
        girderChangle.size = TextBoxMaxLen.Text
        girderChangle.paperid = jgid
        girderChangle.Init()
        ' Starts a new CAD step before any beam is written; RightClickDelete likewise opens a step
        ' before deleting.
        CadObj.NewStep()
        girderChangle.ChangleGirder(col1, col2, col3, col4, CheckIsNoSize.Checked)

        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Empties every working collection except LbzArcCol. The id counters are not reset here.
    ''' </summary>
    Private Sub ColClear()
        LbzLineCol.Clear()
        lbzTextCol.Clear()
        LbzNameCol.Clear()
        textCol.Clear()
        textKeyCol.Clear()
        CUbzcol.Clear()
        lines.Clear()
        arcs.Clear()
    End Sub

#Region "提取梁图层中CAD需要获取的实体的信息"

    ''' <summary>
    ''' Resets the id counters that GraphicsLbZAdd, NameIsTrue and GraphicsAdd increment when
    ''' numbering shapes and labels.
    ''' </summary>
    Private Sub SetID()
        lbzLineId = 0
        lbzArcid = 0
        lbzTextId = 0

        leLineId = 0
        leArcId = 0
    End Sub

    ''' <summary>
    ''' True parses only the selected entities on label layers, using selectFno and selectFid. False
    ''' parses every entity on those layers.
    ''' </summary>
    Private Sub GetZSign(ByVal bn As Boolean)
        Dim beamfno As Integer  '标注图层的图层等于这个fno的都是梁标注
        Dim fids() As Integer = Nothing
        '提取文字
        For i As Integer = 1 To zffnocol.Count
            beamfno = zffnocol(i)
            If bn = False Then
                CadObj.GetAllObjs(beamfno, fids)
                If fids Is Nothing = False AndAlso fids.Length <> 0 Then
                    For j As Integer = 0 To fids.Length - 1
                        LbzAnalysis(beamfno, fids(j))
                    Next

                End If
            Else
                If selectFno Is Nothing = False AndAlso selectFno.Length <> 0 Then
                    For j As Integer = 0 To selectFno.Length - 1
                        If selectFno(j) = beamfno Then
                            LbzAnalysis(beamfno, selectFid(j))
                        End If
                    Next
                End If
            End If

        Next
        ' Text combining runs only when the check box is ticked; each combined text is then
        ' classified by NameIsTrue.
        If CheckComText.Checked = True Then
            Dim ctextcol1 As New Collection
            Dim ctext As New ComTextClass
            ctext.init(textKeyCol, textCol)
            ctext.ComText(ctextcol1)

            For i As Integer = 1 To ctextcol1.Count
                Dim ctetObj As ComText = ctextcol1(i)
                NameIsTrue(ctetObj)
            Next
        End If
        ' Nearby size labels are tried first. Only the name-only labels left over then take sizes
        ' from same-named labels or the component library.
        LbzSelectSize()

        LbzOnlyNameGetWidth()
    End Sub

    ''' <summary>
    ''' Runs two passes. The first parses every label on the label layers and puts labels that have
    ''' both a name and a size into col. The second parses only the window selection. Name-only
    ''' labels inside the window can therefore take sizes from same-named labels anywhere on the
    ''' floor.
    ''' </summary>
    Private Sub GetZSignByChuangKou()
        Dim beamfno As Integer  '标注图层的图层等于这个fno的都是梁标注
        Dim fids() As Integer = Nothing
        ' Filled by LbzAnalysisbyChuangKou and NameIsTruebyChuangKou during the whole-layer pass,
        ' and used only as the size source at the end.
        Dim col As New Collection       '记录找到文字不在规范的
        '梁标注
        For i As Integer = 1 To zffnocol.Count
            beamfno = zffnocol(i)
            CadObj.GetAllObjs(beamfno, fids)
            If fids Is Nothing = False AndAlso fids.Length <> 0 Then
                For j As Integer = 0 To fids.Length - 1
                    LbzAnalysisbyChuangKou(beamfno, fids(j), col)
                Next
            End If
        Next
        '梁名称组合
        If CheckComText.Checked = True Then
            Dim ctextcol1 As New Collection
            Dim ctext As New ComTextClass
            ctext.init(textKeyCol, textCol)
            ctext.ComText(ctextcol1)

            For i As Integer = 1 To ctextcol1.Count
                Dim ctetObj As ComText = ctextcol1(i)
                NameIsTruebyChuangKou(ctetObj, col)
            Next
        End If
        ' Emptied so the second ComTextClass pass starts from empty collections and is not given
        ' the whole-layer entries.
        textKeyCol.Clear()
        textCol.Clear()
        '梁标注排除学校标注规范不一样的
        For i As Integer = 1 To zffnocol.Count
            beamfno = zffnocol(i)
            '判断梁名称是否正确，添加到梁对象中
            If selectFno Is Nothing = False AndAlso selectFno.Length <> 0 Then
                For j As Integer = 0 To selectFno.Length - 1
                    If selectFno(j) = beamfno Then
                        LbzAnalysis(beamfno, selectFid(j))
                    End If
                Next
            End If
        Next
        '梁名称组合
        If CheckComText.Checked = True Then
            Dim ctextcol1 As New Collection
            Dim ctext As New ComTextClass
            ctext.init(textKeyCol, textCol)
            ctext.ComText(ctextcol1)

            For i As Integer = 1 To ctextcol1.Count
                Dim ctetObj As ComText = ctextcol1(i)
                NameIsTrue(ctetObj)
            Next
        End If
        LbzSelectSize()

        ' Uses col instead of lbzTextCol as the source of same-named sizes.
        LbzOnlyNameGetWidthByChuangKou(col)
    End Sub
    ''' <summary>
    ''' Same as GetZSign(False) but skips the one entity given by fno and fid.
    ''' </summary>
    Private Sub GetZSignByPoint(ByVal fno As Integer, ByVal fid As Integer)
        Dim beamfno As Integer  '标注图层的图层等于这个fno的都是梁标注
        Dim fids() As Integer = Nothing
        '提取文字
        For i As Integer = 1 To zffnocol.Count
            beamfno = zffnocol(i)
            CadObj.GetAllObjs(beamfno, fids)
            If fids Is Nothing = False AndAlso fids.Length <> 0 Then
                For j As Integer = 0 To fids.Length - 1
                    If beamfno = fno And fids(j) = fid Then
                        Continue For
                    End If
                    LbzAnalysis(beamfno, fids(j))
                Next
            End If
        Next
        If CheckComText.Checked = True Then
            Dim ctextcol1 As New Collection
            Dim ctext As New ComTextClass
            ctext.init(textKeyCol, textCol)
            ctext.ComText(ctextcol1)

            For i As Integer = 1 To ctextcol1.Count
                Dim ctetObj As ComText = ctextcol1(i)
                NameIsTrue(ctetObj)
            Next
        End If
        LbzSelectSize()

        LbzOnlyNameGetWidth()
    End Sub

    ''' <summary>
    ''' Running ids for label lines, arcs and parsed labels; they keep counting across conversions
    ''' until SetID resets them.
    ''' </summary>
    Private lbzLineId, lbzArcid, lbzTextId As Integer
    ''' <summary>
    ''' Running ids for edge lines and arcs assigned by GraphicsAdd.
    ''' </summary>
    Private leLineId, leArcId As Integer
    ''' <summary>
    ''' 添加实体(不同类型的实体添加到不同的列中)
    ''' </summary>
    ''' <param name="obj">要添加的实体</param>
    Private Sub GraphicsLbZAdd(ByVal obj As CadLib.GraphicsBlock)
        If TypeOf obj Is PolyLineBlock Then
            '直线添加到线的集合中
            Dim Line As New GirderLineShape
            lbzLineId = lbzLineId + 1
            Line.id = lbzLineId
            With CType(obj, PolyLineBlock)
                ' Only the first two vertices are read, so a polyline counts as the single segment
                ' from ps(0) to ps(1).
                Line.Pt1 = .ps(0)
                Line.pt2 = .ps(1)
                '计算直线的方向角
                Line.Angle = ComponentMath.GetLineAngle(Line.Pt1, Line.pt2)
                Line.lineObj = CType(obj, PolyLineBlock)
            End With
            LbzLineCol.Add(Line)

        ElseIf TypeOf obj Is ArcBlock Then
            '弧线添加到弧线的集合中
            Dim Arc As New GirderArcShape
            lbzArcid = lbzArcid + 1
            Arc.id = lbzArcid
            ' Center and radius are derived from the arc's bounding rectangle by the shared
            ' geometry helpers.
            Arc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Arc.Radius = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
            With CType(obj, ArcBlock)
                ' Reflects the angles about the x axis and swaps the ends, e.g. a CAD arc from 30
                ' to 90 becomes 270 to 330.
                Arc.StartAngle = 360 - (.EndAng)
                Arc.EndAngle = 360 - (.StartAng)
                Arc.arcobj = CType(obj, ArcBlock)
            End With
            LbzArcCol.Add(Arc)

        ElseIf TypeOf obj Is UnionBlock Then
            ' The members of a union are 1-based and may themselves be unions.
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                GraphicsLbZAdd(CType(obj, UnionBlock).data(i))
            Next


        End If
    End Sub

#End Region

#Region "制作build需要的文字及分类样式信息"
    Dim KJLs() As String = Nothing        '框架梁标注
    Dim dlls() As String = Nothing        '独立梁标注
    Dim lls() As String = Nothing         '连梁标注
    Dim cls() As String = Nothing         '次梁标注
    ''' <summary>
    ''' Turns each prefix box into an array. Commas of either width become "、" first, so "KL,WKL"
    ''' gives {"KL","WKL"}; an empty box leaves its array Nothing.
    ''' </summary>
    Private Sub GetCaptions(ByVal klstr As String, ByVal dlstr As String, ByVal llstr As String, ByVal clstr As String, ByRef KJL() As String, ByRef dll() As String, ByRef ll() As String, ByRef cl() As String)
        KJL = Nothing
        dll = Nothing
        ll = Nothing
        cl = Nothing
        If klstr <> "" Then
            Dim klnames As String = klstr.Replace(",", "、").Replace("，", "、")
            KJL = klnames.Split("、")
        End If
        If dlstr <> "" Then
            Dim dlnames As String = dlstr.Replace(",", "、").Replace("，", "、")
            dll = dlnames.Split("、")

        End If
        If llstr <> "" Then
            Dim llnames As String = llstr.Replace(",", "、").Replace("，", "、")
            ll = llnames.Split("、")
        End If
        If clstr <> "" Then
            Dim clnames As String = clstr.Replace(",", "、").Replace("，", "、")
            cl = clnames.Split("、")
        End If
    End Sub

    ''' <summary>
    ''' Maps a beam name to a type string in two passes. The first returns on the first prefix that
    ''' starts the name, checking the lists in a fixed order. The second picks the longest prefix
    ''' found anywhere in the name.
    ''' </summary>
    Private Function GetGirderType(ByVal caption As String) As String
        If KJLs Is Nothing = False Then
            Dim i As String = ""
            For Each i In KJLs
                ' Contains guarantees the caption is at least as long as the prefix, so the
                ' Substring call cannot run past its end.
                If caption.Contains(i) = True AndAlso caption.Substring(0, i.Length) = i Then
                    Return "框架梁"
                End If
            Next
        End If
        If dlls Is Nothing = False Then
            Dim i As String = ""
            For Each i In dlls
                If caption.Contains(i) = True AndAlso caption.Substring(0, i.Length) = i Then
                    Return "独立梁"
                End If
            Next
        End If
        If lls Is Nothing = False Then
            Dim i As String = ""
            For Each i In lls
                If caption.Contains(i) = True AndAlso caption.Substring(0, i.Length) = i Then
                    Return "连梁"
                End If
            Next
        End If
        If cls Is Nothing = False Then
            Dim i As String = ""
            For Each i In cls
                If caption.Contains(i) AndAlso caption.Substring(0, i.Length) = i Then
                    Return "次梁"
                End If
            Next
        End If
        '如果第一种匹配失败，第二种采用最大长度匹配，全相等匹配
        Dim length As Integer = 0
        Dim returnstr As String = ""
        If KJLs Is Nothing = False Then
            Dim i As String = ""
            For Each i In KJLs
                If caption.Contains(i) AndAlso i.Length > length Then
                    length = i.Length
                    returnstr = "框架梁"
                End If
            Next
        End If
        If dlls Is Nothing = False Then
            Dim i As String = ""
            For Each i In dlls
                If caption.Contains(i) AndAlso i.Length > length Then
                    length = i.Length
                    returnstr = "独立梁"
                End If
            Next
        End If
        If lls Is Nothing = False Then
            Dim i As String = ""
            For Each i In lls
                If caption.Contains(i) AndAlso i.Length > length Then
                    length = i.Length
                    returnstr = "连梁"
                End If
            Next
        End If
        If cls Is Nothing = False Then
            Dim i As String = ""
            For Each i In cls
                If caption.Contains(i) AndAlso i.Length > length Then
                    length = i.Length
                    returnstr = "次梁"
                End If
            Next
        End If


        ' An empty result makes the callers drop the label.
        Return returnstr
    End Function
#End Region

    ''' <summary>
    ''' Classifies one combined text by pattern, in the order regex, regex7, regex1, regex5, regex6,
    ''' regex4. Size-only texts go to CUbzcol, texts with name and size to lbzTextCol, and name-only
    ''' texts to LbzNameCol. Texts whose name maps to no beam type are discarded.
    ''' </summary>
    Private Sub NameIsTrue(ByVal textItem As ComText)
        Dim Name As String = ""
        Dim Lostr As String = ""
        Dim LoNum As Integer = Nothing
        Dim lowidth, lohigth As Integer                         '保存梁的宽高
        Dim GNumstr As String = ""
        Dim Girclassname As String = ""
        If regex.IsMatch(Trim(textItem.str)) Then
            '是没有名字有宽度加上长度的形式的
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            Dim arr() As String = Lostr.Split("×")
            ' The pattern allows exactly one separator, so the split gives two parts, width first
            ' and height second.
            If IsNumeric(arr(0)) Then
                lowidth = arr(0)
                If IsNumeric(arr(1)) Then
                    lohigth = arr(1)

                    Dim lbzObj As Lbz = New Lbz
                    lbzTextId = lbzTextId + 1
                    lbzObj.id = lbzTextId
                    lbzObj.comtext = textItem
                    lbzObj.width = lowidth
                    lbzObj.higth = lohigth
                    lbzObj.Lines = Nothing
                    CUbzcol.Add(lbzObj)
                End If
            End If
        ElseIf regex7.IsMatch(textItem.str) Then
            ' Two-height size text without a name; the first number is the width.
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            Dim arr() As String = Lostr.Split("×")
            If IsNumeric(arr(0)) Then
                lowidth = arr(0)
                Dim arr1() As String = arr(1).Split("/")
                If arr1 IsNot Nothing AndAlso arr1.Length = 2 AndAlso IsNumeric(arr1(0)) AndAlso IsNumeric(arr1(1)) Then
                    ' The height is the mean of the two heights, e.g. 700 and 500 give 600; CInt
                    ' rounds halves to even, so 600.5 becomes 600.
                    lohigth = CInt((CInt(arr1(1)) + CInt(arr1(0))) / 2)
                    Dim lbzObj As Lbz = New Lbz
                    lbzTextId = lbzTextId + 1
                    lbzObj.id = lbzTextId
                    lbzObj.comtext = textItem
                    lbzObj.width = lowidth
                    lbzObj.higth = lohigth
                    lbzObj.Lines = Nothing
                    CUbzcol.Add(lbzObj)
                End If
            End If
        ElseIf regex1.IsMatch(textItem.str) Then
            ' Name is the text before the first "(", count text is what lies between the first "("
            ' and the first ")", and the size is whatever follows that ")".
            Name = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            GNumstr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            ' Count example: "(3)" gives 3. With one trailing letter, "(2A)" or "(2a)" gives 3 and
            ' "(2B)" gives 4. Anything else gives 1.
            If IsNumeric(GNumstr) Then
                LoNum = CInt(GNumstr)
            ElseIf IsNumeric(GNumstr.Substring(0, GNumstr.Length - 1)) Then
                LoNum = CInt(GNumstr.Substring(0, GNumstr.Length - 1))
                If GNumstr.EndsWith("a") Or GNumstr.EndsWith("A") Then
                    LoNum = LoNum + 1
                Else
                    LoNum = LoNum + 2
                End If
            Else
                LoNum = 1
            End If
            ' Ends at the parenthesis, so the label is stored name-only with zero width and height
            ' for the later size matching.
            If regex3.IsMatch(textItem.str) Then
                '不带宽高
                Dim lbzObj As Lbz = New Lbz
                lbzTextId = lbzTextId + 1
                lbzObj.id = lbzTextId
                lbzObj.comtext = textItem
                lbzObj.classname = Girclassname
                lbzObj.name = Name
                lbzObj.higth = 0
                lbzObj.width = 0
                lbzObj.num = LoNum
                lbzObj.Lines = Nothing
                lbzObj.isOnlyName = True
                lbzObj.widths = Nothing
                lbzObj.higths = Nothing
                LbzNameCol.Add(lbzObj)

            ElseIf regex.IsMatch(Lostr) Then
                ' Only a size that matches regex is stored; regex1 also accepts a bare trailing
                ' space, and such a label is dropped here.
                Dim arr() As String = Lostr.Split("×")
                If IsNumeric(arr(0)) Then
                    lowidth = arr(0)
                    If IsNumeric(arr(1)) Then
                        lohigth = arr(1)
                        Dim lbzObj As Lbz = New Lbz
                        lbzTextId = lbzTextId + 1
                        lbzObj.id = lbzTextId
                        lbzObj.comtext = textItem
                        lbzObj.classname = Girclassname
                        lbzObj.name = Name
                        lbzObj.higth = lohigth
                        lbzObj.width = lowidth
                        lbzObj.num = LoNum
                        lbzObj.Lines = Nothing
                        lbzObj.isOnlyName = False
                        lbzObj.widths = Nothing
                        lbzObj.higths = Nothing
                        lbzTextCol.Add(lbzObj)
                    End If
                End If
            End If
        ElseIf regex5.IsMatch(textItem.str) Then
            ' The name is the text before the first space and the size is the rest.
            Name = textItem.str.Substring(0, textItem.str.IndexOf(" "))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(" ") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            ' LoNum was declared as Nothing, which for Integer is 0, so these labels keep a count
            ' of 0.
            LoNum = LoNum
            Dim arr() As String = Lostr.Split("×")
            If IsNumeric(arr(0)) Then
                lowidth = arr(0)
                If IsNumeric(arr(1)) Then
                    lohigth = arr(1)

                    Dim lbzObj As Lbz = New Lbz
                    lbzTextId = lbzTextId + 1
                    lbzObj.id = lbzTextId
                    lbzObj.comtext = textItem
                    lbzObj.classname = Girclassname
                    lbzObj.name = Name
                    lbzObj.higth = lohigth
                    lbzObj.width = lowidth
                    lbzObj.num = LoNum
                    lbzObj.Lines = Nothing
                    lbzObj.isOnlyName = False
                    lbzObj.widths = Nothing
                    lbzObj.higths = Nothing
                    lbzTextCol.Add(lbzObj)

                End If
            End If
        ElseIf regex6.IsMatch(textItem.str) Then
            ' Same name and count parsing as the regex1 branch, followed by two-height size
            ' parsing.
            Name = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            GNumstr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            If IsNumeric(GNumstr) Then
                LoNum = CInt(GNumstr)
            ElseIf IsNumeric(GNumstr.Substring(0, GNumstr.Length - 1)) Then
                LoNum = CInt(GNumstr.Substring(0, GNumstr.Length - 1))
                If GNumstr.EndsWith("a") Or GNumstr.EndsWith("A") Then
                    LoNum = LoNum + 1
                Else
                    LoNum = LoNum + 2
                End If
            Else
                LoNum = 1
            End If
            ' For "300×700/500": width 300, top 700, bottom 500. The height is 600, and assigning
            ' the Double to an Integer rounds halves to even.
            lowidth = Lostr.Substring(0, Lostr.IndexOf("×"))

            Dim topHigth As Integer = Lostr.Substring(Lostr.IndexOf("×") + 1, Lostr.IndexOf("/") - Lostr.IndexOf("×") - 1)
            Dim botHigth As Integer = Lostr.Substring(Lostr.IndexOf("/") + 1)
            lohigth = (topHigth + botHigth) * 0.5

            Dim lbzObj As Lbz = New Lbz
            lbzTextId = lbzTextId + 1
            lbzObj.id = lbzTextId
            lbzObj.comtext = textItem
            lbzObj.classname = Girclassname
            lbzObj.name = Name
            lbzObj.higth = lohigth
            lbzObj.width = lowidth
            lbzObj.num = LoNum
            lbzObj.Lines = Nothing
            lbzObj.isOnlyName = False
            lbzObj.widths = Nothing
            lbzObj.higths = Nothing
            lbzTextCol.Add(lbzObj)
        ElseIf regex4.IsMatch(textItem.str) Then
            '是只有名称的形式的
            Name = Trim(textItem.str)
            ' Fallback for any text containing l or L. The whole trimmed text becomes the name,
            ' with a count of 1 and no size.
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            LoNum = 1
            '不带宽高
            Dim lbzObj As Lbz = New Lbz
            lbzTextId = lbzTextId + 1
            lbzObj.id = lbzTextId
            lbzObj.comtext = textItem
            lbzObj.classname = Girclassname
            lbzObj.name = Name


            lbzObj.higth = 0
            lbzObj.width = 0
            lbzObj.num = LoNum
            lbzObj.Lines = Nothing
            lbzObj.isOnlyName = True
            lbzObj.widths = Nothing
            lbzObj.higths = Nothing
            LbzNameCol.Add(lbzObj)

        End If
    End Sub

    ''' <summary>
    ''' Variant used in the whole-floor pass of window conversion. It stores only labels that have
    ''' both a name and a size, and it writes them into col rather than the shared collections.
    ''' Size-only and name-only texts are recognised but not kept.
    ''' </summary>
    Private Sub NameIsTruebyChuangKou(ByVal textItem As ComText, ByVal col As Collection)
        Dim Name As String = ""
        Dim Lostr As String = ""
        Dim LoNum As Integer = Nothing
        Dim lowidth, lohigth As Integer                         '保存梁的宽高
        Dim GNumstr As String = ""
        Dim Girclassname As String = ""
        ' Empty branches for bare sizes and name-only texts keep them from falling through to the
        ' later patterns.
        If regex.IsMatch(Trim(textItem.str)) Then

        ElseIf regex1.IsMatch(textItem.str) Then
            Name = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            GNumstr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            If IsNumeric(GNumstr) Then
                LoNum = CInt(GNumstr)
            ElseIf IsNumeric(GNumstr.Substring(0, GNumstr.Length - 1)) Then
                LoNum = CInt(GNumstr.Substring(0, GNumstr.Length - 1))
                If GNumstr.EndsWith("a") Or GNumstr.EndsWith("A") Then
                    LoNum = LoNum + 1
                Else
                    LoNum = LoNum + 2
                End If
            Else
                LoNum = 1
            End If
            If regex3.IsMatch(textItem.str) Then
                '不带宽高

            ElseIf regex.IsMatch(Lostr) Then
                Dim arr() As String = Lostr.Split("×")
                If IsNumeric(arr(0)) Then
                    lowidth = arr(0)
                    If IsNumeric(arr(1)) Then
                        lohigth = arr(1)
                        Dim lbzObj As Lbz = New Lbz
                        lbzTextId = lbzTextId + 1
                        lbzObj.id = lbzTextId
                        lbzObj.comtext = textItem
                        lbzObj.classname = Girclassname
                        lbzObj.name = Name
                        lbzObj.higth = lohigth
                        lbzObj.width = lowidth
                        lbzObj.num = LoNum
                        lbzObj.Lines = Nothing
                        lbzObj.isOnlyName = False
                        lbzObj.widths = Nothing
                        lbzObj.higths = Nothing
                        col.Add(lbzObj)
                    End If
                End If
            End If
        ElseIf regex5.IsMatch(textItem.str) Then
            Name = textItem.str.Substring(0, textItem.str.IndexOf(" "))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(" ") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            LoNum = LoNum
            Dim arr() As String = Lostr.Split("×")
            If IsNumeric(arr(0)) Then
                lowidth = arr(0)
                If IsNumeric(arr(1)) Then
                    lohigth = arr(1)
                    Dim lbzObj As Lbz = New Lbz
                    lbzTextId = lbzTextId + 1
                    lbzObj.id = lbzTextId
                    lbzObj.comtext = textItem
                    lbzObj.classname = Girclassname
                    lbzObj.name = Name
                    lbzObj.higth = lohigth
                    lbzObj.width = lowidth
                    lbzObj.num = LoNum
                    lbzObj.Lines = Nothing
                    lbzObj.isOnlyName = False
                    lbzObj.widths = Nothing
                    lbzObj.higths = Nothing
                    col.Add(lbzObj)
                End If
            End If
        ElseIf regex6.IsMatch(textItem.str) Then
            Name = Trim(textItem.str.Substring(0, textItem.str.IndexOf("(")))
            Lostr = Trim(textItem.str.Substring(textItem.str.IndexOf(")") + 1)).Replace("x", "×").Replace("*", "×").Replace("X", "×")
            GNumstr = Trim(textItem.str.Substring(textItem.str.IndexOf("(") + 1, textItem.str.IndexOf(")") - textItem.str.IndexOf("(") - 1))
            Girclassname = GetGirderType(Name)
            If Girclassname = "" Then Exit Sub
            If IsNumeric(GNumstr) Then
                LoNum = CInt(GNumstr)
            ElseIf IsNumeric(GNumstr.Substring(0, GNumstr.Length - 1)) Then
                LoNum = CInt(GNumstr.Substring(0, GNumstr.Length - 1))
                If GNumstr.EndsWith("a") Or GNumstr.EndsWith("A") Then
                    LoNum = LoNum + 1
                Else
                    LoNum = LoNum + 2
                End If
            Else
                LoNum = 1
            End If
            lowidth = Lostr.Substring(0, Lostr.IndexOf("×"))
            Dim topHigth As Integer = Lostr.Substring(Lostr.IndexOf("×") + 1, Lostr.IndexOf("/") - Lostr.IndexOf("×") - 1)
            Dim botHigth As Integer = Lostr.Substring(Lostr.IndexOf("/") + 1)
            lohigth = (topHigth + botHigth) * 0.5
            Dim lbzObj As Lbz = New Lbz
            lbzTextId = lbzTextId + 1
            lbzObj.id = lbzTextId
            lbzObj.comtext = textItem
            lbzObj.classname = Girclassname
            lbzObj.name = Name
            lbzObj.higth = lohigth
            lbzObj.width = lowidth
            lbzObj.num = LoNum
            lbzObj.Lines = Nothing
            lbzObj.isOnlyName = False
            lbzObj.widths = Nothing
            lbzObj.higths = Nothing
            col.Add(lbzObj)
        ElseIf regex4.IsMatch(textItem.str) Then

        End If
    End Sub
    ''' <summary>
    ''' Gives name-only labels a list of candidate sizes. The candidates come from same-named sized
    ''' labels in Allcol, then from the component library. Every label that receives one or more
    ''' candidates moves to lbzTextCol.
    ''' </summary>
    Private Sub LbzOnlyNameGetWidthByChuangKou(ByVal Allcol As Collection)
        Dim i As Integer = 1

        Dim ds As DataSet = Nothing
        Dim tmplbz As Lbz
        Dim coleft As New Collection        '键为梁名称，值为集合，集合中的每个元素是一个梁的尺寸
        Dim bz As Lbz
        Dim col1 As Collection
        ' Reads library items of three beam types with their parameter values, ordered by item
        ' then parameter, so each item's values arrive as consecutive rows.
        Dim sqlselect As String = "select a.id,a.name,c.value from pub_cpt_item a , pub_cpt_class b ,pub_cpt_item_param c " & _
            " where a.pid=b.id and (b.typename='框架梁' or b.typename='次梁'or b.typename='独立梁') and c.pid=a.id order by a.id,c.id "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlselect, ds, "查找公共构件出错") = False Then
            Exit Sub
        End If
        If ds Is Nothing = False AndAlso ds.Tables(0).Rows.Count <> 0 Then
            ' Rows are taken in pairs: the first row of a pair supplies the name and width, the
            ' second the height. With five rows the fifth is ignored.
            For i = 0 To ds.Tables(0).Rows.Count - 2 Step 2
                tmplbz = New Lbz
                tmplbz.name = ds.Tables(0).Rows(i)(1)
                tmplbz.width = ds.Tables(0).Rows(i)(2)
                tmplbz.higth = ds.Tables(0).Rows(i + 1)(2)
                ' Library sizes are grouped per name, so one name can carry several candidate
                ' sizes.
                If coleft.Contains(tmplbz.name) Then
                    CType(coleft(tmplbz.name), Collection).Add(tmplbz)
                Else
                    col1 = New Collection
                    col1.Add(tmplbz)
                    coleft.Add(col1, tmplbz.name)
                End If
            Next
            ds.Dispose()
            ds = Nothing
        End If
        i = 1
        ' The index only advances when a label stays. Removing it shifts the next label into
        ' position i.
        While i <= LbzNameCol.Count
            tmplbz = LbzNameCol(i)

            For j = 1 To Allcol.Count
                bz = Allcol(j)
                ' Labels moved over earlier are still flagged name-only, so they are skipped as
                ' sources.
                If bz.isOnlyName = True Then Continue For
                If tmplbz.name = bz.name Then
                    If tmplbz.widths Is Nothing Then
                        ReDim tmplbz.widths(0)
                        ReDim tmplbz.higths(0)
                    Else
                        ReDim Preserve tmplbz.widths(tmplbz.widths.Length)
                        ReDim Preserve tmplbz.higths(tmplbz.higths.Length)
                    End If
                    ' Example: two sized labels named KL1 with 300×600 and 300×700 give widths
                    ' {300,300} and heights {600,700}, before any library sizes are appended.
                    tmplbz.widths(tmplbz.widths.Length - 1) = bz.width
                    tmplbz.higths(tmplbz.higths.Length - 1) = bz.higth
                End If
            Next
            If coleft.Contains(tmplbz.name) Then
                For j As Integer = 1 To CType(coleft(tmplbz.name), Collection).Count
                    bz = CType(coleft(tmplbz.name), Collection)(j)
                    If tmplbz.widths Is Nothing Then
                        ReDim tmplbz.widths(0)
                        ReDim tmplbz.higths(0)
                    Else
                        ReDim Preserve tmplbz.widths(tmplbz.widths.Length)
                        ReDim Preserve tmplbz.higths(tmplbz.higths.Length)
                    End If
                    tmplbz.widths(tmplbz.widths.Length - 1) = bz.width
                    tmplbz.higths(tmplbz.higths.Length - 1) = bz.higth
                Next
            End If

            ' Labels that get no candidate stay in LbzNameCol.
            If tmplbz.widths Is Nothing OrElse tmplbz.widths.Length = 0 Then
                i = i + 1
            Else
                lbzTextCol.Add(tmplbz)
                LbzNameCol.Remove(i)
            End If
        End While

    End Sub
    '根据文字的信息以及对象库的尺寸信息推算框架梁/连梁/独立梁/次梁尺寸(第一轮匹配)
    Private Sub LbzOnlyNameGetWidth()
        Dim i As Integer = 1

        Dim ds As DataSet = Nothing
        Dim tmplbz As Lbz
        Dim coleft As New Collection        '键为梁名称，值为集合，集合中的每个元素是一个梁的尺寸
        Dim bz As Lbz
        Dim col1 As Collection
        Dim sqlselect As String = "select a.id,a.name,c.value from pub_cpt_item a , pub_cpt_class b ,pub_cpt_item_param c " & _
            " where a.pid=b.id and (b.typename='框架梁' or b.typename='次梁'or b.typename='独立梁') and c.pid=a.id order by a.id,c.id "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlselect, ds, "查找公共构件出错") = False Then
            Exit Sub
        End If
        If ds Is Nothing = False AndAlso ds.Tables(0).Rows.Count <> 0 Then
            For i = 0 To ds.Tables(0).Rows.Count - 2 Step 2
                tmplbz = New Lbz
                tmplbz.name = ds.Tables(0).Rows(i)(1)
                tmplbz.width = ds.Tables(0).Rows(i)(2)
                tmplbz.higth = ds.Tables(0).Rows(i + 1)(2)
                If coleft.Contains(tmplbz.name) Then
                    CType(coleft(tmplbz.name), Collection).Add(tmplbz)
                Else
                    col1 = New Collection
                    col1.Add(tmplbz)
                    coleft.Add(col1, tmplbz.name)
                End If
            Next
            ds.Dispose()
            ds = Nothing
        End If
        i = 1
        While i <= LbzNameCol.Count
            tmplbz = LbzNameCol(i)

            For j = 1 To lbzTextCol.Count
                bz = lbzTextCol(j)
                ' A name-only label moved into lbzTextCol in an earlier iteration keeps its flag,
                ' so it is skipped here and never becomes a size source.
                If bz.isOnlyName = True Then Continue For
                If tmplbz.name = bz.name Then
                    If tmplbz.widths Is Nothing Then
                        ReDim tmplbz.widths(0)
                        ReDim tmplbz.higths(0)
                    Else
                        ReDim Preserve tmplbz.widths(tmplbz.widths.Length)
                        ReDim Preserve tmplbz.higths(tmplbz.higths.Length)
                    End If
                    tmplbz.widths(tmplbz.widths.Length - 1) = bz.width
                    tmplbz.higths(tmplbz.higths.Length - 1) = bz.higth
                End If
            Next
            If coleft.Contains(tmplbz.name) Then
                For j As Integer = 1 To CType(coleft(tmplbz.name), Collection).Count
                    bz = CType(coleft(tmplbz.name), Collection)(j)
                    If tmplbz.widths Is Nothing Then
                        ReDim tmplbz.widths(0)
                        ReDim tmplbz.higths(0)
                    Else
                        ReDim Preserve tmplbz.widths(tmplbz.widths.Length)
                        ReDim Preserve tmplbz.higths(tmplbz.higths.Length)
                    End If
                    tmplbz.widths(tmplbz.widths.Length - 1) = bz.width
                    tmplbz.higths(tmplbz.higths.Length - 1) = bz.higth
                Next
            End If

            If tmplbz.widths Is Nothing OrElse tmplbz.widths.Length = 0 Then
                i = i + 1
            Else
                lbzTextCol.Add(tmplbz)
                LbzNameCol.Remove(i)
            End If
        End While

    End Sub
    '靠近尺寸匹配
    Private Sub LbzSelectSize()
        Dim i As Integer = 1
        Dim j As Integer
        Dim tmplbz, bzobj As Lbz
        Dim col As New Collection
        Dim flag As Boolean = False
        Dim path As New System.Drawing.Drawing2D.GraphicsPath

        While i <= LbzNameCol.Count
            flag = False
            tmplbz = LbzNameCol(i)
            path.Reset()
            Using family As New FontFamily("arial")
                ' Measures the label text as an italic Arial outline at the text's size; only the
                ' height of the bounds is used below.
                path.AddString(tmplbz.comtext.str, family, CInt(System.Drawing.FontStyle.Italic), tmplbz.comtext.textObj.TextSize, New Point(0, 0), StringFormat.GenericDefault)
            End Using
            Dim bbox As RectangleF = path.GetBounds

            For j = 1 To CUbzcol.Count
                bzobj = CUbzcol(j)
                ' Only a size label at the same angle is considered, and it must lie closer than
                ' twice the measured height. With a height of 300 that means closer than 600. The
                ' first label meeting both tests is taken.
                If Func.ComponentMath.IsSameAngle(tmplbz.comtext.angle, bzobj.comtext.angle) Then
                    Dim len As Double = CADComponentMath.GetTextToTextLen(tmplbz.comtext, bzobj.comtext)
                    If len < bbox.Height * 2 Then
                        tmplbz.width = bzobj.width
                        tmplbz.higth = bzobj.higth
                        tmplbz.isOnlyName = False
                        ' Removing the used size label stops it from being paired with a second
                        ' name.
                        CUbzcol.Remove(j)
                        flag = True
                        Exit For
                    End If
                End If
            Next
            ' The index advances only when nothing matched, because removing the current label
            ' shifts the next one into position i.
            If flag Then
                LbzNameCol.Remove(i)
                lbzTextCol.Add(tmplbz)
            Else
                i = i + 1
            End If
        End While
        path.Dispose()
    End Sub
#Region "梁选择边线"
    ''' <summary>
    ''' Feeds edge-layer entities into GraphicsAdd. False reads every entity on the registered edge
    ''' layers; True reads only the window-selected ones, via selectFno and selectFid.
    ''' </summary>
    Private Sub GetZL(ByVal bn As Boolean)
        Dim lineobj As GraphicsBlock
        Dim lfid() As Integer = Nothing
        For i As Integer = 1 To zlfnocol.Count
            '边线图层
            Dim bianxianbeamfno As Integer = zlfnocol(i)
            If bn = False Then
                '按fid获取要分析的梁对象(fid)-边线
                CadObj.GetAllObjs(bianxianbeamfno, lfid)
                If lfid Is Nothing = False AndAlso lfid.Length <> 0 Then
                    For j As Integer = 0 To lfid.Length - 1
                        lineobj = CadObj.GetObjValue(bianxianbeamfno, lfid(j))
                        GraphicsAdd(lineobj)
                    Next
                End If
            Else
                If selectFno Is Nothing = False AndAlso selectFno.Length <> 0 Then
                    '按fno获取要分析的梁对象(fid)-边线
                    For j As Integer = 0 To selectFno.Length - 1
                        If selectFno(j) = bianxianbeamfno Then
                            lineobj = CadObj.GetObjValue(bianxianbeamfno, selectFid(j))
                            GraphicsAdd(lineobj)
                        End If
                    Next

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Same as GetZL(False) but skips the single entity given by fno and fid.
    ''' </summary>
    Private Sub GetZLbypoint(ByVal fno As Integer, ByVal fid As Integer)
        Dim lineobj As GraphicsBlock
        Dim lfid() As Integer = Nothing
        For i As Integer = 1 To zlfnocol.Count

            Dim bianxianbeamfno As Integer = zlfnocol(i)
            CadObj.GetAllObjs(bianxianbeamfno, lfid)
            If lfid Is Nothing = False AndAlso lfid.Length <> 0 Then
                For j As Integer = 0 To lfid.Length - 1
                    If bianxianbeamfno = fno And lfid(j) = fid Then
                        Continue For
                    End If
                    lineobj = CadObj.GetObjValue(bianxianbeamfno, lfid(j))
                    GraphicsAdd(lineobj)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Groups edge geometry. A line joins the first group whose representative has the same angle,
    ''' and an arc joins the first group whose center is the same point. Anything unmatched starts a
    ''' new group. Union blocks are opened recursively.
    ''' </summary>
    Private Sub GraphicsAdd(ByVal obj As CadLib.GraphicsBlock)
        If TypeOf obj Is PolyLineBlock Then
            Dim col As Collection
            Dim newline As New GirderLineShape
            ' Ids come from leLineId and leArcId, which keep counting across calls until SetID.
            Dim angle As Double
            leLineId = leLineId + 1
            newline.id = leLineId
            With CType(obj, PolyLineBlock)
                newline.Pt1 = .ps(0)
                newline.pt2 = .ps(1)
                newline.Angle = Func.ComponentMath.GetLineAngle(newline.Pt1, newline.pt2)

                newline.lineObj = CType(obj, PolyLineBlock)
            End With

            For i As Integer = 1 To lines.Count
                col = lines(i)
                Dim templine As GirderLineShape = col(1)
                angle = templine.Angle
                ' Only each group's first line is compared, so a group's angles may drift within
                ' the tolerance of IsSameAngle.
                If Func.ComponentMath.IsSameAngle(newline.Angle, angle) Then
                    col.Add(newline)
                    Return
                End If
            Next
            col = New Collection
            col.Add(newline)
            lines.Add(col)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim col As Collection
            Dim newarc As New GirderArcShape
            leArcId = leArcId + 1
            newarc.id = leArcId
            newarc.OriginPt = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            newarc.Radius = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
            With CType(obj, ArcBlock)
                ' Same reflection as in GraphicsLbZAdd: a CAD arc from 30 to 90 becomes 270 to
                ' 330.
                newarc.StartAngle = 360 - (.EndAng)
                newarc.EndAngle = 360 - (.StartAng)
                newarc.arcobj = CType(obj, ArcBlock)
            End With

            For i As Integer = 1 To arcs.Count
                col = arcs(i)
                Dim temparc As GirderArcShape = col(1)
                Dim pt As PointDouble = temparc.OriginPt
                If Func.ComponentMath.IsSamePoint(newarc.OriginPt, pt) Then
                    col.Add(newarc)
                    Return
                End If
            Next
            col = New Collection
            col.Add(newarc)
            arcs.Add(col)
        ElseIf TypeOf obj Is UnionBlock Then
            For i As Integer = 1 To CType(obj, UnionBlock).data.Count
                GraphicsAdd(CType(obj, UnionBlock).data(i))
            Next
        End If
    End Sub


#End Region

    ''梁组合相同的线的方法
    Public Sub ZuHeLine(ByRef line As GirderLineShape, ByVal templine As GirderLineShape)
        ' Merges templine into line, assuming the two collinear segments overlap. If line lies
        ' inside templine it becomes templine; if templine lies inside line nothing changes.
        ' Otherwise the endpoint of line lying on templine is moved out to templine's far end.
        ' Example: (0,0)-(10,0) with (5,0)-(15,0) becomes (0,0)-(15,0).
        If Func.ComponentMath.IsOnSect(line.Pt1, templine.Pt1, templine.pt2) AndAlso Func.ComponentMath.IsOnSect(line.pt2, templine.Pt1, templine.pt2) Then
            line = templine
            Return
        End If
        If Func.ComponentMath.IsOnSect(templine.Pt1, line.Pt1, line.pt2) AndAlso Func.ComponentMath.IsOnSect(templine.pt2, line.Pt1, line.pt2) Then
            Return
        End If
        If Func.ComponentMath.IsOnSect(line.Pt1, templine.Pt1, templine.pt2) Then
            If Func.ComponentMath.IsOnSect(templine.Pt1, line.Pt1, line.pt2) Then
                line.Pt1 = templine.pt2
            Else
                line.Pt1 = templine.Pt1
            End If
        Else
            If Func.ComponentMath.IsOnSect(templine.Pt1, line.Pt1, line.pt2) Then
                line.pt2 = templine.pt2
            Else
                line.pt2 = templine.Pt1
            End If
        End If
    End Sub

    ''' <summary>
    ''' For every registered layer, sets layershow to 0 in the per-file settings and hides the layer
    ''' in the CAD view; layers whose name and file cannot be found are skipped.
    ''' </summary>
    Private Sub SetLayer()
        '保存标注图层列的fno设置隐藏，获取fno的图层名称，标识图层类型
        Dim fno As Integer
        Dim sqlInsert As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        Dim layername As String = ""
        Dim filename As String = ""
        For i As Integer = 1 To zffnocol.Count
            fno = LayerObjectClass.GetFNO(zffnocol(i))
            If GetlayerNameBYfno(fno, layername, filename) = False Then
                Continue For
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0)
            g_db.SqlParameters.Add(filename)
            g_db.SqlParameters.Add(layername)
            g_db.ExecSQLPara(sqlInsert, True, "图层处理", CommandType.Text)
            Dim layer As New GLayer
            CadObj.GetLayerInfo(zffnocol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(zffnocol(i), layer)
        Next
        For i As Integer = 1 To zlfnocol.Count
            fno = LayerObjectClass.GetFNO(zlfnocol(i))
            If GetlayerNameBYfno(fno, layername, filename) = False Then
                Continue For
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0)
            g_db.SqlParameters.Add(filename)
            g_db.SqlParameters.Add(layername)
            g_db.ExecSQLPara(sqlInsert, True, "图层处理", CommandType.Text)
            Dim layer As New GLayer
            CadObj.GetLayerInfo(zlfnocol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(zlfnocol(i), layer)
        Next
    End Sub
    ''' <summary>
    ''' 根据fno获取图层名字
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetlayerNameBYfno(ByVal fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        Dim SQLQuery As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If g_db.QueryInterfacePara(SQLQuery, ds, "查询实际图层信息不成功") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return False
        layername = CType(ds.Tables(0).Rows(0)(0), String)
        filename = CType(ds.Tables(0).Rows(0)(1), String)
        Return True
    End Function

    ''' <summary>
    ''' Non-numeric input is replaced by 1000 as soon as the box loses focus, so the value passed as
    ''' size is numeric.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMaxLen.Leave
        If Not IsNumeric(TextBoxMaxLen.Text) Then
            MsgBox("输入的数据不是数字，设置为默认值", MsgBoxStyle.Information, "错误信息")
            TextBoxMaxLen.Text = 1000
        End If
    End Sub

    ''' <summary>
    ''' An emptied prefix box is refilled at once with its default (KL here, LL, DL and L below), so
    ''' GetCaptions never sees an empty box.
    ''' </summary>
    Private Sub TextKL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextKL.TextChanged
        If TextKL.Text = "" Then
            TextKL.Text = "KL"
        End If
    End Sub

    Private Sub TextLL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextLL.TextChanged
        If TextLL.Text = "" Then
            TextLL.Text = "LL"
        End If
    End Sub

    Private Sub TextDL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextDL.TextChanged
        If TextDL.Text = "" Then
            TextDL.Text = "DL"
        End If
    End Sub

    Private Sub TextCL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextCL.TextChanged
        If TextCL.Text = "" Then
            TextCL.Text = "L"
        End If
    End Sub


#Region "将设置保存到数据库中CAD_Save_fno中"
    ''' <summary>
    ''' 将设置保存到数据库中CAD_Save_fno中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Set_Save_cad_fno()
        ' Rewrites this form's saved layers. All rows for save_gj_name are deleted, then each
        ' label layer is inserted with isbz=1 and each edge layer with isline=1, numbering the
        ' rows from the table's next id.
        Dim fno As Integer
        Func.DBOperationClass.Delete_CAD_Save_fno_bygjname(save_gj_name)
        Dim num As Integer = Func.DBOperationClass.GetTableNextID("CAD_Save_fno")
        Dim col1 As New Collection

        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol(i)
            Dim realfno As Integer = LayerObjectClass.GetFNO(fno)
            Dim layername As String = GetlayerNameBYfno(realfno)
            ' A layer is written only once per group. col1 is cleared between the groups, so one
            ' layer may still appear as both a label layer and an edge layer.
            If col1.Contains(fno) Then Continue For
            Func.DBOperationClass.Insert_CAD_Save_fno(num, save_gj_name, fno, layername, 1, 0)
            col1.Add(fno, fno)
            num = num + 1
        Next
        col1.Clear()
        For i As Integer = 1 To zlfnocol.Count
            fno = zlfnocol(i)
            Dim realfno As Integer = LayerObjectClass.GetFNO(fno)
            Dim layername As String = GetlayerNameBYfno(realfno)
            If col1.Contains(fno) Then Continue For
            Func.DBOperationClass.Insert_CAD_Save_fno(num, save_gj_name, fno, layername, 0, 1)
            col1.Add(fno, fno)
            num = num + 1
        Next

    End Sub
#End Region
    ''' <summary>
    ''' 获取在楼层里面的标注在界面显示图层的fno
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Get_Visiable_fno()
        ' Rebuilds the list of layers that the floor's settings mark as shown, converting each to
        ' the drawing-wide number.
        visiableFno.Clear()
        Dim SQLselect As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b " & _
                                   " where a.fileName=b.filename and a.layername=b.layername and a.layershow=1" '获取在楼层里面的标注在界面显示图层的fno
        '正常的fno是从0开始,绘图区没有改变的图层名称，fno不一样
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(SQLselect, ds, "查询显示的CAD图层出错") = False Then Exit Sub
        If ds Is Nothing = False Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Same offset as SetInitState: paper 3 and fno 17 give 300017.
                visiableFno.Add(ds.Tables(0).Rows(i)(0) + 100000 * CADpaperid)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 设置fno的显示状态
    ''' </summary>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Private Sub Set_fno_visiable(ByVal col As Collection, ByVal bn As Boolean)
        ' Applies one visibility value to every layer number in col; an empty or Nothing
        ' collection changes nothing.
        If col Is Nothing = False Then
            If col.Count = 0 Then Exit Sub

            For i As Integer = 1 To col.Count
                Dim layer As New GLayer
                CadObj.GetLayerInfo(col(i), layer)
                layer.Visiable = bn
                CadObj.SetLayerInfo(col(i), layer)
            Next

        End If
    End Sub
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Guards the close handler so its restore and save steps run only once.
    ''' </summary>
    Public closedBn As Boolean = False

    ''' <summary>
    ''' On the first close, the shown layers are made visible again and the layer choices saved. The
    ''' shared state object is then reset, so no pick state outlives the form.
    ''' </summary>
    Private Sub GirderForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If closedBn = False Then
            closedBn = True
            '显示
            Set_fno_visiable(visiableFno, True)
            visiableFno.Clear()
            CadObj.Repaint(1)
            '保存设置
            Set_Save_cad_fno()
            girderChangle.ResetState()
        End If

    End Sub

    Private Sub BtnCheXiao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheXiao.Click
        ' Undoes the last CAD step, e.g. one conversion or one deletion, since both open a step
        ' before writing.
        CadObj.UnDo()
    End Sub

    ''' <summary>
    ''' Each click flips whether the second split panel is collapsed.
    ''' </summary>
    Private Sub BtnSheZhi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSheZhi.Click
        If isSheZhi = True Then
            SplitZong.Panel2Collapsed = True
        Else
            SplitZong.Panel2Collapsed = False
        End If
        isSheZhi = Not isSheZhi
    End Sub

#Region "删除梁"


    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        SetDeleteState()


    End Sub
    ''' <summary>
    ''' Makes the four beam layers of the floor's structural plan pickable and enters the delete
    ''' state.
    ''' </summary>
    Private Sub SetDeleteState()
        Dim ssx As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim jgid As Integer = PaperClass.GetPaperId("结构平面图", ssx)


        ' Four entries, indices 0 to 3, one for each beam layer code.
        Dim fnos(3) As Integer
        fnos(0) = CadObj.GetRealFno(jgid, GirderClass.LCNO)
        fnos(1) = CadObj.GetRealFno(jgid, GirderClass.LCNO1)
        fnos(2) = CadObj.GetRealFno(jgid, GirderClass.LFCNO)
        fnos(3) = CadObj.GetRealFno(jgid, GirderClass.MSCNO)

        CadObj.SetTool(0, fnos, True)
        CadObj.SetCursor(2)
        CadObj.SetTipInfo(4, "选择梁", "")
        CadObj.ClearSelected(True)
        girderChangle.staType = 4
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Deletes each selected beam: the selected fid is removed on each of the four beam layers
    ''' obtained by pairing the selected fno with each layer code. The deletions form one new step.
    ''' </summary>
    Public Sub RightClickDelete()

        CadObj.GetSelectedObj()
        ' SelectFno and SelectFid are read as parallel arrays, index i describing one selected
        ' entity.
        If CadObj.SelectFid Is Nothing = False Then
            Dim fno1fid As Integer
            CadObj.NewStep()
            For i As Integer = 0 To CadObj.SelectFid.Length - 1
                fno1fid = LayerObjectClass.Swalefno(CadObj.SelectFno(i), GirderClass.LCNO)
                CadObj.DeleteObject(fno1fid, CadObj.SelectFid(i))
                fno1fid = LayerObjectClass.Swalefno(CadObj.SelectFno(i), GirderClass.LCNO1)
                CadObj.DeleteObject(fno1fid, CadObj.SelectFid(i))
                fno1fid = LayerObjectClass.Swalefno(CadObj.SelectFno(i), GirderClass.LFCNO)
                CadObj.DeleteObject(fno1fid, CadObj.SelectFid(i))
                fno1fid = LayerObjectClass.Swalefno(CadObj.SelectFno(i), GirderClass.MSCNO)
                CadObj.DeleteObject(fno1fid, CadObj.SelectFid(i))

            Next
        End If
        ' The selection is cleared whether or not anything was deleted.
        CadObj.ClearSelected(True)
    End Sub
#End Region

End Class
