' Places slab holes on the hole layer in two stages. A first left click picks an existing slab
' from the slab layers. Later clicks, right clicks, keys, mouse moves and typed values go to a
' DrawAreaModleClass helper that traces the hole outline. On a right click the traced area becomes
' closed regions, each saved as a hole record with its own parameter rows, and SetInitState then
' asks for a slab again. CopyObj copies hole objects between papers, giving each copy a new fid
' and parameter row.
Imports CadLib
Imports Func

Public Class BoardWDClass
    Inherits BoardClass
    ''' <summary>
    ''' Base layer number. RealBDCNO maps it once per instance, and CopyObj maps it separately for
    ''' each paper.
    ''' </summary>
    Public Shared BDCNO As Integer = 403

    Public RealBDCNO As Integer = GetRealCNO(403)
    Dim DrawAreaObj As DrawAreaModleClass
    ''' <summary>
    ''' False until a slab is picked; it decides whether a left click selects a slab or goes to the
    ''' helper.
    ''' </summary>
    Dim IsSelectBoard As Boolean = False
    Dim SelectBoardType As Integer = 0

    Public Overrides Sub Init()

        '无构件时
        If Not IsCurRow() Then
            MsgBox("请先增加构件")
            Call KeyPress(0)
            Exit Sub
        End If
        Call InitLayer("板洞")

        '创建相应的临时图层
        Call InitLayer("临时图层")


        ' Only the hole layer is made visible here; SetInitState limits picking to the slab and
        ' slab-label layers.
        ReDim CNOArry(0)
        CNOArry(0) = RealBDCNO
        Call LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        DrawAreaObj = New DrawAreaModleClass()
        DrawAreaObj.subInit(CadObj, False)

        Call SetInitState()
        Call CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Deletes the object and reports True once the deletion call has run.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Call CadObj.DeleteObject(fno, fid)
        Return True
    End Function

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        Call DrawAreaObj.subTextEnter(Value1, Value2)
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim closePs() As Collection
        ' A right click before a slab is picked cancels: the helper is cleared and reinitialised,
        ' and KeyPress(27) is sent.
        If Not (IsSelectBoard) Then
            Call DrawAreaObj.ClearParam()
            Call DrawAreaObj.InitParam()
            Call KeyPress(27)
            Exit Sub
        End If
        If Not (DrawAreaObj.subRightClick(X, Y, ret)) Then
            DrawAreaObj.ClearParam()
            Call DrawAreaObj.InitParam()
            Call KeyPress(27)
            Exit Sub
        End If
        closePs = Nothing
        Call DrawAreaObj.CreateArea(closePs)

        ' Each region is drawn as a hole after one NewStep. Afterwards SetInitState requires a new
        ' slab pick before the next hole.
        If Not (closePs Is Nothing) Then
            Call CadObj.NewStep()
            For i As Integer = 0 To closePs.Length - 1
                Call DrawBD(closePs(i))
            Next i
        End If
        DrawAreaObj.ClearParam()
        DrawAreaObj.InitParam()
        Call SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not (IsSelectBoard) Then
            ' With nothing selected the prompt is reset. Otherwise the record of the first
            ' selected fid on the slab layer supplies SelectBoardType, and the helper is
            ' reinitialised for tracing.
            Call CadObj.GetSelectedObj()
            If (CadObj.SelectFid Is Nothing) Then Call SetInitState() : Exit Sub
            Dim r As New GraphyRec
            CadObj.GetRecByfid(RealPBCNO, CadObj.SelectFid(0), r)
            SelectBoardType = r.type
            IsSelectBoard = True
            Call DrawAreaObj.subInit(CadObj, False)
        Else
            Call DrawAreaObj.subLeftClick(X, Y, ret)
        End If
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' The helper gets the key first. ResetState runs when it returns False, or when Init never
        ' created the helper.
        If DrawAreaObj Is Nothing Then
            Call ResetState()
        Else
            If Not (DrawAreaObj.subKeyPress(key)) Then
                ResetState()
            End If
        End If


    End Sub

    Public Overrides Sub MouseMove(ByVal p As Point)
        Call DrawAreaObj.subMouseMove(p)
    End Sub

    Public Overrides Sub Leave()
        Call DeleteTempDrawing()
        Call ClearState()
        Call CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' 布板洞
    ''' </summary>
    Private Sub BDCreate()
        ' Makes a hole for every closed region among all temporary-layer objects. When none close,
        ' the selection is cleared and nothing is drawn.
        Dim closePs() As Collection
        Dim TCNO As Integer

        Dim CDrawing As CloseClass
        Dim boardCno() As Integer

        TCNO = GetRealCNO(BaseComponet.TCNO)
        CDrawing = New CloseClass
        closePs = Nothing
        boardCno = Nothing
        CadObj.GetAllObjs(TCNO, boardCno)
        CDrawing.CalParamByfids(CadObj, TCNO, boardCno)
        '找点所在的封闭区域
        CDrawing.GetAllClose(CadObj, TCNO, closePs)
        If closePs Is Nothing OrElse closePs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If

        For i As Integer = 0 To closePs.Length - 1
            Call DrawBD(closePs(i))
        Next i

        CDrawing = Nothing
    End Sub

    ''' <summary>
    ''' 画板洞
    ''' </summary>
    Private Sub DrawBD(ByVal BoardPS As Collection)
        ' Skips the region's first item, then loads each further point's object and sorts it into
        ' lines or arcs. Anything that is not a PolyLineBlock is cast to ArcBlock, so regions must
        ' hold only those two kinds.
        Dim objvar As GraphicsBlock
        Dim ArcObjs() As ArcBlock
        Dim i As Integer
        Dim ss As PointDouble

        Dim lineObjs() As PolyLineBlock
        Dim c As UserPoint
        lineObjs = Nothing
        ArcObjs = Nothing
        objvar = Nothing
        For i = 2 To BoardPS.Count
            c = BoardPS(i)
            objvar = CadObj.GetObjValue(c.fno, c.fid)


            If TypeOf objvar Is PolyLineBlock Then
                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                    lineObjs(lineObjs.Length - 1) = CType(objvar, PolyLineBlock)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                    lineObjs(lineObjs.Length - 1) = CType(objvar, PolyLineBlock)
                End If
            Else
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)
                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)
                End If
                ArcObjs(ArcObjs.Length - 1) = CType(objvar, ArcBlock)
            End If
        Next i

        ss = GetLabLoction(lineObjs, ArcObjs)
        ApendBD(lineObjs, ArcObjs, ss)

    End Sub

    Private Sub ApendBD(ByVal lineObjs() As PolyLineBlock, ByVal ArcObjs() As ArcBlock, ByVal temppt As PointDouble)
        Dim penCode As Integer
        Dim layParam As Integer

        ' Hole records use the hole layer's pen for both pen arguments, type 0 and an empty
        ' caption. Their status is the item id from ApendBDParam.
        penCode = DBOperationClass.GetLayPenCode("板洞")
        layParam = ApendBDParam()

        Dim r As GraphyRec
        r = New GraphyRec
        r.fid = ProjFid.NextVal()
        r.type = 0
        r.status = layParam
        r.caption = ""
        AddUnion(RealBDCNO, r, CadObj, lineObjs, ArcObjs, penCode, penCode)

    End Sub

    Private Function ApendBDParam() As Integer
        ' Reserves the next item, property and parameter ids. It inserts an item row linking them
        ' with two zero values and a property row with 1, then returns the item id.
        Dim cptitem As Integer
        Dim cptproperty As Integer
        Dim cptparam As Integer
        cptitem = LayParamClass.GetLay_cpt_itemNextId()
        cptproperty = LayParamClass.GetLay_cpt_propertyNextId()
        cptparam = LayParamClass.GetLay_ParamNextId()
        Dim intVal As Integer
        intVal = 0
        LayParamClass.Insertlay_cpt_item(cptitem, cptproperty, intVal, intVal, cptparam)
        LayParamClass.Insertlay_cpt_property(cptproperty, 1)

        Return cptitem

    End Function
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)

        ' Clears and re-creates the target paper's hole layer, then copies each object that
        ' GetFidsByField returns for field 2 with value 0 from the source layer X to the target
        ' layer Y. One record is reused for every copy, with type 0 and an empty caption; each
        ' copy gets a new fid and its own EditLayParam parameter. The CadObj parameter hides the
        ' inherited field inside this method.
        Dim tempCno(0) As Integer
        Dim g As GraphyRec
        Dim X As Integer = 0
        Dim Y As Integer = 0
        tempCno(0) = CadObj.GetRealFno(mPaperId, BDCNO)


        Dim penCode As Integer = DBOperationClass.GetLayPenCode(comptype)
        Dim i As Integer
        LayerObjectClass.ClearLayer(tempCno, penCode, CadObj)

        InitLayer("板洞", mPaperId)

        Dim NewParam As Integer
        Dim NewFid As Integer
        Dim tempObj As GraphicsBlock

        Dim typeValue As Integer = 0


        X = 0
        Y = 0
        X = CadObj.GetRealFno(yPaperId, BDCNO)
        Y = CadObj.GetRealFno(mPaperId, BDCNO)

        Dim FidArry() As Integer = Nothing

        CadObj.GetFidsByField(X, FidArry, 2, 0)

        ' With no matching source objects, the target layer stays cleared.
        If FidArry Is Nothing Then Exit Sub
        If FidArry.Length = 0 Then Exit Sub
        Dim Index As Integer
        typeValue = 0
        g = New GraphyRec
        g.caption = ""
        g.type = typeValue

        For i = 0 To FidArry.Length - 1
            Index = FidArry(i)
            NewFid = ProjFid.NextVal()
            NewParam = LayParamClass.EditLayParam(CadObj, X, Index, 0, 0)
            g.status = NewParam
            g.fid = NewFid
            tempObj = CadObj.GetObjValue(X, Index)
            CadObj.AppendObject(Y, tempObj, g)
        Next i

    End Sub


    ''' <summary>
    ''' 设置初始状态
    ''' </summary>
    Private Sub SetInitState()
        ' Sets the default tool, limited to the slab and slab-label layers, with a pick cursor and
        ' a prompt to select a slab. It also clears the temporary drawing and the pick flags, so
        ' the next left click selects a slab.
        ReDim CNOArry(1)
        CNOArry(0) = RealPBCNO
        CNOArry(1) = RealPBFCNO
        Call CadObj.SetTool(ToolInfo.tiDEFAULT, CNOArry, True)
        Call CadObj.SetTipInfo(TipType.ttAskForDblPoint, "请选择板", "")
        Call CadObj.SetStatusTip("请选择板")
        Call CadObj.SetCursor(CursorType.crPick)
        Call CadObj.ResetTracePS()
        Call DeleteTempDrawing()
        IsSelectBoard = False
        SelectBoardType = 0
    End Sub

End Class
