' Creates closed outline records on the RealMTCNO layer, each with a caption label on RealMTFCNO,
' using the input mode that MTJStyle holds after MTJStyleDlg closes. Init prepares the chosen
' mode, and the overridden mouse, key and text handlers then branch on MTJStyle: mode 1 commits
' offset wall outlines on right-click, mode 2 hands input to DrawAreaObj, mode 3 takes a two-click
' rectangle, and modes 4 and 5 run at once over the whole wall layer. The automatic modes draw
' offset wall lines and cut-out outlines into the BaseComponet.TCNO layer through
' GirderBreakClass, search that layer for closed areas, and commit each area through
' ApendCreateMTJ1. A shape and its label share one GraphyRec, so one fid names both, and Delete
' and CopyObj find the label on the layer number one above the shape's layer.
Imports System.Windows.Forms
Imports CadLib
Imports Func

Public Class LayMTJClass
    Inherits BaseClass
    Public Shared MTCNO As Integer = 807
    Public Shared MTFCNO As Integer = 808
    ''' <summary>
    ''' Resolved once, when the instance is built; every append and lookup in this class that uses
    ''' RealMTCNO or RealMTFCNO uses these stored numbers.
    ''' </summary>
    Public RealMTCNO As Integer = GetRealCNO(MTCNO)
    Public RealMTFCNO As Integer = GetRealCNO(MTFCNO)
    ''' <summary>
    ''' Shared, so the last chosen mode applies to every instance; it is read after MTJStyleDlg
    ''' returns OK, and the input handlers branch on it.
    ''' </summary>
    Public Shared MTJStyle As Integer = 0
    ''' <summary>
    ''' Shared offset passed to TransformIntOutClose1; modes 1, 4 and 5 read it only after
    ''' MTJExtendLenDlg returns OK.
    ''' </summary>
    Public Shared ExtendLen As Integer = 0
    Dim MTJPs As PointDouble() = Nothing
    Dim MouseMoveFlag As Boolean = False
    Dim TempPs As Collection() = Nothing
    ''' <summary>
    ''' Created in Init only for mode 2; the mode-2 branches of the handlers forward their events to
    ''' it.
    ''' </summary>
    Dim DrawAreaObj As DrawAreaModleClass
    Dim Upflag As Boolean = False        '记录第一步状态
    ''' <summary>
    ''' Offset outlines that DrawTempMidObj builds in mode 1 and the same right-click then commits;
    ''' Nothing means no closed area was found.
    ''' </summary>
    Dim Unions As UnionBlock() = Nothing
    ''' <summary>
    ''' Text height given to every label that AddMTJFont creates.
    ''' </summary>
    Public MTJFontSize As Integer = 300
#Region "KeyPress 设置取消键消息"
    ''' <summary>
    ''' In mode 2 the key goes to the area helper first, and state is reset only when the helper
    ''' declines it or does not exist; in every other mode any key resets.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If MTJStyle = 2 Then
            If DrawAreaObj Is Nothing Then
                ResetState()
            Else
                If Not DrawAreaObj.subKeyPress(key) Then
                    ResetState()
                End If
            End If
        Else
            ResetState()
        End If



    End Sub
