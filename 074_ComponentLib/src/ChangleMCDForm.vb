' Lets the user choose which CAD layers hold door and window opening labels (ListZF/zffnocol) and
' which hold their edge lines (ListZL/zlfnocol), then converts matching label text into openings
' through MCDChangleClass. Both layer lists are loaded from the CAD_Save_fno table when the form
' opens and written back when it closes. Each button sets a selection tool on CadObj and a staType
' value on mcdConver. The public methods LeftClickTiqu, RightClickTiqu, ChuanKouChangle and
' RightClickDelete then act on the selection. Nothing in this form calls those public methods
' itself. Label objects are sorted into mCol, cCol, dCol and pcCol by substring match against the
' four text boxes, handed to the converter, and then cleared by ClearData.
Imports CadLib
Imports Func
Public Class ChangleMCDForm
    Dim getSign As New GetSignsLineClass

    Public CadObj As CadCore '初始化的cad对象
    ''' <summary>
    ''' Besides the buttons, RightClickTiqu reads this value: 0 sends picked layers to
    ''' ListZF/zffnocol, and any other value sends them to ListZL/zlfnocol.
    ''' </summary>
    Dim index As Integer = 0 '记录按钮是哪一个
    Public ReckonObj As ReckonFormClass
    ''' <summary>
    ''' Values are layer numbers, and each key is the same "name,number" string shown in ListZF.
    ''' ShangChu and ShangChuAll therefore remove entries by the list text.
    ''' </summary>
    Dim zffnocol As New Collection '设置的标注图层
    Dim zlfnocol As New Collection '设置的边线图层
    Dim SelectCol As New Collection     '选择的门窗表中的数据
    ''' <summary>
    ''' selectFno and selectFid are parallel arrays copied from the CAD selection. Index j of both
    ''' names the same object.
    ''' </summary>
    Dim selectFno As Integer() = Nothing '选择转化时选择范围内的
    Dim selectFid As Integer() = Nothing '选择转化时选择范围内的
    Dim pub_fnos As New Collection  '用于记录通过点击选择的图层
    Dim mCol As New Collection  '记录选中的M
    Dim dCol As New Collection  '记录选中的D
    Dim cCol As New Collection  '记录选中的C
    Dim pcCol As New Collection  '记录选中的PC

    Dim mStr As String  '记录m表达式
    Dim ccStr As String  '记录c表达式
    Dim dStr As String   '记录d表达式

    Dim pcStr As String   '记录pc表达式
    ''' <summary>
    ''' Used as gj_name both when loading and when saving the CAD_Save_fno rows, so the two must
    ''' match.
    ''' </summary>
    Dim save_gj_name As String = "门窗洞"
    ''' <summary>
    ''' Filled by Get_Visiable_fno with layer numbers already offset by CADpaperid. The close
    ''' handler uses it to make those layers visible again.
    ''' </summary>
    Dim visiableFno As New Collection  '记录当前显示的图层
    Dim mcdConver As MCDConverClass
    ''' <summary>
    ''' Once true, the FormClosed cleanup is skipped. This keeps the restore, save and reset from
    ''' running twice.
    ''' </summary>
    Public closedBn As Boolean = False   ''记录是否点击关闭按钮关闭

    ''' <summary>
    ''' Starts true so the call from Load collapses the settings panel and flips the flag to false.
    ''' </summary>
    Dim isSheZhi As Boolean = True
    ''' <summary>
    ''' 获取初始值
    ''' </summary>
    ''' <param name="cad"></param>
    ''' <param name="Reckon"></param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal cad As CadCore, ByVal Reckon As ReckonFormClass, ByVal mcd As MCDConverClass)
        Me.CadObj = cad
        Me.ReckonObj = Reckon
        Me.mcdConver = mcd
    End Sub

    Private Sub ChangleMCDForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Called with Nothing arguments so the settings panel starts collapsed.
        BtnSheZhi_Click(Nothing, Nothing)
        Load_listzf()
        Load_listzl()
    End Sub

    ''' <summary>
    ''' Runs in the Finally blocks after each conversion. Without it, the next run would append to
    ''' the previous run's label collections and selection.
    ''' </summary>
    Private Sub ClearData()
        selectFno = Nothing
        selectFid = Nothing
        mCol.Clear()
        dCol.Clear()
        cCol.Clear()
        pcCol.Clear()
    End Sub
    ''' <summary>
    ''' 加载信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_listzf()
        ' Only rows flagged isbz=1 for this gj_name are read; Load_listzl reads the isline=1 rows
        ' with the same key.
        Dim strsql As String = "select * from CAD_Save_fno where gj_name=? and isbz=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        ''获取下拉框数据
        If g_db.QueryInterfacePara(strsql, ds, "查询保存CAD图层出错") = False Then Return
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return
            Dim _saveid As String = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim fno As Integer = CInt(ds.Tables(0).Rows(i)("fno"))
                _saveid = CStr(ds.Tables(0).Rows(i)("name"))
                Dim _fno As Integer = LayerObjectClass.GetFNO(fno)
                ' Pairs the saved name with the number returned by LayerObjectClass.GetFNO, but
                ' stores the raw fno as the value. For example, name "A" with a GetFNO result of
                ' 12 gives the key "A,12".
                Dim key As String = _saveid & "," & _fno

                ' Checking the list first also keeps zffnocol.Add from failing on a duplicate key.
                If Not ListZF.Items.Contains(key) Then
                    ListZF.Items.Add(key)
                    zffnocol.Add(fno, key)
                End If
            Next
        End If
    End Sub

    Private Sub Load_listzl()
        Dim strsql As String = "select * from CAD_Save_fno where gj_name=? and isline=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        ''获取下拉框数据
        If g_db.QueryInterfacePara(strsql, ds, "查询保存CAD图层出错") = False Then Return
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return
            Dim _saveid As String = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim fno As Integer = CInt(ds.Tables(0).Rows(i)("fno"))
                _saveid = CStr(ds.Tables(0).Rows(i)("name"))
                Dim _fno As Integer = LayerObjectClass.GetFNO(fno)
                Dim key As String = _saveid & "," & _fno
                If Not ListZL.Items.Contains(key) Then
                    ListZL.Items.Add(key)
                    zlfnocol.Add(fno, key)
                End If
            Next
        End If
    End Sub

    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        index = 0
        Tiqu(ListZF, zffnocol)
    End Sub

    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        index = 1
        Tiqu(ListZL, zlfnocol)
    End Sub

    ''' <summary>
    ''' Shows every layer the database marks as shown and limits selection to those layers. It then
    ''' hides layers already in fnoCol so they cannot be picked again, and switches mcdConver to
    ''' staType 1.
    ''' </summary>
    Private Sub Tiqu(ByVal list As ListBox, ByVal fnoCol As Collection)
        pub_fnos.Clear()
        Get_Visiable_fno()
        Set_fno_visiable(visiableFno, True)

        If index = 0 Then
            ' If the query fails or no layer is marked shown, the method stops here. The layers
            ' were already made visible, but staType and the already chosen layers stay as they
            ' were.
            If SetInitState("请提取门窗洞标注的图层") = False Then Return
        Else
            If SetInitState("请提取门窗洞边线的图层") = False Then Return
        End If
        Dim _layerobj As New GLayer
        Dim fno As Integer
        For i As Integer = 1 To fnoCol.Count
            fno = fnoCol.Item(i)
            CadObj.GetLayerInfo(fnoCol.Item(i), _layerobj)
            _layerobj.Visiable = False
            CadObj.SetLayerInfo(fnoCol.Item(i), _layerobj)
        Next
        mcdConver.staType = 1
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Records each distinct selected layer in pub_fnos, keyed by its number's text. It hides that
    ''' layer so the user sees it was taken; nothing is added to the lists here.
    ''' </summary>
    Public Sub LeftClickTiqu()
        Me.CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFno.Length = 0 Then Return
        Dim _layerobj As New GLayer
        Dim i As Integer

        For i = 0 To CadObj.SelectFno.Length - 1
            If Not pub_fnos.Contains(CadObj.SelectFno(i)) Then
                pub_fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
            End If
            CadObj.GetLayerInfo(CadObj.SelectFno(i), _layerobj)
            _layerobj.Visiable = False
            CadObj.SetLayerInfo(CadObj.SelectFno(i), _layerobj)
        Next

        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Gathers the distinct layers of the current selection into the list chosen by index. It then
    ''' hides every database-shown layer and re-shows only the layers in both lists, leaving just
    ''' the chosen layers on screen.
    ''' </summary>
    Public Sub RightClickTiqu()
        Me.CadObj.GetSelectedObj()
        Dim fno As Integer
        Dim cols As New Collection
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            Dim i As Integer
            For i = 0 To CadObj.SelectFno.Length - 1
                ' cols is keyed by the layer number so a layer with many selected objects is added
                ' once.
                If cols.Contains(CadObj.SelectFno(i)) = False Then
                    cols.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                End If
            Next
        End If

        Dim _saveid As String = ""
        Dim key As String

        For j As Integer = 1 To cols.Count
            fno = Func.LayerObjectClass.GetFNO(CType(cols.Item(j), Integer))
            _saveid = Me.GetlayerNameBYfno(fno)
            ' As in Load_listzf, the key uses the GetFNO number while the stored value is the raw
            ' selected layer number. If the name lookup fails, the key starts with a comma, e.g.
            ' ",12".
            key = _saveid & "," & fno
            If Me.index = 0 Then
                If Not ListZF.Items.Contains(key) Then
                    ListZF.Items.Add(key)
                    zffnocol.Add(CInt(cols.Item(j)), key)
                End If
            Else
                If Not ListZL.Items.Contains(key) Then
                    ListZL.Items.Add(key)
                    zlfnocol.Add(CInt(cols.Item(j)), key)
                End If
            End If
        Next

        Get_Visiable_fno()
        ' All database-shown layers are hidden first so that the two loops below leave only the
        ' chosen layers visible.
        Set_fno_visiable(visiableFno, False)

        Dim _layerobj As New GLayer
        For j As Integer = 1 To zffnocol.Count
            fno = CInt(zffnocol.Item(j))
            CadObj.GetLayerInfo(fno, _layerobj)
            _layerobj.Visiable = True
            CadObj.SetLayerInfo(fno, _layerobj)
        Next
        For j As Integer = 1 To zlfnocol.Count
            fno = CInt(zlfnocol.Item(j))
            CadObj.GetLayerInfo(fno, _layerobj)
            _layerobj.Visiable = True
            CadObj.SetLayerInfo(fno, _layerobj)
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
    ''' Removes only the selected entry, first from the collection by its key text, then from the
    ''' list box.
    ''' </summary>
    Private Sub ShangChu(ByVal list As ListBox, ByVal fnoCol As Collection)
        If list.SelectedIndex < 0 Then Return
        Dim str As String = list.Items.Item(list.SelectedIndex)
        If fnoCol.Contains(str) Then
            fnoCol.Remove(str)
        End If

        list.Items.RemoveAt(list.SelectedIndex)
    End Sub
    Private Sub ShangChuAll(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Always removes item 0 until the list is empty, dropping each matching key from fnoCol on
        ' the way.
        While (Not list.Items Is Nothing AndAlso list.Items.Count <> 0)
            Dim str As String = list.Items.Item(0)
            If fnoCol.Contains(str) Then
                fnoCol.Remove(str)
            End If
            list.Items.RemoveAt(0)
        End While

    End Sub

    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        ' Needs at least one edge layer in both list and collection and at least one label entry.
        ' Conversion would have no source or target otherwise.
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 OrElse ListZF.Items.Count = 0 Then
            MsgBox("门窗洞标注图层或者边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim pro As New MarqueeProgressClass
        Try
            pro.StartProgress("正在进行门窗洞转化")
            mStr = Trim(TextM.Text)
            ccStr = Trim(TextC.Text)
            dStr = Trim(TextD.Text)
            pcStr = Trim(TextPC.Text)
            ' False means every object on each label layer is scanned, not just the current
            ' selection.
            GetMCDSign(False)
            MCDChangle()
        Finally
            Me.ClearData()
            pro.EndProgress()
        End Try
        ' changleDone is false only when MCDChangle stopped for lack of a floor plan paper. No
        ' success message appears in that case.
        If changleDone Then MsgBox("转化门窗洞完成", MsgBoxStyle.Information, "转化完成")
        CadObj.PanelDraw.Focus()
    End Sub

    ''' <summary>
    ''' Only captures the four expressions and arms window selection (staType 3). ChuanKouChangle
    ''' does the conversion once the user has selected.
    ''' </summary>
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 OrElse ListZF.Items.Count = 0 Then
            MsgBox("门窗洞标注图层或者边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If
        mStr = Trim(TextM.Text)
        ccStr = Trim(TextC.Text)
        dStr = Trim(TextD.Text)
        pcStr = Trim(TextPC.Text)
        SetInitStateByChuangKou()
        mcdConver.staType = 3
    End Sub
    ''' <summary>
    ''' Copies the current selection into selectFno/selectFid and converts only the label objects
    ''' inside it. The expressions come from the last BtnSelect_Click.
    ''' </summary>
    Public Sub ChuanKouChangle()
        CadObj.GetSelectedObj()
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid

        Dim pro As New MarqueeProgressClass

        Try
            pro.StartProgress("正在进行门窗洞转化")
            GetMCDSign(True)
            MCDChangle()
        Finally
            Me.ClearData()
            pro.EndProgress()
        End Try
    End Sub
    ''' <summary>
    ''' Arms a left/right click tool with staType 2 after the same checks as BtnChange_Click.
    ''' </summary>
    Private Sub BtnPointChangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPointChangle.Click
        If ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 OrElse ListZF.Items.Count = 0 Then
            MsgBox("门窗洞标注图层或者边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If
        mStr = Trim(TextM.Text)
        ccStr = Trim(TextC.Text)
        dStr = Trim(TextD.Text)
        pcStr = Trim(TextPC.Text)
        SetInitStateByPointChangle()
        mcdConver.staType = 2
    End Sub

    Public Sub PointChangle(ByVal pt As PointDouble)


    End Sub
    Dim changleDone As Boolean = False
    ''' <summary>
    ''' 进行门窗洞转化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MCDChangle()
        ' Finds the floor plan paper for the current paper's layerfrom. A paperid of 0 means none
        ' is set, so conversion is refused.
        Dim layerfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer = PaperClass.GetPaperId("建筑平面图", layerfrom)
        changleDone = False
        If paperid = 0 Then
            MsgBox("该楼层的建筑平面图未设置", vbInformation, "信息提示")
            Return
        End If
        ' Set before the converter runs, so an exception inside it leaves this true, but the
        ' message in BtnChange_Click is then never reached.
        changleDone = True
        Dim mcdChanggle As New MCDChangleClass
        mcdChanggle.CadObj = Me.CadObj
        mcdChanggle.ReckonObj = Me.ReckonObj
        mcdChanggle.ProjectPath = Me.ReckonObj.ProjectPath
        mcdChanggle.paperid = paperid
        mcdChanggle.Init()
        ' The converter receives the four label collections plus the edge layers. The annotation
        ' layers are not passed, since their objects are already resolved into mCol and the
        ' others.
        mcdChanggle.SetCol(mCol, cCol, dCol, pcCol, zlfnocol)

        ' A new CAD step is opened before any edits, as RightClickDelete also does before
        ' deleting.
        CadObj.NewStep()

        mcdChanggle.MCDChangle()

        CadObj.Repaint(1)
        CadObj.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' With bn False, every object on each annotation layer is analysed. With bn True, only
    ''' selected objects whose layer equals that annotation layer are used, pairing selectFno(j)
    ''' with selectFid(j).
    ''' </summary>
    Private Sub GetMCDSign(ByVal bn As Boolean)
        Dim fid() As Integer = Nothing
        Dim fno As Integer
        For i As Integer = 1 To zffnocol.Count
            fno = CInt(zffnocol.Item(i))
            If bn = False Then
                CadObj.GetAllObjs(fno, fid)
                If Not fid Is Nothing AndAlso fid.Length <> 0 Then
                    For j As Integer = 0 To fid.Length - 1
                        BzAnalysis(fno, fid(j))
                    Next
                End If
            Else
                If Not selectFno Is Nothing AndAlso selectFno.Length <> 0 Then
                    For j As Integer = 0 To selectFno.Length - 1
                        If selectFno(j) = fno Then
                            BzAnalysis(fno, selectFid(j))
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only text objects are considered. The record's caption is tested against each non-empty
    ''' expression independently, so one label can land in several collections.
    ''' </summary>
    Private Sub BzAnalysis(ByVal fno As Integer, ByVal fid As Integer)
        Dim _text As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim _mdr As New GraphyRec
        CadObj.GetRecByfid(fno, fid, _mdr)
        Dim _fno As New gjfnofid
        _fno.fno = fno
        _fno.fid = fid

        If TypeOf (_text) Is TextObjectBlock Then
            If (Not pcStr Is Nothing) Then
                ' For example, with pcStr "PC" and ccStr "C", the caption "PC1521" contains both,
                ' so it is added to pcCol and to cCol.
                If pcStr <> "" AndAlso _mdr.caption.Contains(pcStr) Then
                    pcCol.Add(_fno)
                End If
            End If

            If (Not mStr Is Nothing) Then
                If mStr <> "" AndAlso _mdr.caption.Contains(mStr) Then
                    mCol.Add(_fno)
                End If
            End If

            If (Not ccStr Is Nothing) Then
                If ccStr <> "" AndAlso _mdr.caption.Contains(ccStr) Then
                    cCol.Add(_fno)
                End If
            End If

            If (Not dStr Is Nothing) Then
                If dStr <> "" AndAlso _mdr.caption.Contains(dStr) Then
                    dCol.Add(_fno)
                End If
            End If

        End If
    End Sub

    Private Sub SetLayer()
        Dim strsql As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        Dim fno As Integer
        Dim layername As String = ""
        Dim filename As String = ""
        For j As Integer = 1 To zffnocol.Count
            fno = LayerObjectClass.GetFNO(CInt(zffnocol.Item(j)))
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "图层处理", CommandType.Text)

            Dim _layerobj As New GLayer
            CadObj.GetLayerInfo(CInt(zffnocol.Item(j)), _layerobj)
            _layerobj.Visiable = False
            CadObj.SetLayerInfo(CInt(zffnocol.Item(j)), _layerobj)
        Next
        For j As Integer = 1 To zlfnocol.Count
            fno = LayerObjectClass.GetFNO(CInt(zlfnocol.Item(j)))
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(strsql, True, "图层处理", CommandType.Text)

            Dim _layerobj As New GLayer
            CadObj.GetLayerInfo(CInt(zlfnocol.Item(j)), _layerobj)
            _layerobj.Visiable = False
            CadObj.SetLayerInfo(CInt(zlfnocol.Item(j)), _layerobj)
        Next
    End Sub

    ''' <summary>
    ''' Returns False on a failed query or an unknown layer, leaving the ByRef arguments unchanged.
    ''' Otherwise it gives the first matching row's layer name and file name.
    ''' </summary>
    Private Function GetlayerNameBYfno(ByVal fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        Dim strsql As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(strsql, ds, "查询实际图层信息不成功") Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return False
        layername = CStr(ds.Tables(0).Rows(0)(0))
        filename = CStr(ds.Tables(0).Rows(0)(1))
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string when the query fails or no row matches. Callers then build keys and
    ''' saved names from it without checking.
    ''' </summary>
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        Dim strsql As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(strsql, ds, "查询实际图层信息不成功") Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Return CStr(ds.Tables(0).Rows(0)(0))
    End Function
    Private Sub SetInitStateByNone()
        CadObj.ClearSelected(True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(TipType.StatusText, "", "")
        CadObj.SetStatusTip("")
    End Sub

    Private Function SetInitState(ByVal str As String) As Boolean
        Dim fnos() As Integer
        ' Lists the layers whose prj_layerCAD_set entry has layershow=1. These become the only
        ' layers the selection tool accepts.
        Dim strsql As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, ds, "查询fno出错") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        ReDim fnos(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Layer numbers are offset per paper. With CADpaperid 3 and a stored fno of 12, the
            ' tool gets 300012, which is the same formula Get_Visiable_fno uses.
            fnos(i) = CADpaperid * 100000 + CInt(ds.Tables(0).Rows(i)(0))
        Next
        CadObj.SetTool(ToolInfo.SelectObj, fnos, True)
        CadObj.SetCursor(CursorType.Cross)
        CadObj.SetTipInfo(TipType.StatusText, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function

    ''' <summary>
    ''' Builds one array from both lists, annotation layers first, growing it by one slot per item.
    ''' Window selection can then hit labels and edges alike.
    ''' </summary>
    Private Function SetInitStateByChuangKou() As Boolean
        Dim fnos() As Integer = Nothing
        Dim i As Integer
        If Not zffnocol Is Nothing AndAlso zffnocol.Count <> 0 Then
            For i = 1 To zffnocol.Count
                If fnos Is Nothing Then
                    ReDim Preserve fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                ' After each ReDim the new last slot is filled, so after three items fnos holds
                ' indexes 0 to 2.
                fnos(fnos.Length - 1) = zffnocol.Item(i)
            Next
        End If

        If Not zlfnocol Is Nothing AndAlso zlfnocol.Count <> 0 Then
            For i = 1 To zlfnocol.Count
                If fnos Is Nothing Then
                    ReDim Preserve fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = zlfnocol.Item(i)
            Next
        End If

        ' If both lists were empty, fnos would stay Nothing. The button handler rules this out
        ' before calling.
        CadObj.SetTool(ToolInfo.SelectObj, fnos, True)
        CadObj.SetCursor(CursorType.Cross)
        CadObj.SetTipInfo(TipType.StatusText, "请选择转化范围", "")
        CadObj.ClearSelected(True)
        Return True
    End Function

    Private Sub SetInitStateByPointChangle()
        CadObj.SetTool(ToolInfo.LeftRight, Nothing, True)
        CadObj.SetCursor(CursorType.Hand)
        CadObj.SetTipInfo(TipType.StatusText, "请左键点击要转化的门窗洞", "")
        CadObj.ClearSelected(True)
    End Sub


    ''' <summary>
    ''' Restores visibility of the layers recorded at the last extraction and saves both lists. It
    ''' then hands mcdConver back to its reset state.
    ''' </summary>
    Private Sub ChangleMCDForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If closedBn Then Return
        closedBn = True

        Set_fno_visiable(visiableFno, True)
        visiableFno.Clear()
        CadObj.Repaint(1)

        ' Saving happens on every close, so removals made with the delete buttons also persist.
        Me.Set_Save_cad_fno()

        mcdConver.ResetState()
    End Sub




    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub Set_Save_cad_fno()
        ' Old rows for this gj_name are deleted first, so the table then holds exactly the current
        ' lists.
        Func.DBOperationClass.Delete_CAD_Save_fno_bygjname(save_gj_name)

        Dim fno As Integer
        ' Row ids are taken sequentially from the table's next id, incremented once per inserted
        ' row across both lists.
        Dim _saveid As Integer = Func.DBOperationClass.GetTableNextID("CAD_Save_fno")


        Dim cols As New Collection
        For i As Integer = 1 To zffnocol.Count
            fno = CInt(zffnocol.Item(i))
            Dim _fno As Integer = Func.LayerObjectClass.GetFNO(fno) ''实际图层
            Dim _saveid2 As String = Me.GetlayerNameBYfno(_fno) ''实际图层名称

            ' cols is keyed by the layer number text so a layer appearing twice in one list is
            ' saved once. It is cleared between lists so a layer can be saved as both a label and
            ' an edge layer.
            If cols.Contains(fno) Then Continue For
            Func.DBOperationClass.Insert_CAD_Save_fno(_saveid, save_gj_name, fno, _saveid2, 1, 0)
            cols.Add(fno, CStr(fno))
            _saveid += 1
        Next
        cols.Clear()
        For i As Integer = 1 To zlfnocol.Count
            fno = CInt(zlfnocol.Item(i))
            Dim _fno As Integer = Func.LayerObjectClass.GetFNO(fno)
            Dim _saveid2 As String = Me.GetlayerNameBYfno(_fno)

            If cols.Contains(fno) Then Continue For

            Func.DBOperationClass.Insert_CAD_Save_fno(_saveid, save_gj_name, fno, _saveid2, 0, 1)
            cols.Add(fno, CStr(fno))
            _saveid += 1
        Next

    End Sub

    Private Sub Get_Visiable_fno()
        Me.visiableFno.Clear()
        Dim strsql As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b  where a.fileName=b.filename and a.layername=b.layername and a.layershow=1"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strsql, ds, "查询显示的CAD图层出错") = False Then Return
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Offsets each stored fno by 100000 per paper, matching SetInitState, so the
                ' numbers can be passed straight to GetLayerInfo/SetLayerInfo.
                Dim _fno As Integer = CInt(ds.Tables(0).Rows(i)(0)) + 100000 * CADpaperid
                visiableFno.Add(_fno)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Does nothing for a missing or empty collection. Each layer is read into a fresh GLayer so no
    ''' state carries over between layers.
    ''' </summary>
    Private Sub Set_fno_visiable(ByVal col As Collection, ByVal bn As Boolean)
        If col Is Nothing Then Return
        If col.Count = 0 Then Return
        Dim _layerobj As GLayer
        For i As Integer = 1 To col.Count
            _layerobj = New GLayer
            CadObj.GetLayerInfo(CInt(col.Item(i)), _layerobj)
            _layerobj.Visiable = bn
            CadObj.SetLayerInfo(CInt(col.Item(i)), _layerobj)
        Next
    End Sub

    ''' <summary>
    ''' Toggles the settings panel. isSheZhi true collapses it, then the flag flips for the next
    ''' click.
    ''' </summary>
    Private Sub BtnSheZhi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSheZhi.Click
        If isSheZhi Then
            SplitZong.Panel2Collapsed = True
        Else
            SplitZong.Panel2Collapsed = False
        End If

        isSheZhi = Not isSheZhi
    End Sub

    Private Sub BtnCheXiao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheXiao.Click
        CadObj.UnDo()
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        SetDeleteState()
    End Sub

    ''' <summary>
    ''' Restricts selection to the three door layer numbers CadObj.GetRealFno derives for the floor
    ''' plan paper. It arms delete mode with staType 4.
    ''' </summary>
    Private Sub SetDeleteState()
        Dim layerfrom As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer = PaperClass.GetPaperId("建筑平面图", layerfrom)

        Dim fno(2) As Integer
        fno(0) = CadObj.GetRealFno(paperid, DoorClass.MCNO)
        fno(1) = CadObj.GetRealFno(paperid, DoorClass.MCNO1)
        fno(2) = CadObj.GetRealFno(paperid, DoorClass.MFCNO)
        CadObj.SetTool(ToolInfo.SelectObj, fno, True)
        CadObj.SetCursor(CursorType.Cross)
        CadObj.SetTipInfo(TipType.StatusText, "选择门窗", "")
        CadObj.ClearSelected(True)
        mcdConver.staType = 4
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' For each selected object, its fid is deleted from the three layer numbers
    ''' LayerObjectClass.Swalefno derives from the selected layer with MCNO, MCNO1 and MFCNO. All
    ''' deletions follow a single NewStep.
    ''' </summary>
    Public Sub RightClickDelete()
        CadObj.GetSelectedObj()

        If Not CadObj.SelectFid Is Nothing Then
            CadObj.NewStep()
            For j As Integer = 0 To CadObj.SelectFid.Length - 1
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(j), DoorClass.MCNO), CadObj.SelectFid(j))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(j), DoorClass.MCNO1), CadObj.SelectFid(j))
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(j), DoorClass.MFCNO), CadObj.SelectFid(j))
            Next
        End If
        CadObj.ClearSelected(True)
    End Sub


End Class
