' Drives the column (柱) conversion window over a CAD drawing. The user first picks which CAD
' layers hold column labels and which hold column outlines, then converts the whole drawing, a box
' selection or a single clicked point into column objects on the floor's column-grid paper. The
' picked layers live in zffnocol and zlfnocol, keyed by the "name,number" strings shown in ListZF
' and ListZL, and are reloaded from the CAD_Save_fno table on load and written back on close.
' Every conversion first gathers edge entities (GetZL) and label texts (GetZSign), then hands
' zbzcol and zlinecol to ComPoleClass or PointComPoleClass and on to PoleChangleClass. The public
' handlers are reached through the shared zuChangle object, whose staType this form sets to select
' the active mode.
Imports System.Windows.Forms
Imports SolvoTixLib.DbClass
Imports Func
Imports CadLib
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Extractor
Imports System.Math
'提取，切换，转化的

Public Class PoleForm
    Public CadObj As CadLib.CadCore '这个是调用那个层窗体的Set方法得到的cad对象引用
    ''' <summary>
    ''' Selects which target RightClickTiqu fills: 0 means the label layers (ListZF/zffnocol), and
    ''' any other value means the edge layers (ListZL/zlfnocol). It is set by the two extract
    ''' buttons.
    ''' </summary>
    Dim index As Integer = 0
    Public ReckonObj As ReckonFormClass '这个是调用那个层窗体的Set方法得到的计算对象引用

    Public zuChangle As ZuChangleClass '打开的组转化窗口

    ''' <summary>
    ''' Values are layer numbers as CadObj reports them, the same numbers later passed to
    ''' GetLayerInfo. Keys are the "name,number" strings displayed in ListZF, which is what lets
    ''' ShangChu remove an entry by its list text.
    ''' </summary>
    Dim zffnocol As New Collection  '提取的柱标注的所有图层fno集合
    Dim zlfnocol As New Collection '提取的柱边线图层集合

    ''' <summary>
    ''' Parallel arrays copied from CadObj in ChuanKouChangle: selectFno(k) and selectFid(k)
    ''' describe the same selected entity. GetZL and GetZSign read them only when called with True.
    ''' </summary>
    Dim selectFno() As Integer = Nothing '框选中的fno集合
    Dim selectFid() As Integer = Nothing '框选中的Fid集合

    ''' <summary>
    ''' Filled by SelectText with those grouped texts that contain one of the user's prefixes. It is
    ''' passed to both ComPoleClass and PointComPoleClass.
    ''' </summary>
    Dim zbzcol As New Collection '整理完的柱标注集合--------柱转化后的标注
    ''' <summary>
    ''' Holds one gjfnofid (layer number plus entity id) per edge entity and is rebuilt by GetZL
    ''' before every conversion.
    ''' </summary>
    Dim zlinecol As New Collection '整理完的柱边线集合-------柱转化后的边线
    ''' <summary>
    ''' Receives segments from GetUnionLine and is handed unchanged to the conversion classes
    ''' alongside zbzcol and zlinecol.
    ''' </summary>
    Dim zbzLineCol As New Collection '记录所有的标注里面的边线

    ''' <summary>
    ''' textKeyCol and textCol are the inputs of ComTextClass, and ComTextCol is its output.
    ''' GetZSign clears all three before and after each run.
    ''' </summary>
    Dim ComTextCol As New Collection '标注组合后的数据
    Dim textKeyCol As New Collection '字符按包含关系整理出来的关键集合
    Dim textCol As New Collection '同一关键里面的所有文字

    ''' <summary>
    ''' Component name used as the gj_name value in CAD_Save_fno, so loading, deleting and saving
    ''' all touch only this component's rows.
    ''' </summary>
    Dim save_gj_name As String = "柱"

    Dim pub_fnos As New Collection '记录所有的更改过的FNO；里面的整数--原始的fno图层编号：int型：2；不包含楼层：而（3*100000+2）只是存储的时候有楼层
    ''' <summary>
    ''' Numbers of every layer flagged layershow=1, refreshed by Get_Visiable_fno and used to show
    ''' or hide them as a group. Entries are stored without keys.
    ''' </summary>
    Dim visiableFno As New Collection

    ''' <summary>
    ''' Guard so the closing work in PoleForm_FormClosed runs at most once.
    ''' </summary>
    Public closedBn As Boolean = False

    ''' <summary>
    ''' Toggled by BtnSheZhi_Click; True means the next toggle collapses the settings panel.
    ''' </summary>
    Private isSheZhi As Boolean = True '是否显示设置部分

    ''' <summary>
    ''' Must be called before the form is shown, since loading, extraction and every conversion path
    ''' use CadObj, ReckonObj and zuChangle.
    ''' </summary>
    Sub Init(ByVal cad As CadLib.CadCore, ByVal Reckon As ReckonFormClass, ByVal zuchangle As ZuChangleClass)
        Me.CadObj = cad
        Me.ReckonObj = Reckon
        Me.zuChangle = zuchangle
    End Sub

    '自定义，用于加载窗体
    Private Sub PoleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Picks the third entry of cmbNoNameZH as the default naming option, which is later passed
        ' to ChanglePole.
        Me.cmbNoNameZH.SelectedIndex = 2

        ' Calling the toggle while isSheZhi is still True collapses the settings panel at start
        ' and leaves isSheZhi False, so the user's first click expands it.
        BtnSheZhi_Click(Nothing, Nothing)

        ' Restores the label and edge layer lists that Set_Save_cad_fno wrote when the form last
        ' closed.
        Load_listzf()
        Load_listzl()

    End Sub

    '自定义，用于加载上一次保存的的柱的标注的图层list集合控件；并且将fno加载入集合中
    Private Sub Load_listzf()
        ' Rows with isbz=1 are the label layers; the query is parameterized on save_gj_name so
        ' other components' rows are ignored.
        Dim strSql As String = "select * from CAD_Save_fno where gj_name=? and isbz=1" '表示是标注
        Dim fno As Integer
        Dim name As String
        Dim actfno As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        ' On query failure the list simply stays empty; the ds check then covers a successful call
        ' that returned no DataSet.
        If Not g_db.QueryInterfacePara(strSql, ds, "查询保存CAD图层出错") Then Return
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return

            name = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                fno = ds.Tables(0).Rows(i).Item("fno")
                name = ds.Tables(0).Rows(i).Item("name")
                actfno = LayerObjectClass.GetFNO(fno)

                ' The list text is "layer name,number", and the same string becomes the Collection
                ' key. The Contains check stops a repeated row from hitting the duplicate-key
                ' error that Collection.Add raises.
                Dim str As String = name & "," & actfno

                If Not Me.ListZF.Items.Contains(str) Then
                    Me.ListZF.Items.Add(str)
                    Me.zffnocol.Add(fno, str)
                End If
            Next

            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    '自定义，用于加载上一次保存的的柱的边线的图层list集合控件；并且将fno加载入集合中
    Private Sub Load_listzl()
        ' Same flow as Load_listzf, but reads edge layers (isline=1) into ListZL and zlfnocol.
        Dim strSql As String = "select * from CAD_Save_fno where gj_name=? and isline=1" '表示是边线
        Dim fno As Integer
        Dim name As String
        Dim actfno As Integer

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.save_gj_name, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        If Not g_db.QueryInterfacePara(strSql, ds, "查询保存CAD图层出错") Then Return
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return

            name = ""
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                fno = ds.Tables(0).Rows(i).Item("fno")
                name = ds.Tables(0).Rows(i).Item("name")
                actfno = LayerObjectClass.GetFNO(fno)

                Dim str As String = name & "," & actfno

                If Not Me.ListZL.Items.Contains(str) Then
                    Me.ListZL.Items.Add(str)
                    Me.zlfnocol.Add(fno, str)
                End If
            Next

            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    '提取柱标注的图层
    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        ' Remembered for RightClickTiqu, which uses it to decide which list receives the picked
        ' layers.
        index = 0

        Me.Tiqu(ListZF, zffnocol)
    End Sub
    '提取柱边线图层
    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        index = 1

        Me.Tiqu(ListZL, zlfnocol)
    End Sub
    '自定义，用于提取时，将施工图所有图层显示，并且指定层为可见，同时控制图层list控件
    Private Sub Tiqu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' pub_fnos collects the layers hidden by left clicks during this extraction session, so it
        ' must start empty.
        Me.pub_fnos.Clear()
        Me.Get_Visiable_fno() '得到集合，里面有所有显示的cad图层的fno，自包含了cad楼层
        ' Shows every layer flagged layershow=1 so the user can pick from the whole drawing.
        Me.Set_fno_visiable(Me.visiableFno, True)

        If index = 0 Then
            ' SetInitState returns False when the layer query fails or no layer is flagged as
            ' shown. In that case the method stops here and the already-extracted layers are not
            ' hidden.
            If Not SetInitState("请提取柱标注的图层") Then Return
        Else
            If Not SetInitState("请提取柱边线的图层") Then Return
        End If

        Dim fno As Integer

        ' Hides the layers already in the target collection so the user cannot pick them a second
        ' time.
        Dim layer As New GLayer
        For i As Integer = 1 To fnoCol.Count Step 1
            fno = fnoCol(i)
            CadObj.GetLayerInfo(fnoCol(i), layer)
            layer.Visiable = False
            CadObj.SetLayerInfo(fnoCol(i), layer)
        Next

        ' staType 1 is extraction; this form also uses 2 for point conversion, 3 for box
        ' conversion and 4 for deletion.
        zuChangle.staType = 1

        CadObj.Repaint(1)
    End Sub

    Private Sub sadf()
    End Sub
    '每点击一次左键，便调用一次
    '将CAD的selectFNO提取到pub_fnos集合中，供提取完毕后调用Get_Visiable_fno函数使用
    '之后将selectFNO（所有的）图层设置为不可见，同时控制图层list控件
    '将selectfno集合中的fno放到Pub_fnos中；并且将selectFno中的图层设置为不可见
    Public Sub LeftClickTiqu()
        ' GetSelectedObj refreshes CadObj.SelectFno and SelectFid from the current selection, and
        ' both are read right after.
        Me.CadObj.GetSelectedObj()

        If Me.CadObj.SelectFno Is Nothing OrElse Me.CadObj.SelectFno.Length = 0 Then Return
        '将cad的selectFNO提取到pub_fnos集合中，供提取完毕后调用Get_Visiable_fno函数使用
        Dim lyr As New GLayer
        For i As Integer = 0 To Me.CadObj.SelectFno.Length - 1
            ' Collection.Contains works on string keys, so the number is matched against its own
            ' ToString key. For example, layer 300002 is stored once under "300002" however many
            ' of its entities are clicked.
            If Not pub_fnos.Contains(CadObj.SelectFno(i)) Then pub_fnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i).ToString)
            CadObj.GetLayerInfo(Me.CadObj.SelectFno(i), lyr)
            ' Hiding the picked layer gives immediate feedback and keeps further clicks from
            ' selecting it again.
            lyr.Visiable = False
            CadObj.SetLayerInfo(Me.CadObj.SelectFno(i), lyr)
        Next

        CadObj.Repaint(1)
    End Sub
    '右击一次左键，便调用一次
    '将右击range确定的图层从pub_fnos中除去，使图层恢复显示的时候不被控制
    '以控制图层list控件
    '将cad中所有的要恢复显示的图层-pub_fno中含有的所有项如果不为0则恢复图层
    Public Sub RightClickTiqu()
        Me.CadObj.GetSelectedObj()
        Dim fno As Integer
        ' Collects the distinct layer numbers under the current selection, keyed by their string
        ' form as in LeftClickTiqu.
        Dim pub_fnos As New Collection
        If Me.CadObj.SelectFno IsNot Nothing AndAlso Me.CadObj.SelectFno.Length <> 0 Then
            For n As Integer = 0 To Me.CadObj.SelectFno.Length - 1 Step 1
                If Not pub_fnos.Contains(CadObj.SelectFno(n)) Then pub_fnos.Add(CadObj.SelectFno(n), CadObj.SelectFno(n).ToString)
            Next
        End If

        Dim name As String = "" '此图层的名称
        Dim actfno As Integer

        Dim str As String

        For i As Integer = 1 To pub_fnos.Count Step 1
            fno = pub_fnos(i)
            actfno = LayerObjectClass.GetFNO(fno)

            ' The name lookup uses the GetFNO result. A layer with no row yields an empty name,
            ' giving a list entry such as ",12".
            name = GetlayerNameBYfno(actfno)

            str = name & "," & actfno

            If Me.index = 0 Then
                If Not Me.ListZF.Items.Contains(str) Then
                    Me.ListZF.Items.Add(str)
                    ' The Collection value is the number as selected, while the list text shows
                    ' the GetFNO result.
                    Me.zffnocol.Add(pub_fnos(i), str)
                End If
            Else
                If Not Me.ListZL.Items.Contains(str) Then
                    Me.ListZL.Items.Add(str)
                    Me.zlfnocol.Add(pub_fnos(i), str)
                End If
            End If
        Next

        ' Every shown layer is hidden, and then only the extracted label and edge layers are made
        ' visible again. This leaves a view of exactly what has been extracted.
        Me.Get_Visiable_fno() '得到集合，里面有所有显示的cad图层的fno，自包含了cad楼层
        Me.Set_fno_visiable(Me.visiableFno, False)

        Dim layer As New GLayer
        For i As Integer = 1 To zffnocol.Count
            fno = zffnocol.Item(i)
            CadObj.GetLayerInfo(fno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(fno, layer)
        Next

        For i As Integer = 1 To zlfnocol.Count
            fno = zlfnocol.Item(i)
            CadObj.GetLayerInfo(fno, layer)
            layer.Visiable = True
            CadObj.SetLayerInfo(fno, layer)
        Next

        CadObj.Repaint(1)
    End Sub

    '删除柱标注的图层
    Private Sub BtnDelZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZF.Click
        Me.ShangChu(ListZF, zffnocol)
    End Sub
    '删除柱边线图层,index==1
    Private Sub BtnDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelLine.Click
        Me.ShangChu(ListZL, zlfnocol)
    End Sub

    '清空柱标注所有图层
    Private Sub BtnDelZfAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZfAll.Click
        Me.ShangChuAll(ListZF, zffnocol)
    End Sub
    '清空柱边线所有图层
    Private Sub BtnDelZlAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZlAll.Click
        Me.ShangChuAll(ListZL, zlfnocol)
    End Sub

    '自定义，用于删除控件和list集合中的元素
    Private Sub ShangChu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Does nothing when no row is selected.
        If list.SelectedIndex < 0 Then Return

        ' The displayed text doubles as the Collection key, so removing by it drops the matching
        ' layer number.
        Dim all As String = list.Items.Item(list.SelectedIndex)

        If fnoCol.Contains(all) Then fnoCol.Remove(all)

        list.Items.RemoveAt(list.SelectedIndex)
    End Sub
    '自定义，用于清空控件和list集合中的元素
    Private Sub ShangChuAll(ByVal list As ListBox, ByVal fnoCol As Collection)
        Dim all As String
        ' Repeatedly removes the first row and its key until the list is empty. A row whose key is
        ' missing from the collection is still removed from the list.
        While True
            If list.Items Is Nothing OrElse list.Items.Count = 0 Then Exit While

            all = list.Items.Item(0)

            If fnoCol.Contains(all) Then fnoCol.Remove(all)

            list.Items.RemoveAt(0)
        End While
    End Sub

    '框选转化时，设置cad界面
    '用于清除所有选择的图层；并且设置提示语句，设置鼠标样式
    Private Sub SetInitStateByNone()
        ' Resets selection, cursor, tip and status text to idle values.
        CadObj.ClearSelected(True)

        CadObj.SetCursor(CursorType.Arrow)
        CadObj.SetTipInfo(TipType.Polyline, "", "")
        CadObj.SetStatusTip("")
    End Sub
    '用于设置为框选的状态；设置所有图层可见并且可选取，设置鼠标样式，设置提示语句；参数str：信息提示框里面的内容
    '自定义的一个方法，用于设置可选项，该不可选的让其不可选，该可选的让其可选；并且不能框选出未提取的图层中的cad实体
    Private Function SetInitState(ByVal str As String) As Boolean
        Dim fnos() As Integer

        ' Only layers whose file and layer name match a layershow=1 row in prj_layerCAD_set become
        ' selectable.
        Dim sqlstr As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlstr, ds, "查询fno出错") Then Return False

        '若DS查询结果行数=0，则return false
        If ds.Tables(0).Rows.Count = 0 Then Return False

        ReDim fnos(ds.Tables(0).Rows.Count - 1)
        For counter As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
            ' Builds the number as CADpaperid*100000+fno; for example, paper 2 and fno 15 give
            ' 200015. Get_Visiable_fno uses the same form.
            fnos(counter) = PubModule.CADpaperid * 100000 + CInt(ds.Tables(0).Rows(counter).Item(0))
        Next
        ' The array is passed to SetTool together with the hand cursor and the prompt text given
        ' in str.
        CadObj.SetTool(ToolInfo.None, fnos, True)
        CadObj.SetCursor(CursorType.Hand)
        CadObj.SetTipInfo(TipType.Polyline, str, "")
        CadObj.ClearSelected(True)

        Return True
    End Function

    '窗口选择；设置为窗口选择----------设置光标
    Private Function SetInitStateByChuangKou() As Boolean
        ' Collects the label layers and then the edge layers into one array for SetTool. If both
        ' collections are empty, the array stays Nothing.
        Dim fnos() As Integer = Nothing
        Dim i, j As Integer

        If Me.zffnocol IsNot Nothing AndAlso Me.zffnocol.Count <> 0 Then
            For i = 1 To Me.zffnocol.Count Step 1
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ' ReDim Preserve fnos(fnos.Length) grows the array by one slot: with two
                    ' elements, indices 0..2 exist and the new value goes to index 2.
                    ReDim Preserve fnos(fnos.Length)
                End If

                fnos(fnos.Length - 1) = Me.zffnocol(i)
            Next
        End If

        If Me.zlfnocol IsNot Nothing AndAlso Me.zlfnocol.Count <> 0 Then
            For j = 1 To Me.zlfnocol.Count Step 1
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If

                fnos(fnos.Length - 1) = Me.zlfnocol(j)
            Next
        End If

        CadObj.SetTool(ToolInfo.None, fnos, True)
        CadObj.SetCursor(CursorType.Hand)
        CadObj.SetTipInfo(TipType.Polyline, "请选择转化范围", "")
        CadObj.ClearSelected(True)

        Return True
    End Function

    '点选转化时，设置cad界面
    '设置为点选转化状态，设置所有图层可见并且可选
    Private Sub SetInitStateByPointChangle()
        ' Uses the PointChangePole tool and passes no layer list, unlike the other modes.
        CadObj.SetTool(ToolInfo.PointChangePole, Nothing, True)
        CadObj.SetCursor(CursorType.Normal)
        CadObj.SetTipInfo(TipType.Polyline, "请左键点击要转化的柱", "")
        CadObj.ClearSelected(True)
    End Sub

    '自定义，用于获取真实图层的名字
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        ' Returns "" when the query fails or no row matches; callers put that value straight into
        ' list text and saved rows.
        Dim sqlstr As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, ds, "查询实际图层信息不成功") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""

        Return ds.Tables(0).Rows(0).Item(0)
    End Function

    '组测量标注：组合文字，判断是否为柱编号，存入collection
    '获取柱的标注的集合zbzcol，前期主要用于柱转化时，将标注转化后-------
    '将柱的标注按照所在的组（ComText类型）整理并可选的文本整理成集合放到zbzcol
    Private Sub GetZSign(ByVal bn As Boolean)
        ' All four collections start empty, so a second conversion never mixes in texts from the
        ' previous run.
        Me.zbzcol.Clear()
        Me.ComTextCol.Clear()
        Me.textKeyCol.Clear()
        Me.textCol.Clear()

        Dim fid() As Integer = Nothing
        Dim fno As Integer
        For i As Integer = 1 To Me.zffnocol.Count Step 1
            fno = Me.zffnocol(i)

            ' When bn is False, every entity on each label layer is scanned. When bn is True, only
            ' the selected entities whose layer number equals the current label layer are kept.
            If bn = False Then
                CadObj.GetAllObjs(fno, fid)
                If fid Is Nothing OrElse fid.Length = 0 Then Continue For
                For j As Integer = 0 To fid.Length - 1
                    '将标注并入zbzcol
                    IsAddInZbzcol(fno, fid(j))
                Next
            Else
                If Me.selectFno IsNot Nothing AndAlso Me.selectFno.Length <> 0 Then
                    For k As Integer = 0 To Me.selectFno.Length - 1
                        ' selectFno and selectFid are read at the same index k, so they must have
                        ' the same length.
                        If Me.selectFno(k) = fno Then
                            IsAddInZbzcol(fno, Me.selectFid(k))
                        End If
                    Next
                End If

            End If
        Next

        ' ComTextClass runs on textKeyCol and textCol only when CheckComText is checked, filling
        ' ComTextCol for SelectText to filter.
        If Me.CheckComText.Checked = True Then
            Dim combin As New ComTextClass
            combin.init(Me.textKeyCol, Me.textCol)
            combin.ComText(Me.ComTextCol)
        End If

        Me.SelectText()

        ' The working collections are cleared after SelectText, so only zbzcol carries results on
        ' to conversion.
        Me.ComTextCol.Clear()
        Me.textKeyCol.Clear()
        Me.textCol.Clear()
    End Sub
    '搜索判断可以运用提取文字的标注，用此关键字判断，文字是否包含
    Private Sub SelectText()
        Dim KJs() As String = Nothing '用户输入的框架柱的字符串
        Dim GZs() As String = Nothing
        Dim QZs() As String = Nothing
        Dim QGZs() As String = Nothing

        ' Each array comes back Nothing when its text box is empty.
        GetCaptions(KJs, GZs, QZs, QGZs)  '将txt中的各种字符赋值到指定的字符串集合中

        Dim str As String = ""
        If KJs IsNot Nothing Then
            For k As Integer = 0 To KJs.Length - 1
                str = str & KJs(k) & "、"
            Next
        End If
        If GZs IsNot Nothing Then
            For g As Integer = 0 To GZs.Length - 1
                str = str & GZs(g) & "、"
            Next
        End If
        If QZs IsNot Nothing Then
            For w As Integer = 0 To QZs.Length - 1
                str = str & QZs(w) & "、"
            Next
        End If
        If QGZs IsNot Nothing Then
            For d As Integer = 0 To QGZs.Length - 1
                str = str & QGZs(d) & "、"
            Next
        End If

        ' All prefixes are joined with "、", commas of either width are normalized, and empty
        ' pieces are dropped. For example, KJ "KZ,Z" and GZ "GZ" give str "KZ、Z、GZ、" and strs
        ' {"KZ","Z","GZ"}.
        Dim strs() As String = str.Replace(",", "、").Replace("，", "、").Split(New String() {"、"}, StringSplitOptions.RemoveEmptyEntries)

        For i As Integer = 1 To Me.ComTextCol.Count Step 1
            Dim cText As ComText = Me.ComTextCol.Item(i)

            ' When every text box is empty, strs has no entries and no grouped text reaches
            ' zbzcol.
            If strs Is Nothing OrElse strs.Length = 0 Then Continue For
            For j As Integer = 0 To strs.Length - 1
                ' Substring test, so "KZ1" matches prefix "KZ". Exit For ensures each grouped text
                ' is added once even when several prefixes match.
                If cText.str.Contains(strs(j)) Then
                    Me.zbzcol.Add(cText)
                    Exit For
                End If
            Next
        Next
    End Sub
    '获取所有线的tx属性
    Private Sub GetUnionLine(ByVal obj As UnionBlock)
        ' Walks a UnionBlock recursively through its 1-based data collection, descending into
        ' nested UnionBlocks and skipping other members. Each polyline with n points adds n-1
        ' segments to zbzLineCol; for example, a rectangle stored as 5 points gives 4 segments.
        Dim pts() As PointDouble
        For index As Integer = 1 To obj.data.Count Step 1
            If TypeOf (obj.data(index)) Is PolyLineBlock Then
                pts = DirectCast(obj.data(index), PolyLineBlock).ps

                For i As Integer = 0 To pts.Length - 2 Step 1
                    Dim zbzLine As LineShape = Nothing
                    zbzLine.Pt1 = pts(i)
                    zbzLine.pt2 = pts(i + 1)
                    Me.zbzLineCol.Add(zbzLine)
                Next
            ElseIf TypeOf (obj.data(index)) Is UnionBlock Then
                GetUnionLine(DirectCast(obj.data(index), UnionBlock))
            End If
        Next
    End Sub

    '获取柱边线的集合zlinecol，前期主要用于设置柱转化后的边线，与qingLentlItem、refreshState
    '将柱边线按照类型（GJFNO类型）整理成集合存入zlinecol中
    Private Sub GetZL(ByVal bn As Boolean)
        ' Rebuilt from scratch on each call; bn has the same meaning as in GetZSign.
        Me.zlinecol.Clear()
        Dim fnoFid As New gjfnofid

        Dim fids() As Integer = Nothing
        Dim fno As Integer

        For i As Integer = 1 To Me.zlfnocol.Count Step 1
            fno = Me.zlfnocol(i)

            If bn = False Then
                CadObj.GetAllObjs(fno, fids)
                If fids Is Nothing OrElse fids.Length = 0 Then Continue For

                For j As Integer = 0 To fids.Length - 1 Step 1
                    ' Creates one gjfnofid per edge entity, pairing the layer number with the
                    ' entity id.
                    fnoFid = New gjfnofid
                    fnoFid.fno = fno
                    fnoFid.fid = fids(j)
                    Me.zlinecol.Add(fnoFid)
                Next
            Else
                If Me.selectFno IsNot Nothing AndAlso Me.selectFno.Length <> 0 Then
                    For k As Integer = 0 To Me.selectFno.Length - 1
                        If Me.selectFno(k) = fno Then
                            fnoFid = New gjfnofid
                            fnoFid.fno = fno
                            fnoFid.fid = Me.selectFid(k)
                            Me.zlinecol.Add(fnoFid)
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    '组转化
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        ' Conversion needs at least one edge layer. Label layers may be absent, which just leaves
        ' zbzcol empty.
        If Me.ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("柱边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If

        Dim Progress As New Func.MarqueeProgressClass
        Try
            ' The Finally block ends the progress bar even when a conversion step throws.
            Progress.StartProgress("正在进行柱转化") '开启进度条
            ' Order matters: GetZL and GetZSign must fill their collections before PoleChanelge
            ' reads them.
            GetZL(False) '获取柱边线的集合zlinecol，主要用于设置柱转化后的边线，与qingLentlItem、refreshState

            GetZSign(False) '获取柱的标注的集合zbzcol，主要用于柱转化时，将标注转化后

            PoleChanelge() '柱子转化
        Finally
            Progress.EndProgress()
        End Try
        ' changleDone is set by PoleChanelge and is False when the floor has no column-grid paper;
        ' in that case PoleChanelge has already shown its own message.
        If changleDone Then MsgBox("转化柱子完成", MsgBoxStyle.Information, "转化完成")
        ' Returns keyboard focus to the drawing panel.
        CadObj.PanelDraw.Focus()
    End Sub

    '框选转化
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        If Me.ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("柱边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If
        ' Restricts selection to the extracted label and edge layers. The conversion itself runs
        ' in ChuanKouChangle once a region is chosen.
        SetInitStateByChuangKou() '设置为窗口选择状态
        zuChangle.staType = 3
    End Sub
    '用于根据选择的CAD实体进行转化----调用于zuchange中
    '这是用户框选转化的时候内部的界面处理
    Public Sub ChuanKouChangle()
        ' Snapshots the selection into selectFno/selectFid before GetZL(True) and GetZSign(True)
        ' read it.
        Me.CadObj.GetSelectedObj()
        selectFno = Me.CadObj.SelectFno
        selectFid = Me.CadObj.SelectFid

        Dim Progress As New Func.MarqueeProgressClass
        Try
            Progress.StartProgress("正在进行柱转化")
            GetZL(True)

            GetZSign(True)

            PoleChanelge()
        Finally
            Progress.EndProgress()
        End Try
    End Sub

    '点选转化
    Private Sub BtnPointChangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPointChangle.Click
        If Me.ListZL.Items.Count = 0 OrElse zlfnocol.Count = 0 Then
            MsgBox("柱边线图层没提取", MsgBoxStyle.Information, "提示")
            Return
        End If

        ' Gathers every entity on the extracted layers now, before any point is clicked, so each
        ' later PointChangle call reuses the same zbzcol and zlinecol.
        GetZL(False)
        GetZSign(False)

        SetInitStateByPointChangle() '设置为点选转化状态
        zuChangle.staType = 2
    End Sub

    '从txt文本框中获取各种字符--
    '将各种字符串赋值给指定的空的字符串集合
    Private Sub GetCaptions(ByRef KJs() As String, ByRef GZs() As String, ByRef QZs() As String, ByRef QGZs() As String)
        ' All four outputs are reset first, so an empty box yields Nothing rather than a stale
        ' array.
        KJs = Nothing
        GZs = Nothing
        QZs = Nothing
        QGZs = Nothing

        Dim KJ, GZ, QZ, QGZ As String

        '--------------------------------------框架柱--------------------------------
        If Not txtKJZ.Text = "" Then
            KJ = txtKJZ.Text.Replace(",", "、").Replace("，", "、")
            ' Commas of either width become "、" before splitting. Empty pieces, for example from
            ' "KZ,,Z", are kept as empty strings here.
            KJs = KJ.Split("、")
        End If
        '------------------------------------构造柱------------------------------------
        If Not txtGZZ.Text = "" Then
            GZ = txtGZZ.Text.Replace(",", "、").Replace("，", "、")
            GZs = GZ.Split("、")
        End If
        '--------------------------------------墙柱---------------------------------
        If Not txtQZ.Text = "" Then
            QZ = txtQZ.Text.Replace(",", "、").Replace("，", "、")
            QZs = QZ.Split("、")
        End If
        '----------------------------------------墙构造柱-----------------------------------
        If Not txtQGZZ.Text = "" Then
            QGZ = txtQGZZ.Text.Replace(",", "、").Replace("，", "、")
            QGZs = QGZ.Split("、")
        End If

    End Sub

    '点击后根据pt附近确定是一个柱子，故利用点转化
    Public Sub PointChangle(ByVal pt As CadLib.PointDouble)
        ' Looks up the current floor's column-grid paper ("柱网平面图"). A paper id of 0 means none is
        ' configured, and nothing is converted.
        Dim Reckon_HT As Integer = Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
        Dim paperid As Integer = Func.PaperClass.GetPaperId("柱网平面图", Reckon_HT)
        If paperid = 0 Then
            MsgBox("该楼层的柱网平面图未设置", MsgBoxStyle.Information, "信息提示")
            Return
        Else
            Dim Ccol As Collection = Nothing
            Dim HContents As Collection = Nothing
            Dim clokobj As New PointComPoleClass

            Ccol = New Collection
            HContents = New Collection

            clokobj.CadObj = Me.CadObj '传入CADCore对象
            clokobj.ReckonObj = Me.ReckonObj
            clokobj.ProjectPath = ReckonObj.ProjectPath

            clokobj.paperid = paperid

            ' Unlike PoleChanelge, the clicked point pt is handed in with the collections, so the
            ' combining step also receives the click position.
            clokobj.SetColpt(Me.zbzcol, Me.zlinecol, zbzLineCol, pt)
            clokobj.Init() '初始化操作实体--得到helper集合
            ' PointComPole fills Ccol and HContents. ChanglePole then consumes them with the four
            ' prefix arrays, the BtnIsNeedChangle state and the cmbNoNameZH text.
            clokobj.PointComPole(Ccol, HContents)

            Dim zhuChang As New PoleChangleClass
            zhuChang.CadObj = Me.CadObj
            zhuChang.ReckonObj = Me.ReckonObj
            zhuChang.ProjectPath = ReckonObj.ProjectPath
            zhuChang.paperid = paperid
            zhuChang.Init()

            ' NewStep is called once, before ChanglePole edits the drawing.
            CadObj.NewStep()

            Dim KJs() As String = Nothing
            Dim GZs() As String = Nothing
            Dim QZs() As String = Nothing
            Dim QGZs() As String = Nothing
            GetCaptions(KJs, GZs, QZs, QGZs)
            zhuChang.ChanglePole(Ccol, HContents, KJs, GZs, QZs, QGZs, Me.BtnIsNeedChangle.Checked, Me.cmbNoNameZH.Text)

            ' The repaint and selection clear follow the edit, so the new columns show with
            ' nothing left selected.
            Me.CadObj.Repaint(1)
            Me.CadObj.ClearSelected(True)
        End If
    End Sub

    ''' <summary>
    ''' Result flag of the last PoleChanelge run, read by BtnChange_Click to decide whether to
    ''' report success.
    ''' </summary>
    Dim changleDone As Boolean = False
    '再次添加柱子转化
    '调用的柱子转化的方法，将所有的柱子实体（柱标注实体与边线实体——存于zbzcol与zlinecol）去除转化，在此直接用
    Private Sub PoleChanelge()
        Dim Reckon_HT As Integer = Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
        Dim paperid As Integer = Func.PaperClass.GetPaperId("柱网平面图", Reckon_HT)
        ' Set before the early return, so a missing paper leaves changleDone False.
        changleDone = (paperid <> 0)
        If paperid = 0 Then
            MsgBox("该楼层的柱网平面图未设置", MsgBoxStyle.Information, "信息提示")
            Return
        Else
            Dim Ccol As Collection = Nothing
            Dim HContents As Collection = Nothing
            Dim clokobj As New ComPoleClass

            Ccol = New Collection
            HContents = New Collection

            clokobj.CadObj = Me.CadObj '传入CADCore对象
            clokobj.ReckonObj = Me.ReckonObj
            clokobj.ProjectPath = ReckonObj.ProjectPath

            clokobj.paperid = paperid

            ' Passes zbzcol, zlinecol and zbzLineCol as filled beforehand; ComPole then fills Ccol
            ' and HContents.
            clokobj.SetCol(Me.zbzcol, Me.zlinecol, Me.zbzLineCol)
            clokobj.Init() '初始化操作实体--得到helper集合
            clokobj.ComPole(Ccol, HContents)

            Dim zhuChang As New PoleChangleClass
            zhuChang.CadObj = Me.CadObj
            zhuChang.ReckonObj = Me.ReckonObj
            zhuChang.ProjectPath = ReckonObj.ProjectPath
            zhuChang.paperid = paperid
            zhuChang.Init()

            CadObj.NewStep()

            Dim KJs() As String = Nothing
            Dim GZs() As String = Nothing
            Dim QZs() As String = Nothing
            Dim QGZs() As String = Nothing
            GetCaptions(KJs, GZs, QZs, QGZs)
            ' QGZs is cleared here, so in whole-drawing and box conversion only the frame,
            ' construction and wall column prefixes reach ChanglePole. PointChangle passes all
            ' four.
            QGZs = Nothing
            zhuChang.ChanglePole(Ccol, HContents, KJs, GZs, QZs, QGZs, Me.BtnIsNeedChangle.Checked, Me.cmbNoNameZH.Text)

            Me.CadObj.Repaint(1)
            Me.CadObj.ClearSelected(True)
        End If
    End Sub

    '自定义，设置设备层里面的图层名
    Private Sub SetLayer()
        Dim fno As Integer
        ' Sets layershow to 0 for the file and layer name that the number maps to in
        ' prj_layer_cad.
        Dim sqlstr As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        Dim layername As String = ""
        Dim filename As String = ""

        For i As Integer = 1 To Me.zffnocol.Count Step 1
            ' The name and file lookup use the GetFNO result, while the visibility change below
            ' uses the stored collection value.
            fno = LayerObjectClass.GetFNO(zffnocol.Item(i))

            ' Layers with no prj_layer_cad row are skipped entirely, both in the table and on
            ' screen.
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True, "图层处理", CommandType.Text)

            Dim lyr As New GLayer
            CadObj.GetLayerInfo(Me.zffnocol.Item(i), lyr)
            lyr.Visiable = False
            CadObj.SetLayerInfo(Me.zffnocol.Item(i), lyr)
        Next
        ' Same treatment for the edge layers.
        For i As Integer = 1 To Me.zlfnocol.Count Step 1
            fno = LayerObjectClass.GetFNO(zlfnocol.Item(i))

            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True, "图层处理", CommandType.Text)

            Dim lyr As New GLayer
            CadObj.GetLayerInfo(Me.zlfnocol.Item(i), lyr)
            lyr.Visiable = False
            CadObj.SetLayerInfo(Me.zlfnocol.Item(i), lyr)
        Next
    End Sub

    '自定义，用于获取真实图层的名字layername与文件名filename
    Private Function GetlayerNameBYfno(ByVal fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        ' Overload that returns both names through ByRef. On False, layername and filename are
        ' left unchanged.
        Dim sqlstr As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, ds, "查询实际图层信息不成功") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False

        layername = ds.Tables(0).Rows(0).Item(0)
        filename = ds.Tables(0).Rows(0).Item(1)
        Return True
    End Function

    '关闭窗体
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    '自定义（应为保存的函数）；将cad_save_fno表中的柱所有的数据，即相关的fno进行删除，再把现在list控件的fno加入
    Private Sub Set_Save_cad_fno()
        ' Replace-all save: every row for this component is deleted before the current lists are
        ' reinserted.
        Func.DBOperationClass.Delete_CAD_Save_fno_bygjname(Me.save_gj_name) '删除

        ' The id is fetched once and incremented per inserted row, so the new rows get consecutive
        ' ids.
        Dim id As Integer = Func.DBOperationClass.GetTableNextID("CAD_Save_fno")
        Dim fno As Integer
        Dim actfno As Integer
        Dim name As String
        Dim fno_Col As New Collection '用于放过的fno，若含有相同fno则不再保存入库
        For i As Integer = 1 To Me.zffnocol.Count Step 1
            fno = Me.zffnocol(i)
            actfno = LayerObjectClass.GetFNO(fno)
            name = GetlayerNameBYfno(actfno)

            ' fno_Col skips a layer number already saved in this loop. It is cleared between the
            ' two loops, so one layer can be saved both as a label and as an edge.
            If fno_Col.Contains(fno) Then Continue For

            ' Label rows pass 1,0 in the last two arguments, and edge rows below pass 0,1.
            Func.DBOperationClass.Insert_CAD_Save_fno(id, Me.save_gj_name, fno, name, 1, 0)

            fno_Col.Add(fno, fno)
            id = id + 1
        Next

        fno_Col.Clear()
        For i As Integer = 1 To Me.zlfnocol.Count Step 1
            fno = Me.zlfnocol(i)
            actfno = LayerObjectClass.GetFNO(fno)
            name = GetlayerNameBYfno(actfno)

            If fno_Col.Contains(fno) Then Continue For
            Func.DBOperationClass.Insert_CAD_Save_fno(id, Me.save_gj_name, fno, name, 0, 1)
            fno_Col.Add(fno, fno)
            id = id + 1
        Next
    End Sub

    '自定义，用于获取所有显示的cad图层的fno，自包含了cad楼层
    Private Sub Get_Visiable_fno()
        ' Rebuilt on each call. Entries are added without keys, so duplicates returned by the
        ' query are kept.
        Me.visiableFno.Clear()

        Dim sqlstr As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b " & _
               " where a.fileName=b.filename and a.layername=b.layername and a.layershow=1"
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlstr, ds, "查询显示的CAD图层出错") Then Return
        If ds IsNot Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Return

            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                ' Combines each number with the current paper id, in the same form as
                ' SetInitState.
                Me.visiableFno.Add(CInt(ds.Tables(0).Rows(i).Item(0)) + 100000 * PubModule.CADpaperid, Nothing)
            Next

        End If
    End Sub

    '自定义，用于设置指定的图层的可见性；参数bn：True：设置为可见；False：设置为不可见
    Private Sub Set_fno_visiable(ByVal col As Collection, ByVal bn As Boolean)
        ' Nothing or an empty collection is a no-op.
        If col Is Nothing Then Return
        If col.Count = 0 Then Return

        For i As Integer = 1 To col.Count Step 1
            Dim lyr As New GLayer
            CadObj.GetLayerInfo(col.Item(i), lyr)
            lyr.Visiable = bn
            CadObj.SetLayerInfo(col.Item(i), lyr)
        Next
    End Sub

    '关闭窗体的时候
    '将所有图层可见
    '清空visiableFno
    '重绘图层
    '将cad_saveFno表中相关的柱子的fno删除，与cad实时图层list中fno保持一致
    '将转化窗口的状态设为无
    Private Sub PoleForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' closedBn makes this block run once even if FormClosed is raised again.
        If closedBn = False Then
            closedBn = True

            ' Shows again every layer that Tiqu or RightClickTiqu may have hidden, using the list
            ' from the last Get_Visiable_fno. If no extraction happened, the list is empty and
            ' nothing changes.
            Me.Set_fno_visiable(Me.visiableFno, True) '将所有图层可见
            Me.visiableFno.Clear()
            CadObj.Repaint(1)

            ' Saves the current lists so the next Load restores them.
            Me.Set_Save_cad_fno()

            ' Returns the shared zuChangle object to its reset state.
            Me.zuChangle.ResetState()
        End If
    End Sub

    '撤销
    Private Sub BtnCheXiao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheXiao.Click
        ' Reverts through CadObj's undo.
        CadObj.UnDo()
    End Sub

    '设置
    Private Sub BtnSheZhi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSheZhi.Click
        If isSheZhi = True Then
            ' The collapsed state follows isSheZhi before the flip: True collapses Panel2, and
            ' False expands it.
            SplitZong.Panel2Collapsed = True
        Else
            SplitZong.Panel2Collapsed = False
        End If
        isSheZhi = Not isSheZhi
    End Sub

    '自定义，用于设置按什么名称转化，如果都没有，那么如何进行转化
    Private Sub BtnIsNeedChangle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIsNeedChangle.CheckedChanged
        ' cmbNoNameZH is editable only while BtnIsNeedChangle is checked; both values are passed
        ' to ChanglePole.
        If Me.BtnIsNeedChangle.Checked = True Then
            Me.cmbNoNameZH.Enabled = True
        Else
            Me.cmbNoNameZH.Enabled = False
        End If
    End Sub

    Private Sub txtQGZZ_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQGZZ.TextChanged

    End Sub

    '根据用户输入的前置名称进行按照前置名称转化
    Private Sub TextNameBefore_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextNameBefore.TextChanged
        ' beforename is accessed through the class, so the text applies to every PoleChangleClass
        ' created afterwards by either conversion path.
        PoleChangleClass.beforename = Me.TextNameBefore.Text
    End Sub

    '点击“删除柱子”，相应的提示已经在函数中进行添加
    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        SetDeleteState()
    End Sub

    '自定义，用于设置删除状态；设置所有的标注、符号、柱子所在的图层可见可见并且可选，设置鼠标格式，设置提示语句
    Private Sub SetDeleteState()
        Dim Reckon_HT As Integer = Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper)
        Dim paperid As Integer = Func.PaperClass.GetPaperId("柱网平面图", Reckon_HT)
        ' Index 0 holds the real column layer and index 1 the real column-mark layer of the
        ' floor's column-grid paper. Only these two become selectable, and staType becomes 4.
        Dim fnos(1) As Integer
        fnos(0) = CadObj.GetRealFno(paperid, PoleClass.ZCNO) '柱子图层
        fnos(1) = CadObj.GetRealFno(paperid, PoleClass.ZFCNO) '柱子标注（符号）图层

        CadObj.SetTool(ToolInfo.None, fnos, True)
        CadObj.SetCursor(CursorType.Hand)
        CadObj.SetTipInfo(TipType.Polyline, "选择柱子", "")
        CadObj.ClearSelected(True)

        Me.zuChangle.staType = 4
        Me.CadObj.Repaint(1)

    End Sub

    '当点击右键表示要删除的时候，删除掉相应的柱（包括标注、柱子）
    Public Sub RightClickDelete()
        ' Refreshes CadObj.SelectFno and SelectFid before deleting.
        Me.CadObj.GetSelectedObj()

        If Me.CadObj.SelectFid IsNot Nothing Then
            CadObj.NewStep()
            ' Iterates SelectFid and reads SelectFno at the same index, so both arrays must have
            ' the same length. Each fid is deleted on both the ZCNO and the ZFCNO layer obtained
            ' through Swalefno, all after one NewStep.
            For i As Integer = 0 To Me.CadObj.SelectFid.Length - 1
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), PoleClass.ZCNO), CadObj.SelectFid(i)) '联动----
                CadObj.DeleteObject(LayerObjectClass.Swalefno(CadObj.SelectFno(i), PoleClass.ZFCNO), CadObj.SelectFid(i))
            Next
        End If
        ' The selection is cleared whether or not anything was deleted.
        Me.CadObj.ClearSelected(True)
    End Sub
End Class