#End Region
#Region " Init 初始化选择构件命令"
    Public Overrides Sub Init()
        ' Stops with a message before any dialog or layer setup when IsCurRow is false.
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            Exit Sub
        End If

        Dim styleDlg As New MTJStyleDlg
        ' Cancelling the style dialog leaves the tool untouched; both layers are initialised only
        ' after OK.
        If styleDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        InitLayer("满堂基")
        InitLayer("临时图层")
        ' Modes 1 to 3 only set up interaction here, and the click handlers finish them; modes 4
        ' and 5 generate everything inside this call.
        Select Case MTJStyle
            Case 1
                DeleteTempDrawing()
                setAutetoInitState()
            Case 2
                ' A fresh helper each time, so points left over from an earlier mode-2 run are
                ' discarded.
                DrawAreaObj = New DrawAreaModleClass
                DrawAreaObj.subInit(Me.CadObj, False)
                CadObj.Repaint(1)
            Case 3
                SetRecInitState()
            Case 4
                DeleteTempDrawing()
                Dim extendLenDlg As New MTJExtendLenDlg
                ' Cancelling the extend-length dialog exits before any generation, and ExtendLen
                ' is used only after OK.
                If extendLenDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                Dim marquee As New MarqueeProgressClass
                marquee.StartProgress("正在生成满堂基...")
                ' The Finally block closes the progress marquee even when generation throws.
                Try
                    CreateMTJ(ExtendLen)
                Finally
                    marquee.EndProgress()
                End Try

                ' With MTJStyle at 4, KeyPress(0) goes straight to ResetState, which ends the
                ' command after generation.
                KeyPress(0)
                DeleteTempDrawing()
            Case 5
                DeleteTempDrawing()
                Dim extendLenDlg As New MTJExtendLenDlg
                If extendLenDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                Dim marquee As New MarqueeProgressClass
                marquee.StartProgress("正在生成满堂基...")
                Try

                    ' Mode 5 differs from mode 4 only in skipping the DrawJCLClass.JCLCNO1
                    ' cut-outs.
                    CreateMTJbyDLJC(ExtendLen)
                Finally
                    marquee.EndProgress()
                End Try
                KeyPress(0)
                DeleteTempDrawing()

        End Select
    End Sub
    ''' <summary>
    ''' Finds the closed areas on layer fno and offsets each one by ExtendLen with
    ''' TransformIntOutClose1. reclosePs gets one collection of CloseInfo per area, in the same
    ''' order as the areas. Returns False and clears the selection when no area exists, so callers
    ''' can stop before drawing anything.
    ''' </summary>
    Private Function CreateOutWallLine(ByVal fno As Integer, ByVal ExtendLen As Integer, ByRef reclosePs() As Collection) As Boolean
        Dim mycloseobj As New CloseClass
        Dim MaxCloseObjs() As Collection = Nothing
        Dim MaxCoSEobjsPolar() As Collection = Nothing
        mycloseobj.CalParam(Me.CadObj, fno)
        mycloseobj.GetMaxCloseArea(Me.CadObj, MaxCloseObjs, MaxCoSEobjsPolar)
        '=================获取内墙皮线================='
        If MaxCloseObjs Is Nothing OrElse MaxCloseObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Return False
        End If
        ' Sized to the area count; an entry stays Nothing if TransformIntOutClose1 yields no
        ' collection, and callers skip such entries.
        ReDim reclosePs(MaxCloseObjs.Length - 1)

        For i As Integer = 0 To MaxCloseObjs.Length - 1
            Dim Ps As Collection = Nothing
            mycloseobj.TransformIntOutClose1(Me.CadObj, MaxCloseObjs(i), MaxCoSEobjsPolar(i), Ps, False, ExtendLen)
            reclosePs(i) = Ps
        Next
        mycloseobj = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Runs four passes in a fixed order: offset wall edges, JCLCNO1 outlines and CTCNO outlines
    ''' are all drawn into the TCNO layer through GirderBreakClass, and only then are closed areas
    ''' searched on that layer. The search reads back what was drawn, so a pass added after it would
    ''' not split any area.
    ''' </summary>
    Private Sub CreateMTJ(ByVal ExtendLen As Integer)
        Dim fno As Integer = GetRealCNO(WallClass.QCNO)
        Dim reclosePs() As Collection = Nothing
        If Not CreateOutWallLine(fno, ExtendLen, reclosePs) Then Exit Sub


        Dim mygir As New Func.GirderBreakClass
        mygir.CadObj = Me.CadObj
        ' Every DrawLine and DrawArc below writes to this layer, which the closed-area search at
        ' the end reads back.
        mygir.fno = GetRealCNO(BaseComponet.TCNO)


        '先把墙线打断融进梁体平面图
        For i As Integer = 0 To reclosePs.Length - 1
            Dim ps As Collection = reclosePs(i)
            If ps Is Nothing Then Continue For
            Dim count As Integer = 0
            Dim g As New GraphyRec
            ' Collection indices start at 1, so the loop runs from 1 to Count.
            For j As Integer = 1 To ps.Count
                Dim cloinfo As CloseInfo = ps(j)
                Dim obj As GraphicsBlock = cloinfo.Obj

                If Not obj Is Nothing Then
                    If TypeOf obj Is PolyLineBlock Then
                        Dim pt1 As PointDouble = Nothing
                        Dim pt2 As PointDouble = Nothing
                        obj.GetBegEndPoint(pt1, pt2)
                        mygir.DrawLine(pt1, pt2, 0)
                    ElseIf TypeOf obj Is ArcBlock Then
                        Dim pt1 As PointDouble = Nothing
                        Dim pt2 As PointDouble = Nothing
                        obj.GetBegEndPoint(pt1, pt2)
                        Dim ORI As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                        ' Start and end are swapped and subtracted from 360, which mirrors the arc
                        ' and keeps its sweep: StartAng 30 and EndAng 90 become 270 to 330, still
                        ' 60 degrees.
                        Dim startAng As Double = 360 - CType(obj, ArcBlock).EndAng
                        Dim endAng As Double = 360 - CType(obj, ArcBlock).StartAng
                        mygir.DrawArc(ORI, r, startAng, endAng, 0)

                    End If

                End If
            Next
        Next

        '抠剪布置图
        Dim JCLFids() As Integer = Nothing
        ' Outlines on the JCLCNO1 layer are drawn into TCNO so that they split the wall areas.
        Dim JCLfno As Integer = GetRealCNO(DrawJCLClass.JCLCNO1)
        Me.CadObj.GetAllObjs(JCLfno, JCLFids)
        If Not JCLFids Is Nothing Then
            For Each fid As Integer In JCLFids


                Dim obj As GraphicsBlock = CadObj.GetObjValue(JCLfno, fid)
                If obj Is Nothing Then Continue For

                If TypeOf obj Is PolyLineBlock Then

                    Dim pts As PointDouble() = CType(obj, PolyLineBlock).ps
                    If pts Is Nothing Then Continue For
                    ' Draws each consecutive edge, and the line after the loop joins the last
                    ' point back to the first; a four-point outline gives three edges here plus
                    ' that one, four in total.
                    For ii As Integer = 0 To pts.Length - 2
                        mygir.DrawLine(pts(ii), pts(ii + 1), -2)

                    Next
                    mygir.DrawLine(pts(pts.Length - 1), pts(0), -2)

                ElseIf TypeOf obj Is UnionBlock Then

                    For Each cloObj As Object In CType(obj, UnionBlock).data
                        If TypeOf cloObj Is PolyLineBlock Then
                            Dim pt1cad As New PointDouble
                            Dim pt2cad As New PointDouble

                            CType(cloObj, PolyLineBlock).GetBegEndPoint(pt1cad, pt2cad)
                            mygir.DrawLine(pt1cad, pt2cad, 0)

                        ElseIf TypeOf cloObj Is ArcBlock Then

                            Dim ori As PointDouble = ComponentMath.GetOriginPtByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim r As Double = ComponentMath.GetRadiusByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim endang As Double = 360 - CType(cloObj, ArcBlock).EndAng
                            Dim startang As Double = 360 - CType(cloObj, ArcBlock).StartAng

                            ' The angles are mirrored as for walls, but the arc gets 1 as its last
                            ' argument, whereas lines inside the same union get 0 and the polyline
                            ' edges above get -2.
                            mygir.DrawArc(ori, r, endang, startang, 1)

                        End If
                    Next
                End If
            Next
        End If
        '=========抠电缆槽=================
        Dim CTFIDS() As Integer = Nothing
        ' The same cut-out pass for the DJCTClass.CTCNO layer, except that every edge, arcs
        ' included, is drawn with -2.
        Dim ctfno As Integer = GetRealCNO(DJCTClass.CTCNO)
        Me.CadObj.GetAllObjs(ctfno, CTFIDS)

        If Not CTFIDS Is Nothing Then
            For Each fid As Integer In CTFIDS


                Dim obj As GraphicsBlock = CadObj.GetObjValue(ctfno, fid)
                If obj Is Nothing Then Continue For

                If TypeOf obj Is PolyLineBlock Then

                    Dim pts As PointDouble() = CType(obj, PolyLineBlock).ps
                    If pts Is Nothing Then Continue For
                    For ii As Integer = 0 To pts.Length - 2
                        mygir.DrawLine(pts(ii), pts(ii + 1), -2)

                    Next
                    mygir.DrawLine(pts(pts.Length - 1), pts(0), -2)

                ElseIf TypeOf obj Is UnionBlock Then

                    For Each cloObj As Object In CType(obj, UnionBlock).data
                        If TypeOf cloObj Is PolyLineBlock Then
                            Dim pt1cad As New PointDouble
                            Dim pt2cad As New PointDouble

                            CType(cloObj, PolyLineBlock).GetBegEndPoint(pt1cad, pt2cad)
                            mygir.DrawLine(pt1cad, pt2cad, -2)

                        ElseIf TypeOf cloObj Is ArcBlock Then

                            Dim ori As PointDouble = ComponentMath.GetOriginPtByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim r As Double = ComponentMath.GetRadiusByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim endang As Double = 360 - CType(cloObj, ArcBlock).EndAng
                            Dim startang As Double = 360 - CType(cloObj, ArcBlock).StartAng

                            mygir.DrawArc(ori, r, endang, startang, -2)

                        End If
                    Next
                End If
            Next
        End If

        '创建构件线

        Dim myCloseObj As New CloseClass
        Dim MaxCloseObjs() As Collection = Nothing
        Dim MaxCoSEobjsPolar() As Collection = Nothing
        ' Reads back the merged lines on TCNO, and each closed area found there becomes one
        ' outline.
        myCloseObj.CalParam(Me.CadObj, GetRealCNO(BaseComponet.TCNO))
        myCloseObj.GetMaxCloseArea(Me.CadObj, MaxCloseObjs, MaxCoSEobjsPolar)
        If MaxCloseObjs Is Nothing OrElse MaxCloseObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If


        ' Only the polar collections are passed on; MaxCloseObjs serves here just for the count
        ' and the empty check.
        For i As Integer = 0 To MaxCloseObjs.Length - 1
            ApendCreateMTJ1(MaxCoSEobjsPolar(i), Me.GetCurType)
        Next
        myCloseObj = Nothing


    End Sub
    ''' <summary>
    ''' Same steps as CreateMTJ without the JCLCNO1 pass: the offset wall edges and CTCNO outlines
    ''' go into TCNO, and the closed areas found there are committed through ApendCreateMTJ1.
    ''' </summary>
    Private Sub CreateMTJbyDLJC(ByVal ExtendLen As Integer)

        Dim fno As Integer = GetRealCNO(WallClass.QCNO)
        Dim reclosePs() As Collection = Nothing
        If Not CreateOutWallLine(fno, ExtendLen, reclosePs) Then Exit Sub


        Dim mygir As New Func.GirderBreakClass
        mygir.CadObj = Me.CadObj
        mygir.fno = GetRealCNO(BaseComponet.TCNO)


        '先把墙线打断融进梁体平面图
        For i As Integer = 0 To reclosePs.Length - 1
            Dim ps As Collection = reclosePs(i)
            If ps Is Nothing Then Continue For
            Dim count As Integer = 0
            Dim g As New GraphyRec
            For j As Integer = 1 To ps.Count
                Dim cloinfo As CloseInfo = ps(j)
                Dim obj As GraphicsBlock = cloinfo.Obj

                If Not obj Is Nothing Then
                    If TypeOf obj Is PolyLineBlock Then
                        Dim pt1 As PointDouble = Nothing
                        Dim pt2 As PointDouble = Nothing
                        obj.GetBegEndPoint(pt1, pt2)
                        mygir.DrawLine(pt1, pt2, 0)
                    ElseIf TypeOf obj Is ArcBlock Then
                        Dim pt1 As PointDouble = Nothing
                        Dim pt2 As PointDouble = Nothing
                        obj.GetBegEndPoint(pt1, pt2)
                        Dim ORI As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
                        Dim startAng As Double = 360 - CType(obj, ArcBlock).EndAng
                        Dim endAng As Double = 360 - CType(obj, ArcBlock).StartAng
                        mygir.DrawArc(ORI, r, startAng, endAng, 0)

                    End If

                End If
            Next
        Next

        Dim JCLFids() As Integer = Nothing
        '=========抠电缆槽=================
        Dim CTFIDS() As Integer = Nothing
        Dim ctfno As Integer = GetRealCNO(DJCTClass.CTCNO)
        Me.CadObj.GetAllObjs(ctfno, CTFIDS)

        If Not CTFIDS Is Nothing Then
            For Each fid As Integer In CTFIDS


                Dim obj As GraphicsBlock = CadObj.GetObjValue(ctfno, fid)
                If obj Is Nothing Then Continue For

                If TypeOf obj Is PolyLineBlock Then

                    Dim pts As PointDouble() = CType(obj, PolyLineBlock).ps
                    If pts Is Nothing Then Continue For
                    For ii As Integer = 0 To pts.Length - 2
                        mygir.DrawLine(pts(ii), pts(ii + 1), -2)

                    Next
                    mygir.DrawLine(pts(pts.Length - 1), pts(0), -2)

                ElseIf TypeOf obj Is UnionBlock Then

                    For Each cloObj As Object In CType(obj, UnionBlock).data
                        If TypeOf cloObj Is PolyLineBlock Then
                            Dim pt1cad As New PointDouble
                            Dim pt2cad As New PointDouble

                            CType(cloObj, PolyLineBlock).GetBegEndPoint(pt1cad, pt2cad)
                            mygir.DrawLine(pt1cad, pt2cad, -2)

                        ElseIf TypeOf cloObj Is ArcBlock Then

                            Dim ori As PointDouble = ComponentMath.GetOriginPtByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim r As Double = ComponentMath.GetRadiusByMbr(CType(cloObj, GraphicsBlock).DblMbr)
                            Dim endang As Double = 360 - CType(cloObj, ArcBlock).EndAng
                            Dim startang As Double = 360 - CType(cloObj, ArcBlock).StartAng

                            mygir.DrawArc(ori, r, endang, startang, -2)

                        End If
                    Next
                End If
            Next
        End If

        '创建构件线

        Dim myCloseObj As New CloseClass
        Dim MaxCloseObjs() As Collection = Nothing
        Dim MaxCoSEobjsPolar() As Collection = Nothing
        myCloseObj.CalParam(Me.CadObj, GetRealCNO(BaseComponet.TCNO))
        myCloseObj.GetMaxCloseArea(Me.CadObj, MaxCloseObjs, MaxCoSEobjsPolar)
        If MaxCloseObjs Is Nothing OrElse MaxCloseObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If


        ' Each polar collection found on TCNO becomes one record, if ApendCreateMTJ1 accepts it.
        For i As Integer = 0 To MaxCloseObjs.Length - 1
            ApendCreateMTJ1(MaxCoSEobjsPolar(i), Me.GetCurType)
        Next
        myCloseObj = Nothing
        mygir = Nothing

    End Sub
    ''' <summary>
    ''' Treats reclosePs as an ordered list of UserPoints in which each entry from the second one
    ''' onward ends an edge that starts at the previous entry. It rebuilds each edge as a line or an
    ''' arc and adds them as one union record plus a label. Five points give four edges: P1 to P2,
    ''' P2 to P3, P3 to P4 and P4 to P5.
    ''' </summary>
    Private Sub ApendCreateMTJ1(ByVal reclosePs As Collection, ByVal type As Integer)
        Dim cloobjs As New Collection
        Dim bTq As Boolean = False
        For i As Integer = 2 To reclosePs.Count
            Dim curinfo As UserPoint = CType(reclosePs(i), UserPoint)
            ' A fid of -1 refers to no stored object, so the edge is taken as a straight line
            ' between the two points.
            If curinfo.fid = -1 Then

                cloobjs.Add(LineObj(CType(reclosePs(i - 1), UserPoint).Pt, CType(reclosePs(i), UserPoint).Pt))
            Else
                Dim mgr As New GraphyRec

                Dim obj As GraphicsBlock = CadObj.GetObjValue(CType(reclosePs(i), UserPoint).fno, CType(reclosePs(i), UserPoint).fid, mgr)
                ' bTq is set from the record type before the null check, so a type-0 record counts
                ' even when its object is missing.
                If mgr.type = 0 Then bTq = True
                If obj Is Nothing Then Continue For
                If TypeOf obj Is PolyLineBlock Then
                    cloobjs.Add(LineObj(CType(reclosePs(i - 1), UserPoint).Pt, CType(reclosePs(i), UserPoint).Pt))
                Else
                    Dim orgpt As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
                    Dim endang As Double = 0
                    Dim startang As Double = 0
                    ' Only the part of the arc between the two points is kept; GetBegEndPtAngle
                    ' gives its angles, and the centre and radius come from the whole arc's
                    ' bounding box.
                    Call LayerObjectClass.GetBegEndPtAngle(CType(reclosePs(i - 1), UserPoint).Pt, CType(reclosePs(i), UserPoint).Pt, CType(obj, ArcBlock), endang, startang)

                    cloobjs.Add(ArcObj(orgpt, ComponentMath.GetRadiusByMbr(obj.DblMbr), endang, startang))
                End If
            End If
        Next
        '如果没有光伏墙边 就不需要满堂基
        If Not bTq Then Exit Sub
        ' Unlike ApendCreateMTJ, this path does not check for overlap with existing outlines.
        Dim laypencode As Integer = DBOperationClass.GetLayPenCode(type)
        Dim mgr1 As New GraphyRec
        Dim status1 As Integer = LayParamClass.ApendLayParam()
        mgr1.fid = ProjFid.NextVal
        mgr1.type = type
        mgr1.status = status1
        mgr1.caption = DBOperationClass.GetNameByType(mgr1.type)
        ' The union gets the type's pen code, and its label takes the same record and pen code on
        ' RealMTFCNO.
        Dim Union1 As UnionBlock = Me.AddUnion(Me.RealMTCNO, mgr1, Me.CadObj, cloobjs, laypencode, 0)

        Dim pt1 As PointDouble = GetLabLoction(Union1)
        AddMTJFont(Me.RealMTFCNO, mgr1, Me.CadObj, pt1, pt1, laypencode)


    End Sub
    '判断是布置区域是否重叠
    Public Function IsAreaCoincideByData(ByVal Ps As Collection, ByVal penColor As Integer) As Boolean
        ' Builds a union from the CloseInfo shapes, takes its bounding box, and compares it with
        ' every RealMTCNO object found in that box. A Nothing collection counts as overlapping, so
        ' ApendCreateMTJ adds nothing for it.
        If Ps Is Nothing Then Return True
        Dim UnionObj As New UnionBlock
        For i As Integer = 1 To Ps.Count
            UnionObj.data.Add(CType(Ps(i), CloseInfo).Obj)
        Next
        If UnionObj Is Nothing Then
            Return False
        End If
        LayerObjectClass.SetUnionDblMbr(UnionObj)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(UnionObj, mbr)
        Dim objs() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(Me.CadObj, mbr, RealMTCNO, objs)   '获取包含的对象
        If Not objs Is Nothing Then
            For Each obj As GraphicsBlock In objs
                ' An object counts only when its pen code is penColor or one above it: with
                ' penColor 5, codes 5 and 6 are compared and 7 is ignored.
                If (obj.PenCode = penColor Or obj.PenCode = penColor + 1) Then
                    If LayerObjectClass.IsSameGraphy(obj, UnionObj) Then Return True
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Adds the CloseInfo shapes as one union record with a label, unless IsAreaCoincideByData
    ''' finds an existing outline with the same shape and a matching pen code.
    ''' </summary>
    Private Sub ApendCreateMTJ(ByVal cloobjs As Collection, ByVal type As Integer)
        Dim laypencode As Integer = DBOperationClass.GetLayPenCode(type)
        '=============优化新绘制的满堂基不能和已布置好的满堂基叠加================'
        If IsAreaCoincideByData(cloobjs, laypencode) Then
            Return
        End If
        Dim gra As New GraphyRec
        Dim status As Integer = LayParamClass.ApendLayParam()


        gra.fid = ProjFid.NextVal
        gra.type = type
        gra.status = status
        gra.caption = DBOperationClass.GetNameByType(gra.type)
        ' This AddUnion overload takes the shapes themselves, so the CloseInfo wrappers are
        ' removed first.
        Dim cloobjs1 As New Collection
        For i As Integer = 1 To cloobjs.Count
            cloobjs1.Add(CType(cloobjs(i), CloseInfo).Obj)
        Next
        Dim Union As UnionBlock = Me.AddUnion(Me.RealMTCNO, gra, Me.CadObj, cloobjs1, laypencode, 0)

        Dim pt1 As PointDouble = GetLabLoction(Union)
        AddMTJFont(Me.RealMTFCNO, gra, Me.CadObj, pt1, pt1, laypencode)
    End Sub
