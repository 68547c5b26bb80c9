' Collects two sets of CAD layers, one for axis sign drawings (ZF list) and one for axis lines (ZL
' list), then turns their geometry into axes on the floor's axis paper. Layer choices are read
' from CAD_Save_fno when the form loads and written back there when it closes. Picking happens in
' steps: Tiqu sets index and the CAD tool state, LeftClickTiqu hides each clicked layer, and
' RightClickTiqu adds the picked layers to the current list. A conversion run, over all objects or
' over a selection through ChuanKouChangle, empties the shape collections, refills them from the
' chosen layers, merges overlapping line segments and passes everything to CADChangeAxisClass2.
' Each list box item is the text "layer name,number", and that same text keys the item's entry in
' ZFFnocol or ZLFnocol.
Imports CadLib
Imports Func
Imports CADImport
Imports CADIntoLib
Imports System.Drawing

Public Class AxisFrom
    Public CadObj As CadCore
    ''' <summary>
    ''' Set to 0 while sign layers are being picked and 1 while line layers are; RightClickTiqu
    ''' reads it to choose the target list. The text-matching routines also store a matched text
    ''' position in this same field.
    ''' </summary>
    Public index As Integer = 0
    Public ReckonObj As ReckonFormClass

    ''' <summary>
    ''' Its staType is set to 1 when picking starts and to 3 when range selection starts.
    ''' </summary>
    Public axisChangle As AxisChangleClass
    '//Store the ZhengFu fno names and ids.good.
    Public ZFFnocol As New Collection
    '//Store the ZhengLine fno names and ids.good.
    Public ZLFnocol As New Collection
    '//Store the Select the fno and id
    Private SelectCol As New Collection
    ''' <summary>
    ''' Filled together from the CAD selection in ChuanKouChangle and read as parallel arrays, so
    ''' entry j of each addresses one selected object.
    ''' </summary>
    Private selectFno() As Integer = Nothing
    Private selectFid() As Integer = Nothing

    ''' <summary>
    ''' Sign, sign-line, sign-arc and sign-text collections; each conversion run empties them and
    ''' then passes them to CADChangeAxisClass2 through SetCols.
    ''' </summary>
    Private zfsigncol As New Collection
    Private deleteZfsignCol As New Collection
    Private zfLinecol As New Collection
    Private zfArcCol As New Collection
    Private ZfTextcol As New Collection

    ''' <summary>
    ''' Axis line segments and arcs built by changlGraphy and GetZLLineArc; every entry starts with
    ''' count 0 and no zfsign.
    ''' </summary>
    Private zlLineCol As New Collection
    Private zlArcCol As New Collection

    Private isnum As Boolean = False

    ''' <summary>
    ''' Init sets this to a one-element array holding "-".
    ''' </summary>
    Private zfJgStr() As String
    ''' <summary>
    ''' Layers clicked during one picking pass, keyed by the fno's own string form so that each
    ''' layer is stored once; Tiqu empties it.
    ''' </summary>
    Private pub_fnos As New Collection

    ''' <summary>
    ''' Value of gj_name that marks this form's rows in CAD_Save_fno, both when they are read and
    ''' when they are replaced.
    ''' </summary>
    Private save_gj_name As String = "轴网"

    ''' <summary>
    ''' Holds paper-qualified fnos (CADpaperid * 100000 + layer fno) of the layers marked as shown
    ''' in prj_layerCAD_set, refreshed by Get_Visiable_fno.
    ''' </summary>
    Private visiableFno As New Collection '//Store the please visiable fno.
    ''' <summary>
    ''' Set on the first FormClosed call so that the restore-and-save work runs only once.
    ''' </summary>
    Public closedBn As Boolean = False
    ''' <summary>
    ''' Set by AxisChanglehs: True when the axes were drawn on the last run.
    ''' </summary>
    Private axisDrawn As Boolean = False
    ''' <summary>
    ''' Init the cad class.
    ''' </summary>
    ''' <param name="cad"></param>
    ''' <remarks>good.</remarks>
    Public Sub Init(ByVal cad As CadLib.CadCore, ByVal Reckon As ReckonFormClass, ByVal axis As AxisChangleClass)
        CadObj = cad
        ReckonObj = Reckon
        axisChangle = axis
        ReDim zfJgStr(0)
        zfJgStr(0) = "-"
        ' Both collections are emptied but the list boxes are not, so list texts and collection
        ' keys stay in step only if Init runs before the form loads its saved layers.
        ZFFnocol.Clear()
        ZLFnocol.Clear()
    End Sub
    ''' <summary>
    ''' Load the interface datas.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AxisFrom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sign layers load before line layers; each loader fills its list box and its collection
        ' together.
        Load_listzf()
        Load_listzl()
    End Sub
    ''' <summary>
    ''' Load listZf's datas.
    ''' </summary>
    ''' <remarks>normal.</remarks>
    Private Sub Load_listzf()
        ' Rows flagged isbz=1 are the saved sign layers; the single parameter binds gj_name to
        ' save_gj_name.
        Dim strsql As String = "select * from CAD_Save_fno where gj_name=? and isbz=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name)
        Dim ds As DataSet = Nothing
        ' A failed query, a missing data set or zero rows leaves ListZF as it was.
        If Not g_db.QueryInterfacePara(strsql, ds, "查询保存CAD图层出错") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim fno As Integer
        Dim fname As String = ""
        Dim filename As String '文件名
        Dim Fnfno As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' The stored fno becomes the collection item, while LayerObjectClass.GetFNO(fno) only
            ' goes into the display text.
            fno = ds.Tables(0).Rows(i).Item("fno")
            fname = ds.Tables(0).Rows(i).Item("name")
            Fnfno = LayerObjectClass.GetFNO(fno)
            Dim txt As String = fname & "," & Fnfno
            ' The text and the key are added together, so skipping a text that is already listed
            ' also avoids adding that key twice.
            If Not ListZF.Items.Contains(txt) Then
                ListZF.Items.Add(txt)
                ZFFnocol.Add(fno, txt)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Load listzL’s datas.
    ''' </summary>
    ''' <remarks>normal</remarks>
    Private Sub Load_listzl()
        ' Same steps as Load_listzf, but for rows flagged isline=1, filling ListZL and ZLFnocol.
        Dim strsql As String = "select * from CAD_Save_fno where gj_name=? and isline=1"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(save_gj_name)
        Dim ds As DataSet = Nothing
        If Not g_db.QueryInterfacePara(strsql, ds, "查询保存CAD图层出错") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim fno As Integer
        Dim fname As String = ""
        Dim filename As String '文件名
        Dim Fnfno As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            fno = ds.Tables(0).Rows(i).Item("fno")
            fname = ds.Tables(0).Rows(i).Item("name")
            Fnfno = LayerObjectClass.GetFNO(fno)
            Dim txt As String = fname & "," & Fnfno
            If Not ListZL.Items.Contains(txt) Then
                ListZL.Items.Add(txt)
                ZLFnocol.Add(fno, txt)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pick the axis sign layers.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnGetZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZF.Click
        ' index 0 sends the layers picked next into the sign list.
        index = 0
        Tiqu(ListZF, ZFFnocol)
    End Sub


    Private Sub BtnGetZL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetZL.Click
        ' index 1 sends the layers picked next into the line list.
        index = 1
        Tiqu(ListZL, ZLFnocol)
    End Sub

    Private Sub Tiqu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Starts a new picking pass with no clicked layers recorded.
        pub_fnos.Clear()
        '//Deal the visiable fno.
        Get_Visiable_fno()
        ' Shows every layer marked as shown in prj_layerCAD_set, so all candidates can be clicked,
        ' including layers hidden by an earlier pass.
        Set_fno_visiable(visiableFno, True)
        ' If SetInitStateByTiqu returns False (query error or no shown layers), picking does not
        ' start: layers stay as made visible above and staType is not changed.
        If index = 0 Then
            If Not SetInitStateByTiqu("请选择需转化的轴符图层") Then Exit Sub
        Else
            If Not SetInitStateByTiqu("请选择需转化的轴线的轴线") Then Exit Sub
        End If
        Dim fno As Integer
        Dim gl As New GLayer
        ' Layers already in the current list are hidden, so only new candidates stay in view.
        For d = 1 To fnoCol.Count
            fno = fnoCol.Item(d)
            CadObj.GetLayerInfo(fnoCol.Item(d), gl)
            gl.Visiable = False
            CadObj.SetLayerInfo(fnoCol.Item(d), gl)
        Next
        axisChangle.staType = 1
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Left Click use Qx
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LeftClickTiqu()
        ' Reads the current CAD selection into CadObj.SelectFno; a missing or empty selection does
        ' nothing.
        CadObj.GetSelectedObj()
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            Dim gl As New GLayer()
            For a As Integer = 0 To CadObj.SelectFno.Length - 1
                ' pub_fnos is keyed by the fno, so clicking two objects on one layer records that
                ' layer once, although the layer is hidden on each click.
                If Not pub_fnos.Contains(CadObj.SelectFno(a)) Then
                    pub_fnos.Add(CadObj.SelectFno(a), CadObj.SelectFno(a))
                End If
                ' Hiding the clicked layer takes its objects out of view, which shows which layers
                ' have already been taken.
                CadObj.GetLayerInfo(CadObj.SelectFno(a), gl)
                gl.Visiable = False
                CadObj.SetLayerInfo(CadObj.SelectFno(a), gl)
            Next
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Right Click use Qx 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RightClickTiqu()

        ' The selection is first reduced to distinct fnos; with nothing selected the lists stay
        ' unchanged, but the display reset below still runs.
        CadObj.GetSelectedObj()
        Dim selectfnos As New Collection
        Dim layerFno As Integer
        Dim layerInfo As GLayer
        Dim layername As String = ""
        Dim listname As String
        If Not CadObj.SelectFno Is Nothing AndAlso CadObj.SelectFno.Length <> 0 Then
            For i As Integer = 0 To CadObj.SelectFno.Length - 1
                If selectfnos.Contains(CadObj.SelectFno(i)) = False Then
                    selectfnos.Add(CadObj.SelectFno(i), CadObj.SelectFno(i))
                End If
            Next
        End If
        For n As Integer = 1 To selectfnos.Count
            ' GetFNO of the selected fno is both the lookup key for the layer name and the number
            ' in the list text, which gives the same "name,number" form that Load_listzf builds.
            layerFno = LayerObjectClass.GetFNO(selectfnos.Item(n))
            ' When prj_layer_cad has no row for the number, the name is empty and the text becomes
            ' ",number".
            layername = GetlayerNameBYfno(layerFno)
            listname = layername & "," & layerFno
            If Me.index = 0 Then
                If Not ListZF.Items.Contains(listname) Then
                    ListZF.Items.Add(listname)
                    ' The stored item is the selected fno itself, keyed by the list text.
                    ZFFnocol.Add(CInt(selectfnos.Item(n)), listname)
                End If
            Else
                If Not ListZL.Items.Contains(listname) Then
                    ListZL.Items.Add(listname)
                    ZLFnocol.Add(CInt(selectfnos.Item(n)), listname)
                End If
            End If
        Next
        ' After the lists are updated, every layer shown in prj_layerCAD_set is hidden and then
        ' every layer in both lists is shown, so the view ends with only sign and line layers
        ' visible.
        Get_Visiable_fno()
        Set_fno_visiable(visiableFno, False)
        layerInfo = New GLayer
        For d = 1 To ZFFnocol.Count
            layerFno = ZFFnocol.Item(d)
            CadObj.GetLayerInfo(layerFno, layerInfo)
            layerInfo.Visiable = True
            CadObj.SetLayerInfo(layerFno, layerInfo)
        Next
        For d = 1 To ZLFnocol.Count
            layerFno = ZLFnocol.Item(d)
            CadObj.GetLayerInfo(layerFno, layerInfo)
            layerInfo.Visiable = True
            CadObj.SetLayerInfo(layerFno, layerInfo)
        Next
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Delete the selected axis sign layer.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZF.Click
        ShangChu(ListZF, ZFFnocol)
    End Sub
    ''' <summary>
    ''' Delete the selected axis line layer.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelLine.Click
        ShangChu(ListZL, ZLFnocol)
    End Sub
    ''' <summary>
    ''' Del all info
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZfAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZfAll.Click
        ShangChuAll(ListZF, ZFFnocol)
    End Sub
    ''' <summary>
    ''' Del all info.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelZlAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelZlAll.Click
        ShangChuAll(ListZL, ZLFnocol)
    End Sub
    ''' <summary>
    ''' Delete Data.
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="fnoCol"></param>
    ''' <remarks></remarks>
    Private Sub ShangChu(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' With no selection (SelectedIndex -1), nothing is removed.
        If (list.SelectedIndex < 0) Then Exit Sub
        Dim obj As String = CStr(list.Items(list.SelectedIndex))
        ' The list text is the collection key, so the matching fno is removed together with the
        ' list entry; the layer's visibility is not changed.
        If fnoCol.Contains(obj) Then fnoCol.Remove(obj)
        list.Items.RemoveAt(list.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Delete all info.
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="fnoCol"></param>
    ''' <remarks></remarks>
    Private Sub ShangChuAll(ByVal list As ListBox, ByVal fnoCol As Collection)
        ' Always removes item 0 until the list is empty, so no index shifts under the loop; texts
        ' with no key in the collection are simply dropped from the list.
        Do
            If list.Items Is Nothing OrElse list.Items.Count = 0 Then Exit Sub
            Dim obj As String = CStr(list.Items(0))
            If fnoCol.Contains(obj) Then fnoCol.Remove(obj)
            list.Items.RemoveAt(0)
        Loop
    End Sub
    ''' <summary>
    ''' Get the sign info and get the sign drawing objects.
    ''' </summary>
    ''' <param name="ellipses"></param>
    ''' <param name="texts"></param>
    ''' <param name="lines"></param>
    ''' <remarks>Not used now.</remarks>
    Private Sub GetTextPTinEllipse(ByRef ellipses As Collection, ByRef texts As Collection, ByRef lines As Collection)
        ' Each circle is matched to at most one text. Candidates are texts whose zfpt lies within
        ' r+1 of the centre, and the one whose mbrzpt is nearest the centre wins. Example: with
        ' centre (0,0) and r 5, a text with zfpt (4,3) is at distance 5, which is ≤ 6, so it
        ' qualifies.
        If Not ellipses Is Nothing Then
            If ellipses.Count = 0 Then Exit Sub
            Dim b As Integer = 1
            ' b only advances when a circle gets no text; a matched circle is removed, so the next
            ' circle moves into position b.
            While b <= ellipses.Count
                Dim sign As New zfSign
                sign.origpt = CType(ellipses.Item(b), ArcShape).OriginPt
                sign.r = CType(ellipses.Item(b), ArcShape).Radius
                Dim isme As Boolean = False
                Dim d1 As Double
                Dim d As Double
                For i = 1 To texts.Count
                    Dim tx As zftext = CType(texts.Item(i), zftext)
                    If CalcDistance(tx.zfpt, sign.origpt) <= sign.r + 1 Then
                        d1 = CalcDistance(tx.mbrzpt, sign.origpt)
                        If Not isme Then
                            d = d1
                            ' The position of the match is stored in the class field index.
                            index = i
                            isme = True
                        Else
                            If d1 < d Then
                                d = d1
                                index = i
                            End If
                        End If
                    End If
                Next
                If isme Then
                    ' The chosen text and circle are both consumed, so a text can belong to only
                    ' one sign.
                    sign.zftext = texts.Item(index)
                    texts.Remove(index)
                    ellipses.Remove(b)
                    GetSignLine(sign, lines)
                    zfsigncol.Add(sign)
                Else
                    b += 1
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' Get the sign info by the midddle text.
    ''' </summary>
    ''' <param name="ellipses"></param>
    ''' <param name="texts"></param>
    ''' <param name="lines"></param>
    ''' <remarks></remarks>
    Private Sub GetTextMbrPTinEllipse(ByRef ellipses As Collection, ByRef texts As Collection, ByRef lines As Collection)
        ' Works like GetTextPTinEllipse with the two text points swapped: a text qualifies when
        ' mbrzpt is within r+1 of the centre, and the nearest zfpt wins. Circles are not removed
        ' here, so the For loop visits each circle once.
        If Not ellipses Is Nothing Then
            If ellipses.Count = 0 Then Exit Sub
            Dim a As Integer = 1
            For a = 1 To ellipses.Count
                Dim sign As New zfSign
                sign.origpt = CType(ellipses.Item(a), ArcShape).OriginPt
                sign.r = CType(ellipses.Item(a), ArcShape).Radius
                Dim isme As Boolean = False
                Dim d1 As Double
                Dim d As Double
                For i = 1 To texts.Count
                    Dim tx As zftext = CType(texts.Item(i), zftext)
                    If CalcDistance(tx.mbrzpt, sign.origpt) <= sign.r + 1 Then
                        d1 = CalcDistance(tx.zfpt, sign.origpt)
                        If Not isme Then
                            d = d1
                            index = i
                            isme = True
                        Else
                            If d1 < d Then
                                d = d1
                                index = i
                            End If
                        End If
                    End If
                Next
                If isme Then
                    sign.zftext = texts.Item(index)
                    ' Only the text is removed; a circle that matches no text produces no sign.
                    texts.Remove(index)
                    GetSignLine(sign, lines)
                    zfsigncol.Add(sign)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Get the line and arcline between datas.
    ''' </summary>
    ''' <param name="lines"></param>
    ''' <param name="arclines"></param>
    ''' <remarks>good.</remarks>
    Private Sub GetLineArc(ByVal obj As CadLib.UnionBlock, ByRef lines As Collection, ByRef arclines As Collection)
        ' Walks a union block depth first. Each polyline of n points adds n-1 LineShape segments,
        ' each arc adds one ArcShape, and nested unions recurse into the same two collections. A
        ' polyline with fewer than two points adds nothing.
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is CadLib.PolyLineBlock Then
                Dim pts() As CadLib.PointDouble = CType(obj.data(i), CadLib.PolyLineBlock).ps
                For d As Integer = 0 To pts.Length - 2
                    Dim line As New LineShape
                    line.Pt1 = pts(d)
                    line.pt2 = pts(d + 1)
                    lines.Add(line)
                Next
            ElseIf TypeOf obj.data(i) Is CadLib.ArcBlock Then
                Dim arcline As New ArcShape
                ' Centre and radius are taken from the arc's bounding rectangle.
                arcline.OriginPt = GetOriginPtByMbr(CType(obj.data(i), CadLib.ArcBlock).DblMbr)
                arcline.Radius = GetRadiusByMbr(CType(obj.data(i), CadLib.ArcBlock).DblMbr)
                ' Angles are mirrored as 360 minus the value and swapped so that start stays below
                ' end: StartAng 30 and EndAng 90 become StartAngle 270 and EndAngle 330.
                arcline.StartAngle = 360 - CType(obj.data(i), CadLib.ArcBlock).EndAng
                arcline.EndAngle = 360 - CType(obj.data(i), CadLib.ArcBlock).StartAng
                arclines.Add(arcline)
            ElseIf TypeOf obj.data(i) Is CadLib.UnionBlock Then
                GetLineArc(obj.data(i), lines, arclines)
            End If
        Next
    End Sub
    ''' <summary>
    '''Get All line and deal the line.
    ''' </summary>
    ''' <remarks>good.</remarks>
    Private Sub GetAllZL()
        Dim fno As Integer
        Dim ids() As Integer = Nothing
        Dim i As Integer
        ' Every object on every line layer is converted; objects that GetObjValue returns as
        ' Nothing are skipped.
        For i = 1 To ZLFnocol.Count
            fno = ZLFnocol.Item(i)
            CadObj.GetAllObjs(fno, ids)
            If Not ids Is Nothing AndAlso ids.Length <> 0 Then
                For j = 0 To ids.Length - 1
                    Dim grp As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, ids(j))
                    If grp Is Nothing Then Continue For
                    changlGraphy(grp)
                Next
            End If
        Next
        '//Deal the data
        Dim et As line
        Dim line1 As line
        ' Pairwise merge pass: et is compared with each later segment, and when AndTwoLine joins
        ' them, et holds the joined segment.
        i = 1
        Dim find As Boolean = False
        While i <= zlLineCol.Count - 1
            et = zlLineCol.Item(i)
            find = False
            For d = i + 1 To zlLineCol.Count
                line1 = zlLineCol.Item(d)
                If AndTwoLine(et, line1) Then
                    ' d is removed before i because d > i; removing i first would shift d down by
                    ' one and drop the wrong entry. The merged segment goes to the end and i is
                    ' not advanced, so the item now at i is tested next.
                    zlLineCol.Remove(d)
                    zlLineCol.Remove(i)
                    zlLineCol.Add(et)
                    find = True
                    Exit For
                End If
            Next
            If find Then
            Else
                ' i only moves on when the segment at i joins nothing after it. Example:
                ' (0,0)-(10,0), (5,0)-(15,0), (20,0)-(30,0) end as (20,0)-(30,0), (0,0)-(15,0).
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Get select line and deal the line
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetSelectZL()
        Dim fno As Integer
        Dim i As Integer
        For i = 1 To ZLFnocol.Count
            fno = ZLFnocol.Item(i)
            ' Only selected objects that lie on a line layer are converted. selectFno(j) and
            ' selectFid(j) together address object j, and a selection with no such objects leaves
            ' zlLineCol empty.
            If Not selectFno Is Nothing AndAlso selectFno.Length <> 0 Then
                For j = 0 To selectFno.Length - 1
                    If selectFno(j) = fno Then
                        Dim grp As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, selectFid(j))
                        If grp Is Nothing Then Continue For
                        changlGraphy(grp)
                    End If
                Next
            End If
        Next
        Dim et As line
        Dim line1 As line
        ' Same merge pass as in GetAllZL, with the same removal order and the same rule for
        ' advancing i.
        i = 1
        Dim find As Boolean = False
        While i <= zlLineCol.Count - 1
            et = zlLineCol.Item(i)
            find = False
            For d = i + 1 To zlLineCol.Count
                line1 = zlLineCol.Item(d)
                If AndTwoLine(et, line1) Then
                    zlLineCol.Remove(d)
                    zlLineCol.Remove(i)
                    zlLineCol.Add(et)
                    find = True
                    Exit For
                End If
            Next
            If find Then
            Else
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Change graphy datas.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Private Sub changlGraphy(ByVal obj As CadLib.GraphicsBlock)
        ' A block is handled as a polyline, an arc or a union. Each kind adds to zlLineCol or
        ' zlArcCol with count 0 and no zfsign, and unions are unpacked by GetZLLineArc.
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim pts() As CadLib.PointDouble = CType(obj, CadLib.PolyLineBlock).ps
            For d As Integer = 0 To pts.Length - 2
                Dim line As New line
                line.linept0 = pts(d)
                line.linept1 = pts(d + 1)
                line.zfsign = Nothing
                line.count = 0
                zlLineCol.Add(line)
            Next
        End If
        If TypeOf obj Is CadLib.ArcBlock Then
            Dim arc As New Arcline
            arc.OriginPt = GetOriginPtByMbr(CType(obj, CadLib.ArcBlock).DblMbr)
            arc.Radius = GetRadiusByMbr(CType(obj, CadLib.ArcBlock).DblMbr)
            ' Same mirrored and swapped angles as in GetLineArc.
            arc.StartAngle = 360 - CType(obj, CadLib.ArcBlock).EndAng
            arc.EndAngle = 360 - CType(obj, CadLib.ArcBlock).StartAng
            arc.count = 0
            arc.zfsign = Nothing
            zlArcCol.Add(arc)
        End If
        If TypeOf obj Is CadLib.UnionBlock Then GetZLLineArc(obj, zlLineCol, zlArcCol)
    End Sub
    ''' <summary>
    ''' Get the line and arcline between datas.
    ''' </summary>
    ''' <param name="lines"></param>
    ''' <param name="arclines"></param>
    ''' <remarks></remarks>
    Private Sub GetZLLineArc(ByVal obj As CadLib.UnionBlock, ByRef lines As Collection, ByRef arclines As Collection)
        ' Segments are always added to zlLineCol, not to the lines parameter, while arcs go to
        ' arclines; changlGraphy passes zlLineCol and zlArcCol, so both end up in the class
        ' collections.
        For i As Integer = 1 To obj.data.Count
            If TypeOf obj.data(i) Is CadLib.PolyLineBlock Then
                Dim pts() As CadLib.PointDouble = CType(obj.data(i), CadLib.PolyLineBlock).ps
                For d As Integer = 0 To pts.Length - 2
                    Dim line As New line
                    line.linept0 = pts(d)
                    line.linept1 = pts(d + 1)
                    line.zfsign = Nothing
                    line.count = 0
                    zlLineCol.Add(line)
                Next
            ElseIf TypeOf obj.data(i) Is CadLib.ArcBlock Then
                Dim arc As New Arcline
                arc.OriginPt = GetOriginPtByMbr(CType(obj.data(i), CadLib.ArcBlock).DblMbr)
                arc.Radius = GetRadiusByMbr(CType(obj.data(i), CadLib.ArcBlock).DblMbr)
                arc.StartAngle = 360 - CType(obj.data(i), CadLib.ArcBlock).EndAng
                arc.EndAngle = 360 - CType(obj.data(i), CadLib.ArcBlock).StartAng
                arc.count = 0
                arc.zfsign = Nothing
                arclines.Add(arc)
            ElseIf TypeOf obj.data(i) Is CadLib.UnionBlock Then
                GetZLLineArc(obj.data(i), lines, arclines)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Transform the drawing.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>good.</remarks>
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        '//Check the param.
        If ListZL.Items.Count = 0 OrElse ZLFnocol.Count = 0 Then MsgBox("轴线图层没提取", MsgBoxStyle.Information, "提示") : Exit Sub
        ' The progress display is ended in Finally so it closes even if a step throws; the
        ' completion message only follows when AxisChanglehs reached DrawAxes.
        Dim mg As New MarqueeProgressClass()
        Try
            mg.StartProgress("正在进行轴网转化")
            ' All shape collections are emptied so results from an earlier run are not drawn
            ' again; they are filled first and only then handed over by AxisChanglehs.
            zfsigncol.Clear()
            zfLinecol.Clear()
            zfArcCol.Clear()
            ZfTextcol.Clear()
            zlArcCol.Clear()
            zlLineCol.Clear()
            GetAllSize()
            GetAllZL()
            AxisChanglehs()
        Finally
            mg.EndProgress()
        End Try

        If axisDrawn Then MsgBox("转化轴网完成", MsgBoxStyle.Information, "转化完成")
        ' Focus goes back to the drawing panel after the run.
        CadObj.PanelDraw.Focus()
    End Sub
    ''' <summary>
    ''' Deal the data by hs.
    ''' </summary>
    ''' <remarks>good.</remarks>
    Private Sub AxisChanglehs()
        ' Cleared first, so a run that stops early does not report success.
        axisDrawn = False
        ' The axis paper is looked up for the floor of the current paper.
        Dim floor As Integer = PaperClass.Getlayerfrom(CadObj.CurPaper)
        Dim paperid As Integer = PaperClass.GetPaperId("轴网", floor)
        ' For an Integer, Nothing equals 0, so both tests catch the same missing id; the user is
        ' told and nothing is drawn.
        If paperid = Nothing OrElse paperid = 0 Then
            MsgBox("该楼层的轴网平面图未设置", MsgBoxStyle.Information, "信息提示")
            Exit Sub
        End If
        ' The converter gets the CAD engine, the calculation object, the project path and the
        ' paper id, is initialised, then receives all seven collections before DrawAxes.
        Dim Change As New CADChangeAxisClass2
        Change.CadObj = CadObj
        Change.ReckonObj = ReckonObj
        Change.ProjectPath = ReckonObj.ProjectPath
        Change.paperid = paperid
        Change.Init()
        Change.SetCols(zfsigncol, zfLinecol, zfArcCol, ZfTextcol, zlLineCol, zlArcCol, deleteZfsignCol)
        Change.DrawAxes()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
        axisDrawn = True

    End Sub
    ''' <summary>
    ''' Change the Select drawing.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>good.</remarks>
    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        ' Range selection needs at least one line layer; sign layers are optional.
        If ListZL.Items.Count = 0 OrElse ZLFnocol.Count = 0 Then MsgBox("轴线图层没提取", MsgBoxStyle.Information, "提示") : Exit Sub
        SetInitStateBySelect()
        ' staType 3 marks the range-selection state.
        axisChangle.staType = 3
    End Sub
    ''' <summary>
    ''' Change the right and left click Object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChuanKouChangle()
        ' The selection is copied into selectFno and selectFid before any work starts, so
        ' GetSelectZL reads a fixed snapshot.
        CadObj.GetSelectedObj()
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid
        Dim mg As New MarqueeProgressClass()
        Try
            mg.StartProgress("正在进行轴网转化")
            zfsigncol.Clear()
            zfLinecol.Clear()
            zfArcCol.Clear()
            ZfTextcol.Clear()
            zlArcCol.Clear()
            zlLineCol.Clear()
            ' Same sequence as BtnChange_Click, but limited to the selected objects.
            GetSelectSize()
            GetSelectZL()
            AxisChanglehs()
        Finally
            mg.EndProgress()
        End Try

        If axisDrawn Then MsgBox("转化轴网完成", MsgBoxStyle.Information, "转化完成")
    End Sub
    ''' <summary>
    ''' Set the Draw state by Tiqu.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks>good.</remarks>
    Public Function SetInitStateByTiqu(ByVal str As String) As Boolean
        ' Joins each CAD layer to its display setting and keeps the fnos of the layers that are
        ' shown.
        Dim strsql As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, ds, "查询fno出错") Then Return False
        ' No shown layers means nothing can be picked, so False tells Tiqu to stop.
        If ds.Tables(0).Rows.Count = 0 Then Return False
        Dim fnos(ds.Tables(0).Rows.Count - 1) As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' Stored fnos are made paper-qualified: with CADpaperid 3 and a stored fno of 12, the
            ' tool gets 300012.
            fnos(i) = CADpaperid * 100000 + CInt(ds.Tables(0).Rows(i).Item(0))
        Next
        ' The tool is limited to the shown layers, then the cursor and tip are set and any old
        ' selection is cleared.
        CadObj.SetTool(ToolInfo.None, fnos, True)
        CadObj.SetCursor(CursorType.LinLn)
        CadObj.SetTipInfo(TipType.eCommon, str, "")
        CadObj.ClearSelected(True)
        Return True
    End Function
    ''' <summary>
    ''' Set the Draw state by Select.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>good.</remarks>
    Private Function SetInitStateBySelect() As Boolean
        ' Builds one array holding all sign fnos first, then all line fnos, growing it by one
        ' element per item; with both lists empty it stays Nothing.
        Dim fnos() As Integer = Nothing
        If Not ZFFnocol Is Nothing AndAlso ZFFnocol.Count <> 0 Then
            For i = 1 To ZFFnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ' ReDim Preserve fnos(fnos.Length) adds exactly one slot, and the new last
                    ' index receives the fno.
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = ZFFnocol.Item(i)
            Next
        End If
        If Not ZLFnocol Is Nothing AndAlso ZLFnocol.Count <> 0 Then
            For i = 1 To ZLFnocol.Count
                If fnos Is Nothing Then
                    ReDim fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = ZLFnocol.Item(i)
            Next
        End If
        CadObj.SetTool(ToolInfo.None, fnos, True)
        CadObj.SetCursor(CursorType.LinLn)
        CadObj.SetTipInfo(TipType.eCommon, "请选择转化范围", "")
        CadObj.ClearSelected(True)
        ' Always returns True.
        Return True
    End Function
    ''' <summary>
    ''' Get the same name layername by fno.
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <returns></returns>
    ''' <remarks>good.</remarks>
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        ' Returns the first matching layername, or an empty string when the query fails or finds
        ' no row.
        Dim strsql As String = "select layername from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If Not g_db.QueryInterfacePara(strsql, ds, "查询实际图层信息不成功") Then Return ""
        If ds.Tables(0).Rows.Count = 0 Then Return ""
        Return ds.Tables(0).Rows(0).Item(0)
    End Function
    ''' <summary>
    ''' get the fno and filename by layername.
    ''' </summary>
    ''' <param name="layername"></param>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetfnoBYlayername(ByVal layername As String, ByVal filename As String, ByRef fno As Integer) As Boolean
        ' Fills fno from the first row that matches both layername and filename; on False, fno
        ' keeps the value the caller passed.
        Dim strsql As String = "select fno from prj_layer_cad where layername =? and filename=? "
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(layername)
        g_db.SqlParameters.Add(filename)
        If Not g_db.QueryInterfacePara(strsql, ds, "查询实际图层信息不成功") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        fno = ds.Tables(0).Rows(0).Item(0)
        Return True
    End Function
    ''' <summary>
    ''' Get the layername and filename by fno.
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="layername"></param>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks>normal.</remarks>
    Private Function GetlayerNameBYfno(ByVal fno As Integer, ByRef layername As String, ByRef filename As String) As Boolean
        ' Fills both names from the first row and returns True; on False, the ByRef values keep
        ' what the caller passed.
        Dim strsql As String = "select layername,filename from prj_layer_cad where fno =?"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If Not g_db.QueryInterfacePara(strsql, ds, "查询实际图层信息不成功") Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        layername = ds.Tables(0).Rows(0).Item(0)
        filename = ds.Tables(0).Rows(0).Item(1)
        Return True
    End Function

    ''' <summary>
    ''' Close the window.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>good.</remarks>
    Private Sub BtnNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNO.Click
        ' Closing raises FormClosed, which restores layer visibility and saves the lists.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Set Layer.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetLayer()
        ' For each listed layer, marks it as not shown in prj_layerCAD_set and hides it in CAD; a
        ' layer with no prj_layer_cad row is skipped for both steps.
        Dim fno As Integer
        Dim layername As String = ""
        Dim filename As String = ""
        ' Parameters bind in order: layershow, then filename, then layername.
        Dim strsql As String = "update prj_layerCAD_set set layershow =? where filename=? and layername=?"
        For i = 1 To ZFFnocol.Count
            fno = LayerObjectClass.GetFNO(ZFFnocol.Item(i))
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0)
            g_db.SqlParameters.Add(filename)
            g_db.SqlParameters.Add(layername)
            g_db.ExecSQLPara(strsql, True, "图层处理", CommandType.Text)
            Dim gl As New GLayer
            CadObj.GetLayerInfo(ZFFnocol.Item(i), gl)
            gl.Visiable = False
            CadObj.SetLayerInfo(ZFFnocol.Item(i), gl)
        Next
        For i = 1 To ZLFnocol.Count
            fno = LayerObjectClass.GetFNO(ZLFnocol.Item(i))
            If Not GetlayerNameBYfno(fno, layername, filename) Then Continue For
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(0)
            g_db.SqlParameters.Add(filename)
            g_db.SqlParameters.Add(layername)
            g_db.ExecSQLPara(strsql, True, "图层处理", CommandType.Text)
            Dim gl As New GLayer
            CadObj.GetLayerInfo(ZLFnocol.Item(i), gl)
            gl.Visiable = False
            CadObj.SetLayerInfo(ZLFnocol.Item(i), gl)
        Next
    End Sub
    ''' <summary>
    ''' Get key's point on ellipc
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="originpt"></param>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks>good.</remarks>
    Private Function IsOnEllipc(ByVal pt As CadLib.PointDouble, ByVal originpt As CadLib.PointDouble, _
                                ByVal r As Double) As Boolean
        ' The tolerance is 3 drawing units on either side of the circle: with r 10, a point at
        ' distance 12 passes (2 < 3) and a point at 13.5 fails.
        If Math.Abs(CalcDistance(pt, originpt) - r) < 3 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 判断是否在直线上
    ''' </summary>
    ''' <param name="line0pt1"></param>
    ''' <param name="line0pt2"></param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function islineandline(ByVal line0pt1 As CadLib.PointDouble, ByVal line0pt2 As CadLib.PointDouble, _
                                            ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean
        ' True when the two segments share any endpoint, judged by IsSamePoint; whether they lie
        ' on one line is not checked.
        If IsSamePoint(line0pt1, pt1) OrElse IsSamePoint(line0pt1, pt2) Then
            Return True
        End If
        If IsSamePoint(line0pt2, pt1) OrElse IsSamePoint(line0pt2, pt2) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' And the Two lines.
    ''' </summary>
    ''' <param name="line0"></param>
    ''' <param name="line1"></param>
    ''' <returns></returns>
    ''' <remarks>good.</remarks>
    Private Function AndTwoLine(ByRef line0 As line, ByVal line1 As line) As Boolean
        ' Both segments must be parallel and both ends of line0 must pass IsOnLine against line1,
        ' otherwise the result is False and line0 is untouched. Then: line0 inside line1 becomes
        ' line1; line1 inside line0 leaves line0 as it is; no end of either lying on the other
        ' means separate pieces and False; in the remaining cases one end of line0 moves to
        ' line1's outer end.
        If ComponentMath.IsParallel(line0.linept0, line0.linept1, line1.linept0, line1.linept1) Then
            If IsOnLine(line0.linept0, line1.linept0, line1.linept1) AndAlso IsOnLine(line0.linept1, line1.linept0, line1.linept1) Then '//And two lines.
                If IsOnSect(line0.linept0, line1.linept0, line1.linept1) AndAlso IsOnSect(line0.linept1, line1.linept0, line1.linept1) Then '//the first trigger.
                    ' line0 is ByRef, so the caller's variable now holds line1.
                    line0 = line1
                    Return True
                ElseIf IsOnSect(line1.linept0, line0.linept0, line0.linept1) AndAlso IsOnSect(line1.linept1, line0.linept0, line0.linept1) Then
                    Return True
                ElseIf Not IsOnSect(line0.linept0, line1.linept0, line1.linept1) AndAlso Not IsOnSect(line0.linept1, line1.linept0, line1.linept1) AndAlso _
                               Not IsOnSect(line1.linept0, line0.linept0, line0.linept1) AndAlso Not IsOnSect(line1.linept1, line0.linept0, line0.linept1) Then
                    Return False
                ElseIf IsOnSect(line0.linept0, line1.linept0, line1.linept1) Then
                    If IsOnSect(line1.linept0, line0.linept0, line0.linept1) Then
                        line0.linept0 = line1.linept1
                    Else
                        line0.linept0 = line1.linept0
                    End If
                    Return True
                Else
                    ' Here linept1 is extended instead. Example: line0 (0,0)-(10,0) and line1
                    ' (5,0)-(15,0); line1.linept0 lies on line0, so linept1 becomes (15,0) and
                    ' line0 becomes (0,0)-(15,0).
                    If IsOnSect(line1.linept0, line0.linept0, line0.linept1) Then
                        line0.linept1 = line1.linept1
                    Else
                        line0.linept1 = line1.linept0
                    End If
                    Return True
                End If
            Else : Return False
            End If
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' When the textbox input "，",change for ","
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextZF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Replaces a full-width comma with an ASCII comma as it is typed.
        Dim c As Char = e.KeyChar
        If c = "，" Then
            e.KeyChar = ","
        End If
    End Sub
    ''' <summary>
    ''' Get the line With the Sign.
    ''' </summary>
    ''' <param name="sign"></param>
    ''' <param name="lines"></param>
    ''' <remarks></remarks>
    Private Sub GetSignLine(ByRef sign As zfSign, ByRef lines As Collection)
        ' First finds the lead segment, the first line with an end within r+1 of the centre;
        ' sign.lines then holds the near end followed by the far end. Example: centre (0,0), r 5
        ' and segment (3,0)-(20,0) give distance 3, which is ≤ 6, so lines becomes (3,0),(20,0).
        Dim i As Integer
        For i = 1 To lines.Count
            Dim line As LineShape
            line = lines.Item(i)
            If CalcDistance(sign.origpt, line.Pt1) <= sign.r + 1 Then
                ReDim sign.lines(1)
                sign.lines(0) = line.Pt1
                sign.lines(1) = line.pt2
                lines.Remove(i)
                Exit For
            ElseIf CalcDistance(sign.origpt, line.pt2) < sign.r + 1 Then
                ReDim sign.lines(1)
                sign.lines(0) = line.pt2
                sign.lines(1) = line.Pt1
                lines.Remove(i)
                Exit For
            End If
        Next
        ' Without a lead segment the sign keeps no lines.
        If sign.lines Is Nothing Then Exit Sub
        If sign.lines.Length = 0 Then Exit Sub
        i = 1
        Dim pos() As Integer = Nothing
        ' Records the positions of all remaining lines that touch the far end; nothing is removed
        ' during the scan, so the positions stay valid.
        While (i <= lines.Count)
            Dim line As LineShape
            line = lines.Item(i)
            If IsSamePoint(sign.lines(sign.lines.Length - 1), line.Pt1) OrElse _
                IsSamePoint(sign.lines(sign.lines.Length - 1), line.pt2) Then
                If pos Is Nothing OrElse pos.Length = 0 Then
                    ReDim pos(0)
                Else
                    ReDim Preserve pos(pos.Length)
                End If
                pos(pos.Length - 1) = i
            End If
            i += 1
        End While
        If pos Is Nothing Then Exit Sub
        If pos.Length = 0 Then Exit Sub
        Dim line2 As LineShape
        ' A single continuation is appended as stored (Pt1 then pt2), whichever of its ends
        ' touches.
        If pos.Length = 1 Then
            ReDim Preserve sign.lines(sign.lines.Length + 1)
            sign.lines(sign.lines.Length - 2) = CType(lines.Item(pos(0)), LineShape).Pt1
            sign.lines(sign.lines.Length - 1) = CType(lines.Item(pos(0)), LineShape).pt2
            lines.Remove(pos(0))
            Exit Sub
        ElseIf pos.Length >= 2 Then
            For i = 0 To pos.Length - 1
                line2 = lines.Item(pos(i))
                If ComponentMath.IsParallel(sign.lines(sign.lines.Length - 1), sign.lines(sign.lines.Length - 2), _
                              line2.Pt1, line2.pt2) Then
                    If IsSamePoint(sign.lines(sign.lines.Length - 1), line2.Pt1) Then
                        ReDim Preserve sign.lines(sign.lines.Length + 1)
                        sign.lines(sign.lines.Length - 2) = CType(lines.Item(pos(i)), LineShape).Pt1
                        sign.lines(sign.lines.Length - 1) = CType(lines.Item(pos(i)), LineShape).pt2
                    Else
                        ReDim Preserve sign.lines(sign.lines.Length + 1)
                        sign.lines(sign.lines.Length - 2) = CType(lines.Item(pos(i)), LineShape).pt2
                        sign.lines(sign.lines.Length - 1) = CType(lines.Item(pos(i)), LineShape).Pt1
                    End If
                    lines.Remove(pos(i))
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Close the event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AxisFrom_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Restores visibility of the layers recorded as shown, repaints, saves both lists and
        ' resets axisChangle, at most once per form.
        If Not closedBn Then
            closedBn = True
            ' visiableFno is only filled by Tiqu and RightClickTiqu; without picking it is empty
            ' and no layer changes here.
            Set_fno_visiable(visiableFno, True)
            visiableFno.Clear()
            CadObj.Repaint(1)
            Call Set_Save_cad_fno()
            axisChangle.ResetState()
        End If
    End Sub
    ''' <summary>
    ''' And the fno and save
    ''' </summary>
    ''' <remarks> Good.</remarks>
    Private Sub Set_Save_cad_fno()
        ' Replaces all of this form's rows: old rows for save_gj_name are deleted, then new ids
        ' are handed out in sequence starting from GetTableNextID.
        DBOperationClass.Delete_CAD_Save_fno_bygjname(save_gj_name)
        Dim nextid As Integer = DBOperationClass.GetTableNextID("CAD_Save_fno")
        Dim fno As Integer
        Dim fname As String
        Dim Fnfno As Integer
        Dim otherCol As New Collection
        ' Sign layers are written with the flags 1,0 and line layers with 0,1; Load_listzf and
        ' Load_listzl read back rows with isbz=1 and isline=1.
        For i = 1 To ZFFnocol.Count
            fno = ZFFnocol.Item(i)
            Fnfno = LayerObjectClass.GetFNO(fno)
            fname = GetlayerNameBYfno(Fnfno)
            ' otherCol skips a repeated fno within one list; it is cleared between the lists, so a
            ' layer in both lists gets two rows.
            If otherCol.Contains(fno) Then Continue For
            DBOperationClass.Insert_CAD_Save_fno(nextid, save_gj_name, fno, fname, 1, 0)
            otherCol.Add(fno, fno)
            ' nextid only advances after an insert, so the ids stay consecutive, for example 40,
            ' 41, 42.
            nextid += 1
        Next
        otherCol.Clear()
        For i = 1 To ZLFnocol.Count
            fno = ZLFnocol.Item(i)
            Fnfno = LayerObjectClass.GetFNO(fno)
            fname = GetlayerNameBYfno(Fnfno)
            If otherCol.Contains(fno) Then Continue For
            DBOperationClass.Insert_CAD_Save_fno(nextid, save_gj_name, fno, fname, 0, 1)
            otherCol.Add(fno, fno)
            nextid += 1
        Next
    End Sub
    ''' <summary>
    ''' Get the visiable fnos.
    ''' </summary>
    ''' <remarks>good.</remarks>
    Private Sub Get_Visiable_fno()
        ' Cleared first, so a failed query or zero rows leaves the collection empty.
        visiableFno.Clear()
        Dim strsql As String = "select b.fno from prj_layerCAD_set a,prj_layer_cad b " & _
                    " where a.fileName=b.filename and a.layername=b.layername and a.layershow=1"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, ds, "查询显示的CAD图层出错") Then Exit Sub
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For j = 0 To ds.Tables(0).Rows.Count - 1
            ' Same paper qualification as in SetInitStateByTiqu: CADpaperid 3 and fno 12 give
            ' 300012.
            visiableFno.Add(CInt(ds.Tables(0).Rows(j).Item(0)) + 100000 * CADpaperid)
        Next
    End Sub
    ''' <summary>
    ''' According the collection's value to Set Layer's Visiable.
    ''' </summary>
    ''' <param name="col"></param>
    ''' <param name="bn"></param>
    ''' <remarks>good.</remarks>
    Private Sub Set_fno_visiable(ByVal col As Collection, ByVal bn As Boolean)

        ' Reads each layer's info, changes only the visibility flag and writes it back; a Nothing
        ' or empty collection does nothing, and callers repaint afterwards.
        If Not col Is Nothing Then
            If col.Count = 0 Then Exit Sub
            For i As Integer = 1 To col.Count
                Dim gl As New GLayer
                CadObj.GetLayerInfo(col.Item(i), gl)
                gl.Visiable = bn
                CadObj.SetLayerInfo(col.Item(i), gl)
            Next
        End If
    End Sub

End Class