#End Region
    '设置自动绘制状态
    Private Sub setAutetoInitState()
        ' Allows clicks on seven layers: the three wall layers, the wall auxiliary layer and the
        ' three DrawJCLClass layers.
        ReDim CNOArry(6)
        Me.CNOArry(0) = Me.GetRealCNO(WallClass.QCNO)             '设置主要选择物件
        Me.CNOArry(1) = Me.GetRealCNO(WallClass.QCNO1)             '设置主要选择物件
        Me.CNOArry(2) = Me.GetRealCNO(WallClass.QCNO2)
        Me.CNOArry(3) = Me.GetRealCNO(WallClass.QFCNO)         'CNOArry暂时构件线层和辅助层
        Me.CNOArry(4) = GetRealCNO(DrawJCLClass.JCLCNO)
        Me.CNOArry(5) = GetRealCNO(DrawJCLClass.JCLCNO1)
        Me.CNOArry(6) = GetRealCNO(DrawJCLClass.JCLFCNO)
        CadObj.SetTool(ToolInfo.Click, Me.CNOArry, True)
        CadObj.SetTipInfo(TipType.tiGetOneObject, "请选择墙体", "")
        CadObj.SetStatusTip("请选择墙体")
        CadObj.SetCursor(CursorType.Click)

        ' Clearing Unions keeps outlines from an earlier right-click from being committed a second
        ' time.
        Unions = Nothing
    End Sub
    ''' <summary>
    ''' Puts the rectangle tool back to its first-corner state; LeftClick calls it after each
    ''' rectangle, so rectangles can be drawn one after another.
    ''' </summary>
    Private Sub SetRecInitState()
        CadObj.SetTool(ToolInfo.Rectangle, Nothing, True)
        CadObj.SetTipInfo(TipType.tiNoTip, "", "")
        CadObj.SetCursor(CursorType.Rect)
        CadObj.ResetTracePS()
        Upflag = False
        CadObj.SetStatusTip("")
    End Sub
    ''' <summary>
    ''' Typed values matter only in mode 2, where they go to the area helper.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If MTJStyle = 2 Then
            Me.DrawAreaObj.subTextEnter(Value1, Value2)
        End If
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        Select Case MTJStyle
            Case 1
                ' With nothing selected, a right-click ends the command instead of building
                ' outlines.
                If CadObj.SelectFid Is Nothing Then
                    KeyPress(0)
                    Exit Sub
                End If
                Dim extendLenDlg As New MTJExtendLenDlg
                If extendLenDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                ' Rebuilds Unions from every closed area on the wall layer, offset by ExtendLen;
                ' if the result is empty, the selection is cleared and the tool stays in mode 1.
                DrawTempMidObj()
                If Unions Is Nothing Then
                    Me.CadObj.ClearSelected(True)
                    Me.CadObj.Repaint(1)
                    Exit Sub
                End If


                Me.CadObj.NewStep()
                Dim tempFno() As Integer = Nothing '得到临时层层号
                Dim tempPenCode As Integer '得到临时层颜色
                Dim tempgra As New GraphyRec '创建图元属性实体
                ' One GraphyRec is reused for all outlines; only fid and status change on each
                ' pass, so every outline and its label get their own fid.
                tempgra.type = GetCurType()
                tempgra.caption = DBOperationClass.GetNameByType(tempgra.type)
                tempPenCode = DBOperationClass.GetLayPenCode((tempgra.type))
                For i As Integer = 0 To Unions.Length - 1

                    Dim status As Integer = LayParamClass.ApendLayParam()
                    tempgra.fid = ProjFid.NextVal
                    tempgra.status = status
                    Me.CadObj.AppendObject(Me.RealMTCNO, CType(Unions(i), GraphicsBlock), tempgra)
                    Dim Pt1 As PointDouble = GetLabLoction(CType(Unions(i), UnionBlock))
                    AddMTJFont(Me.RealMTFCNO, tempgra, Me.CadObj, Pt1, Pt1, tempPenCode)

                Next
                ReDim tempFno(0)
                tempFno(0) = GetRealCNO(BaseComponet.TCNO)

                ' Temporary TCNO objects are removed before the tool goes back to wall selection
                ' for the next pick.
                LayerObjectClass.DeleteTempObj(Me.CadObj, tempFno)
                setAutetoInitState()
                Me.CadObj.Repaint(1)
                Me.CadObj.ClearSelected(True)
                Me.CadObj.Repaint(1)
            Case 2
                ' When the helper does not accept the right-click, its points are cleared and key
                ' 27 is sent through KeyPress, which resets the command unless the helper takes
                ' that key.
                If Not DrawAreaObj.subRightClick(X, Y, ret) Then
                    DrawAreaObj.ClearParam()
                    KeyPress(27)
                    Exit Sub
                End If
                Dim areaPs() As Collection = Nothing
                ' CreateArea gives one point collection per closed area, and DrawMTJ turns each
                ' collection into a record.
                DrawAreaObj.CreateArea(areaPs)
                If Not areaPs Is Nothing Then
                    Me.CadObj.NewStep()
                    For i As Integer = 0 To areaPs.Length - 1
                        DrawMTJ(areaPs(i))
                    Next

                End If
                ' ClearParam followed by InitParam readies the helper for another area without
                ' leaving the tool.
                DrawAreaObj.ClearParam()
                DrawAreaObj.InitParam()
                Me.CadObj.Repaint(1)
            Case 3
                KeyPress(0)
            Case Else
                KeyPress(0)
        End Select
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        Select Case MTJStyle
            Case 1
                CadObj.GetSelectedObj()
            Case 2
                DrawAreaObj.subLeftClick(X, Y, ret)
            Case 3
                ' The first click only records that the first corner was taken; the second click
                ' builds the rectangle from the traced points.
                If Not Upflag Then
                    Upflag = True
                    Exit Sub
                End If
                ' Identical corners make no rectangle; Upflag stays True, so the next click is
                ' taken as a new second corner.
                If ComponentMath.IsSamePoint(CadObj.TraceReal(0), CadObj.TraceReal(1)) Then Exit Sub
                '画图
                Dim ReDunionBlock As New UnionBlock
                Dim Pt1 As New PointDouble
                Dim MaxPt As New PointDouble
                Pt1 = CadObj.TraceReal(0)
                ' Each edge runs from one traced corner to a mixed corner: with corners (0,0) and
                ' (10,5) the four edges are (0,0)-(0,5), (0,0)-(10,0), (10,5)-(10,0) and
                ' (10,5)-(0,5).
                MaxPt.X = CadObj.TraceReal(0).X : MaxPt.Y = CadObj.TraceReal(1).Y
                ReDunionBlock.data.Add(LayerObjectClass.ConstructGraphy(Pt1, MaxPt))
                Pt1 = CadObj.TraceReal(0)
                MaxPt.X = CadObj.TraceReal(1).X : MaxPt.Y = CadObj.TraceReal(0).Y
                ReDunionBlock.data.Add(LayerObjectClass.ConstructGraphy(Pt1, MaxPt))

                Pt1 = CadObj.TraceReal(1)
                MaxPt.X = CadObj.TraceReal(1).X : MaxPt.Y = CadObj.TraceReal(0).Y
                ReDunionBlock.data.Add(LayerObjectClass.ConstructGraphy(Pt1, MaxPt))

                Pt1 = CadObj.TraceReal(1)
                MaxPt.X = CadObj.TraceReal(0).X : MaxPt.Y = CadObj.TraceReal(1).Y
                ReDunionBlock.data.Add(LayerObjectClass.ConstructGraphy(Pt1, MaxPt))


                Dim status As Integer = LayParamClass.ApendLayParam()
                Dim gra As New GraphyRec
                gra.fid = ProjFid.NextVal
                gra.type = GetCurType()
                gra.status = status
                gra.caption = DBOperationClass.GetNameByType(gra.type)
                ' The rectangle is given pen code 1; its label is added with pen 0 and then
                ' recoloured to 1 by SetGraphyColor.
                ReDunionBlock.PenCode = 1
                Me.AddGraphy(ReDunionBlock, Me.RealMTCNO, gra)
                Dim Pt2 As PointDouble = GetLabLoction(ReDunionBlock)
                AddMTJFont(Me.RealMTFCNO, gra, Me.CadObj, Pt2, Pt2, 0)

                Me.CadObj.SetGraphyColor(Me.RealMTFCNO, gra.fid, 1)

                SetRecInitState()

                CadObj.Repaint(1)

        End Select


    End Sub
    ''' <summary>
    ''' Only mode 2 follows the mouse, and only once its helper exists.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If MTJStyle = 2 Then
            If DrawAreaObj Is Nothing Then Exit Sub
            DrawAreaObj.subMouseMove(p)
        End If

    End Sub
#Region "Delete 删除命令"
    ''' <summary>
    ''' Removes the shape and its label by the same fid, taking the label layer as fno + 1, the
    ''' offset that CopyObj also uses.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Me.CadObj.DeleteObject(fno, fid)
        Me.CadObj.DeleteObject(fno + 1, fid)
    End Function

#End Region

#Region "leave 离开重置状态命令"
    ''' <summary>
    ''' Temporary drawing and state are cleared when the tool is left, so nothing half-built
    ''' remains.
    ''' </summary>
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)

    End Sub


#End Region

#Region "变更名称命令"
    ''' <summary>
    ''' Re-creates each outline and its label under a new fid, type, caption and pen code, then
    ''' deletes the old fid from both layers. If an fid has no shape, the loop stops there, and
    ''' neither the remaining fids nor the repaint are processed.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)

        For i As Integer = 0 To fids.Length - 1
            Dim Obj As GraphicsBlock = CadObj.GetObjValue(Me.RealMTCNO, fids(i))
            If Obj Is Nothing Then Exit Sub

            Dim status As Integer = LayParamClass.EditLayParam(Me.CadObj, Me.RealMTCNO, fids(i))
            Dim gra As New GraphyRec
            gra.status = status
            gra.fid = ProjFid.NextVal '重新生成一个图元id
            gra.type = type
            gra.caption = DBOperationClass.GetNameByType(type)
            Dim laypencode As Integer = DBOperationClass.GetLayPenCode(gra.type)
            ' The pen code is changed on the fetched object before that object is appended again
            ' under the new record.
            Obj.PenCode = laypencode
            Me.CadObj.AppendObject(Me.CadObj.GetRealFno(MTCNO), Obj, gra)
            Obj = Me.CadObj.GetObjValue(Me.CadObj.GetRealFno(MTFCNO), fids(i))
            ' The label is appended with the same new record, so shape and label keep sharing one
            ' fid.
            Me.CadObj.AppendObject(Me.CadObj.GetRealFno(MTFCNO), Obj, gra)

            ' The old fid is deleted only after both copies exist.
            Delete(Me.CadObj.GetRealFno(MTCNO), fids(i))
        Next
        CadObj.Repaint(1)
    End Sub
#End Region
    ''' <summary>
    ''' Offsets every closed area of the QCNO wall layer by ExtendLen and wraps the CloseInfo shapes
    ''' of each non-empty result in a UnionBlock. Unions is cleared first, so after the call it
    ''' holds only this call's outlines, or Nothing.
    ''' </summary>
    Private Function DrawTempMidObj() As Boolean
        Dim myCloseObj As New CloseClass
        Dim MaxCloseObjs() As Collection = Nothing
        Dim MaxCoSEobjsPolar() As Collection = Nothing
        myCloseObj.CalParam(Me.CadObj, GetRealCNO(WallClass.QCNO))
        myCloseObj.GetMaxCloseArea(Me.CadObj, MaxCloseObjs, MaxCoSEobjsPolar)
        Unions = Nothing
        If MaxCloseObjs Is Nothing OrElse MaxCoSEobjsPolar Is Nothing Then Return False
        For i As Integer = 0 To MaxCoSEobjsPolar.Length - 1
            Dim reclosePs As Collection = Nothing
            myCloseObj.TransformIntOutClose1(Me.CadObj, MaxCloseObjs(i), MaxCoSEobjsPolar(i), reclosePs, False, ExtendLen)

            If reclosePs Is Nothing Then Continue For

            If reclosePs.Count = 0 Then Continue For


            Dim tempUnion As New UnionBlock
            For j As Integer = 1 To reclosePs.Count

                tempUnion.data.Add(CType(reclosePs(j), CloseInfo).Obj)
            Next

            If tempUnion Is Nothing Then Continue For

            If Unions Is Nothing Then
                ReDim Unions(0)

            Else
                ' Grows the array by one slot each time; the new union goes into the last slot.
                ReDim Preserve Unions(Unions.Length)


            End If
            Unions(Unions.Length - 1) = CType(tempUnion, UnionBlock)

        Next

    End Function
    ''' <summary>
    ''' Returns five corners of the axis-aligned rectangle spanned by pt1 and pt2, starting at the
    ''' lower-left corner, with the fifth point repeating the first. The centre and the half sizes
    ''' are rounded with CInt, which rounds halves to even. pt1 (0,0) and pt2 (10,4) give (0,0),
    ''' (0,4), (10,4), (10,0), (0,0), while a width of 5 gives a half width of CInt(2.5) = 2.
    ''' </summary>
    Private Sub GetRectPs(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef RectPs() As PointDouble)
        Dim OrgPt As New PointDouble
        OrgPt.X = CInt((pt1.X + pt2.X) / 2)
        OrgPt.Y = CInt((pt1.Y + pt2.Y) / 2)
        Dim Width As Double = Math.Abs(pt1.X - pt2.X)
        Dim Height As Double = Math.Abs(pt1.Y - pt2.Y)
        ReDim RectPs(4)
        RectPs(0).X = OrgPt.X - CInt(Width / 2) : RectPs(0).Y = OrgPt.Y - CInt(Height / 2)
        RectPs(1).X = OrgPt.X - CInt(Width / 2) : RectPs(1).Y = OrgPt.Y + CInt(Height / 2)
        RectPs(2).X = OrgPt.X + CInt(Width / 2) : RectPs(2).Y = OrgPt.Y + CInt(Height / 2)
        RectPs(3).X = OrgPt.X + CInt(Width / 2) : RectPs(3).Y = OrgPt.Y - CInt(Height / 2)
        RectPs(4) = RectPs(0)
    End Sub
    ''' <summary>
    ''' Adds the given lines and arcs as one union record with a label; nothing is added when both
    ''' arrays are Nothing.
    ''' </summary>
    Public Sub ApendMTJ(ByVal LineObjs() As PolyLineBlock, ByVal arcObjs() As ArcBlock)

        If LineObjs Is Nothing AndAlso arcObjs Is Nothing Then Exit Sub

        Dim status As Integer = LayParamClass.ApendLayParam()
        Dim gra As New GraphyRec
        gra.fid = ProjFid.NextVal
        gra.status = status
        gra.type = Me.GetCurType()
        gra.caption = DBOperationClass.GetNameByType(gra.type)
        Dim laypencode As Integer = DBOperationClass.GetLayPenCode(gra.type)
        AddUnion(Me.RealMTCNO, gra, Me.CadObj, LineObjs, arcObjs, laypencode, 0)
        Dim Pt1 As PointDouble = GetLabLoction(LineObjs, arcObjs)
        AddMTJFont(Me.RealMTFCNO, gra, Me.CadObj, Pt1, Pt1, laypencode)
    End Sub
    '重新绘制满堂基
    Public Sub DrawMTJ(ByVal BoardPS As Collection)
        Dim PolyLineObjs() As PolyLineBlock = Nothing
        Dim ArcObjs() As ArcBlock = Nothing

        Dim TempObj As GraphicsBlock = Nothing
        ' The loop starts at the second point, as in ApendCreateMTJ1, and looks up the stored
        ' object that each point's fno and fid name.
        For i As Integer = 2 To BoardPS.Count
            TempObj = CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TempObj Is Nothing Then Continue For
            If TypeOf TempObj Is PolyLineBlock Then
                If PolyLineObjs Is Nothing Then
                    ReDim PolyLineObjs(0)
                    PolyLineObjs(PolyLineObjs.Length - 1) = CType(TempObj, PolyLineBlock)
                Else
                    ReDim Preserve PolyLineObjs(PolyLineObjs.Length)
                    PolyLineObjs(PolyLineObjs.Length - 1) = CType(TempObj, PolyLineBlock)
                End If
            Else
                ' Any object that is not a polyline is cast to ArcBlock.
                If ArcObjs Is Nothing Then
                    ReDim ArcObjs(0)

                Else
                    ReDim Preserve ArcObjs(ArcObjs.Length)

                End If
                ArcObjs(ArcObjs.Length - 1) = CType(TempObj, ArcBlock)
            End If

        Next
        Dim tpt As PointDouble = GetLabLoction(PolyLineObjs, ArcObjs)
        ' If no object was found, both arrays are still Nothing and ApendMTJ adds nothing.
        ApendMTJ(PolyLineObjs, ArcObjs)
    End Sub
    ''' <summary>
    ''' Maps pubid to pairs of layer codes and types, then calls EditObjectOther on every object of
    ''' each type on the matching real layer. The view is repainted after each pair.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        CadObj = theCadobj
        Dim CNOArr() As Integer = Nothing
        Dim TypeArr() As Integer = Nothing
        DBOperationClass.GetTypebyPubId(pubid, CNOArr, TypeArr)
        If TypeArr Is Nothing Then Exit Sub

        Dim CurfidsArr() As Integer = Nothing
        Dim Curfids() As Integer = Nothing
        For i As Integer = 0 To TypeArr.Length - 1
            Dim Truefno As Integer = GetRealCNO(CNOArr(i), MTCNO)
            Call GetFidsByType(Truefno, Me.CadObj, TypeArr(i), CurfidsArr)

            If CurfidsArr Is Nothing OrElse CurfidsArr.Length = 0 Then Continue For

            For j As Integer = 0 To CurfidsArr.Length - 1

                If Curfids Is Nothing Then
                    ReDim Curfids(0)
                Else
                    ReDim Preserve Curfids(Curfids.Length)
                End If

                Curfids(Curfids.Length - 1) = CurfidsArr(j)

                Me.CadObj.EditObjectOther(Truefno, CurfidsArr(j))
            Next
            Me.CadObj.Repaint(1)
        Next


    End Sub
    ''' <summary>
    ''' Creates a caption text of size MTJFontSize and places it with CalcLabPos from pt1 and pt2;
    ''' the callers in this class pass the same point for both. The text is appended under rec, so
    ''' it shares the shape's fid.
    ''' </summary>
    Public Sub AddMTJFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal pencode As Integer = 0)
        Dim TextObj As New TextObjectBlock
        TextObj.TextSize = MTJFontSize
        TextObj.TextStr = rec.caption
        TextObj.PenCode = pencode
        CalcLabPos(TextObj, pt1, pt2, 200)
        Cadobj.AppendObject(fno, TextObj, rec)
    End Sub
    ''' <summary>
    ''' Appends the union to the TCNO layer under a new fid with type 0, the record type that
    ''' ApendCreateMTJ1 looks for.
    ''' </summary>
    Private Sub ApendTempObj(ByVal Union As UnionBlock)
        Dim TmpGra As New GraphyRec
        TmpGra.fid = ProjFid.NextVal
        TmpGra.type = 0
        Me.CadObj.AppendObject(Me.GetRealCNO(BaseComponet.TCNO), Union, TmpGra)
    End Sub

    ''' <summary>
    ''' Replaces the outlines on paper mPaperId with copies of those on yPaperId. It first clears
    ''' both target layers for the component's pen code, then copies every shape and label that
    ''' CopyCom reports, each under a new fid.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim _fno(1) As Integer
        _fno(0) = CadObj.GetRealFno(mPaperId, MTCNO)
        _fno(1) = CadObj.GetRealFno(mPaperId, MTFCNO)
        Dim laypencode As Integer = DBOperationClass.GetLayPenCode(comptype)
        ' Clearing runs before the copy, so running it twice leaves no duplicates.
        Call LayerObjectClass.ClearLayer(_fno, laypencode, CadObj)

        InitLayer("满堂基", mPaperId)

        Dim fids() As Integer = Nothing
        Dim types() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, fids, types)


        Dim yfno = 0
        Dim mfno As Integer = 0
        yfno = CadObj.GetRealFno(yPaperId, MTCNO)
        mfno = CadObj.GetRealFno(mPaperId, MTCNO)
        If fids Is Nothing Then Exit Sub


        '因为可能会存在一个类型 对应多个不同的图元 
        For i As Integer = 0 To fids.Length - 1
            Dim subs() As Integer = Nothing
            ' Finds every shape whose field 2 holds this fid, since one type can map to several
            ' shapes.
            CadObj.GetFidsByField(yfno, subs, 2, fids(i)) '找到该构件代表所有的样式
            If subs Is Nothing OrElse subs.Length = 0 Then Continue For
            Dim gragtype As Integer = types(i)
            Dim gra As New GraphyRec
            gra.caption = DBOperationClass.GetNameByType(gragtype)
            gra.type = gragtype
            For j As Integer = 0 To subs.Length - 1
                Dim fid As Integer = subs(j)
                Dim nfid As Integer = ProjFid.NextVal
                Dim status As Integer = LayParamClass.EditLayParam(CadObj, yfno, fid, 0, 0)
                ' One GraphyRec is reused; status and fid are reset on each pass from the source
                ' shape's parameters and a new fid.
                gra.status = status
                gra.fid = nfid
                Dim ThisObj As GraphicsBlock = CadObj.GetObjValue(yfno, fid)
                CadObj.AppendObject(mfno, ThisObj, gra)
                ' The label is read from the layer one above the source shape layer and written
                ' one above the target layer, with the same record as its shape.
                ThisObj = CadObj.GetObjValue(yfno + 1, fid)
                CadObj.AppendObject(mfno + 1, ThisObj, gra)
            Next
        Next
    End Sub

End Class
