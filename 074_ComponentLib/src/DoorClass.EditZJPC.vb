' Builds and moves the drawn parts of a door component in the CAD model, and finds objects on a
' related wall layer around it. EditZJPC assembles three parts from a fixed set of at least 19
' points: a three-point line, a union of segments and a text label. It writes them on layers fno,
' fno+1 and fno+2 under the same fid. OffSet walks those same three layers and shifts each part by
' a distance along an angle, so it relies on that layout. GetDoorPfid and GetZJPCPfid search the
' layer that Swalefno maps fno to, within the bounding rectangle of a part.
Imports CadLib.CadOperFun
Imports Func.DBOperationClass
Imports Func.ComponentMath
Imports System.Math
Imports CadLib
Imports Func.LayParamClass
Imports Func.LayerObjectClass

Partial Public Class DoorClass
    Inherits ComponentLib.BaseComponet

#Region "造价"
    ''' <summary>
    ''' Draws the component for tempType from the points ps, which must hold indices 0 to 18. For
    ''' graphic types 65 and 66, wAng and flag together pick which side of the shape gets the extra
    ''' segments. Type 67 gets both sides, and any other type keeps only the 16 base segments.
    ''' </summary>
    Private Sub EditZJPC(ByVal tempType As Integer, ByVal fno As Integer, ByVal fid As Integer, ByVal wAng As Double, ByVal flag As Integer, ByVal ps() As PointDouble)
        Dim type As Integer = GetGraphytype(GetPubId(tempType))
        Dim status As Integer
        Dim pslines As PolyLineBlock()
        Dim pts As PointDouble() = Nothing
        Dim dblSizes() As Integer = Nothing
        ' GetMapInfoById fills dblSizes for the component's public id, and only entries 3 and 4
        ' are read below. With no sizes the routine returns before anything is drawn or edited.
        GetMapInfoById(GetPubId(tempType), dblSizes)
        If dblSizes Is Nothing Then Exit Sub

        pts = Nothing
        ' Sixteen base segments (indices 0 to 15) are built from fixed pairs of ps. The branches
        ' below grow the array with ReDim Preserve, so these segments stay in place.
        ReDim pslines(15)
        pslines(0) = LineObj(ps(0), ps(1))
        pslines(1) = LineObj(ps(0), ps(2))
        pslines(2) = LineObj(ps(5), ps(3))
        pslines(3) = LineObj(ps(5), ps(4))
        pslines(4) = LineObj(ps(3), ps(6))
        pslines(5) = LineObj(ps(4), ps(7))
        pslines(6) = LineObj(ps(8), ps(14))
        pslines(7) = LineObj(ps(8), ps(16))
        pslines(8) = LineObj(ps(9), ps(10))
        pslines(9) = LineObj(ps(10), ps(13))
        pslines(10) = LineObj(ps(13), ps(12))
        pslines(11) = LineObj(ps(12), ps(11))
        pslines(12) = LineObj(ps(14), ps(15))
        pslines(13) = LineObj(ps(15), ps(18))
        pslines(14) = LineObj(ps(18), ps(17))
        pslines(15) = LineObj(ps(17), ps(16))

        Select Case type
            Case 65

                ' b is the direction from ps(10) to ps(9) or from ps(12) to ps(11), depending on
                ' the branch. All five extra points are placed by GetExtendPt along it.
                Dim b As Double = 0 '总角度
                ' pts starts as Nothing, and ReDim Preserve on a Nothing array simply allocates
                ' it. Five points and four more segments (16 to 19) are added.
                ReDim Preserve pts(0 To 4)
                ReDim Preserve pslines(0 To 19)

                ' For type 65 the ps(9)/ps(10)/ps(14) side is used exactly when "wAng below 180"
                ' and "flag is 1" are both true or both false. Otherwise the ps(11)/ps(12)/ps(16)
                ' side is used.
                If wAng < 180 Then '旋转角度小于180的
                    If flag = 1 Then '基于1平开
                        b = GetLineAngle(ps(10), ps(9))
                        ' pts(0) lies dblSizes(4) from ps(10). The other four lie at two thirds
                        ' and one third of dblSizes(3)+dblSizes(4), measured from ps(14) and
                        ' ps(9). With dblSizes(3)=100 and dblSizes(4)=200, the sum 300 gives
                        ' offsets 200 and 100. The integer sizes are divided with /, so the
                        ' offsets are Double and not truncated.
                        pts(0) = GetExtendPt(ps(10), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) / 3)
                        ' The four segments join ps(10) to pts(0), then pts(0) to pts(1), pts(2)
                        ' to pts(3), and pts(4) back to ps(14). They alternate between the ps(14)
                        ' and ps(9) offsets at the two-thirds and one-third marks.
                        pslines(16) = LineObj(pts(0), ps(10))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(14))

                    Else '基于2平开
                        ' Same construction mirrored on the other side, with ps(12), ps(11) and
                        ' ps(16) taking the roles of ps(10), ps(9) and ps(14).
                        b = GetLineAngle(ps(12), ps(11))
                        pts(0) = GetExtendPt(ps(12), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(12))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(16))
                    End If
                Else '旋转角度大于180度的
                    ' At 180 degrees or more, flag 1 takes the ps(12) side, the opposite of the
                    ' branch above.
                    If flag = 1 Then '基于1平开
                        b = GetLineAngle(ps(12), ps(11))
                        pts(0) = GetExtendPt(ps(12), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(12))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(16))
                    Else '基于二平开
                        b = GetLineAngle(ps(10), ps(9))
                        pts(0) = GetExtendPt(ps(10), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(10))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(14))
                    End If
                End If

            ' Type 66 uses the same geometry as type 65 with the side choice inverted: here wAng
            ' below 180 with flag 1 takes the ps(12)/ps(11)/ps(16) side.
            Case 66     '平开
                Dim b As Double = 0 '总角度
                ReDim Preserve pts(0 To 4)
                ReDim Preserve pslines(0 To 19)

                If wAng < 180 Then '旋转角度小于180的
                    If flag = 1 Then
                        b = GetLineAngle(ps(12), ps(11))
                        pts(0) = GetExtendPt(ps(12), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(12))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(16))

                    Else
                        b = GetLineAngle(ps(10), ps(9))
                        pts(0) = GetExtendPt(ps(10), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(10))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(14))
                    End If
                Else
                    If flag = 1 Then
                        b = GetLineAngle(ps(10), ps(9))
                        pts(0) = GetExtendPt(ps(10), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(14), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(9), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(10))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(14))
                    Else
                        b = GetLineAngle(ps(12), ps(11))
                        pts(0) = GetExtendPt(ps(12), b, dblSizes(4))
                        pts(1) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(2) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                        pts(3) = GetExtendPt(ps(16), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pts(4) = GetExtendPt(ps(11), b, (dblSizes(4) + dblSizes(3)) / 3)
                        pslines(16) = LineObj(pts(0), ps(12))
                        pslines(17) = LineObj(pts(0), pts(1))
                        pslines(18) = LineObj(pts(2), pts(3))
                        pslines(19) = LineObj(pts(4), ps(16))
                    End If
                End If

            ' Type 67 draws both sides at once, so wAng and flag are not read here. pts(0) to
            ' pts(4) and segments 16 to 19 go on the ps(10)/ps(9) side. pts(5) to pts(9) and
            ' segments 20 to 23 go on the ps(12)/ps(11) side.
            Case 67 '对开
                ReDim Preserve pts(0 To 9)
                ReDim Preserve pslines(0 To 23)
                Dim b1, b2 As Double
                b1 = GetLineAngle(ps(10), ps(9))
                pts(0) = GetExtendPt(ps(10), b1, dblSizes(4))
                pts(1) = GetExtendPt(ps(14), b1, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                pts(2) = GetExtendPt(ps(9), b1, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                pts(3) = GetExtendPt(ps(14), b1, (dblSizes(4) + dblSizes(3)) / 3)
                pts(4) = GetExtendPt(ps(9), b1, (dblSizes(4) + dblSizes(3)) / 3)

                pslines(16) = LineObj(pts(0), ps(10))
                pslines(17) = LineObj(pts(0), pts(1))
                pslines(18) = LineObj(pts(2), pts(3))
                pslines(19) = LineObj(pts(4), ps(14))

                b2 = GetLineAngle(ps(12), ps(11))
                pts(5) = GetExtendPt(ps(12), b2, dblSizes(4))
                pts(6) = GetExtendPt(ps(16), b2, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                pts(7) = GetExtendPt(ps(11), b2, (dblSizes(4) + dblSizes(3)) * 2 / 3)
                pts(8) = GetExtendPt(ps(16), b2, (dblSizes(4) + dblSizes(3)) / 3)
                pts(9) = GetExtendPt(ps(11), b2, (dblSizes(4) + dblSizes(3)) / 3)

                pslines(20) = LineObj(pts(5), ps(12))
                pslines(21) = LineObj(pts(5), pts(6))
                pslines(22) = LineObj(pts(7), pts(8))
                pslines(23) = LineObj(pts(9), ps(16))

        End Select
        ' The status from EditLayParam for this fno and fid is carried in gr and written with all
        ' three parts.
        status = EditLayParam(CadObj, fno, fid)
        Dim gr As New GraphyRec
        gr.fid = fid
        gr.type = tempType
        gr.caption = GetNameByType(tempType)
        gr.status = status
        ' The three-point line runs ps(1), ps(0), ps(2) in that order and goes on layer fno. The
        ' segments go as one union on fno+1 and the label on fno+2, all under the same fid, which
        ' is the layout OffSet expects.
        Dim str(2) As PointDouble
        str(0) = ps(1)
        str(1) = ps(0)
        str(2) = ps(2)
        EditLines(fno, gr, CadObj, str)
        EditUnion(fno + 1, gr, CadObj, pslines, Nothing)
        ' Both points passed are midpoints rounded with CInt, which rounds halves to even. For
        ' example, ps(9)=(0,0) and ps(10)=(101,0) give (50,0), since 50.5 rounds to 50.
        EditFontpc(fno + 2, gr, CadObj, New PointDouble(CInt((ps(9).X + ps(10).X) / 2), CInt((ps(9).Y + ps(10).Y) / 2)), New PointDouble(CInt((ps(8).X + ps(13).X) / 2), CInt((ps(8).Y + ps(13).Y) / 2)))

    End Sub
#End Region

    ''' <summary>
    ''' Finds the first object, on the layer Swalefno maps fno to with WallClass.QCNO, that
    ''' WallPartContainDoor reports as containing this object. pfno and pfid are written only on a
    ''' match; otherwise the caller's values stay as they were.
    ''' </summary>
    Private Sub GetDoorPfid(ByVal fno As Integer, ByVal fid As Integer, ByRef pfno As Integer, ByRef pfid As Integer)
        Dim grapy As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim mbr As New MBRVar
        GetMbrValue(grapy, mbr)
        Dim ids() As Integer = Nothing
        Dim lfno As Integer
        Dim smallGrapy As GraphicsBlock
        lfno = Swalefno(fno, WallClass.QCNO)
        ' Candidates are only the objects GetLayerObj returns for the bounding rectangle of the
        ' object. If it returns none, ids stays Nothing and nothing is written.
        CadObj.GetLayerObj(lfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then Exit Sub
        For i As Integer = 0 To ids.Length - 1
            smallGrapy = CadObj.GetObjValue(lfno, ids(i))
            ' The loop stops at the first match, so when several objects contain the door, the one
            ' earliest in ids wins.
            If WallPartContainDoor(smallGrapy, grapy) = True Then
                pfno = lfno
                pfid = ids(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects every object id that GetLayerObj returns within this object's bounding rectangle on
    ''' the Swalefno-mapped layer, with no containment test. A polyline's rectangle comes from its
    ''' points; anything else is treated as an ArcBlock.
    ''' </summary>
    Private Sub GetZJPCPfid(ByVal fno As Integer, ByVal fid As Integer, ByRef pfno As Integer, ByRef pfid() As Integer)
        Dim grapy As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        Dim mbr As New MBRVar
        Dim lfno As Integer
        Dim ids() As Integer = Nothing
        If TypeOf (grapy) Is PolyLineBlock Then
            GetMbrValue(CType(grapy, PolyLineBlock).ps, mbr)
        Else
            ' Arc angles are flipped with 360 minus, and the ends swap so the range keeps its
            ' order. For example, StartAng 30 and EndAng 90 give 270 to 330.
            GetMbrValue(GetOriginPtByMbr(grapy.DblMbr), GetRadiusByMbr(grapy.DblMbr), 360 - CType(grapy, ArcBlock).EndAng, 360 - CType(grapy, ArcBlock).StartAng, mbr)
        End If

        lfno = Swalefno(fno, WallClass.QCNO)
        CadObj.GetLayerObj(lfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If ids Is Nothing Then Exit Sub

        ' pfid grows by one slot per id, starting from a single slot when it arrives as Nothing.
        ' pfno is set only when at least one id was found.
        For i As Integer = 0 To ids.Length - 1
            pfno = lfno
            If pfid Is Nothing Then
                ReDim pfid(0)
            Else
                ReDim Preserve pfid(pfid.Length)
            End If
            pfid(i) = ids(i)
        Next

    End Sub

    ''' <summary>
    ''' Moves the three parts of a component by OffLenth along Angle: layer fno, then fno+1, then
    ''' the text on fno+2, all with the same fid. If a layer has no object the routine stops there,
    ''' leaving the later layers unmoved.
    ''' </summary>
    Public Sub OffSet(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLenth As Double, ByVal Angle As Double)
        Dim Grapy As CadLib.GraphicsBlock
        '线
        Dim Grapy1 As CadLib.GraphicsBlock
        Dim str() As PointDouble
        Dim str1() As PointDouble
        Dim Union1 As UnionBlock
        Dim startang As Double
        Dim Endang As Double
        Dim p As PointDouble
        Dim d As Double

        Dim gr As New GraphyRec
        Dim GraphyStatus As Integer
        ' Status and record are read once, from the fno layer, and reused as gr for all three
        ' layers.
        GraphyStatus = EditLayParam(CadObj, fno, fid)
        CadObj.GetRecByfid(fno, fid, gr)
        gr.status = GraphyStatus
        ''**************************************基于线条部分
        Grapy = Nothing
        Grapy = CadObj.GetObjValue(fno, fid)
        If Grapy Is Nothing Then Exit Sub
        ' A polyline is moved point by point into a new array, which replaces ps before EditGraphy
        ' stores it.
        If TypeOf (Grapy) Is PolyLineBlock Then
            '线
            ReDim str(CType(Grapy, PolyLineBlock).ps.Length - 1)

            For i As Integer = 0 To CType(Grapy, PolyLineBlock).ps.Length - 1
                str(i) = GetExtendPt(CType(Grapy, PolyLineBlock).ps(i), Angle, OffLenth)
            Next
            CType(Grapy, PolyLineBlock).ps = str
            EditGraphy(Grapy, fno, fid, gr)
        ElseIf TypeOf (Grapy) Is UnionBlock Then

            ' A union is rebuilt into a new UnionBlock rather than edited in place, reading data
            ' from index 1 to Count. Members that are neither PolyLineBlock nor ArcBlock are not
            ' copied, so they are absent from the edited union.
            Union1 = New UnionBlock
            Grapy1 = Nothing
            For i As Integer = 1 To CType(Grapy, UnionBlock).data.Count
                Grapy1 = CType(Grapy, UnionBlock).data(i)
                If TypeOf (Grapy1) Is PolyLineBlock Then
                    '如果是线段
                    '整体
                    ReDim str1(CType(Grapy1, PolyLineBlock).ps.Length - 1)
                    For j As Integer = 0 To CType(Grapy1, PolyLineBlock).ps.Length - 1
                        str1(j) = GetExtendPt(CType(Grapy1, PolyLineBlock).ps(j), Angle, OffLenth)
                    Next
                    Union1.data.Add(ConstructGraphy(str1))
                ElseIf TypeOf (Grapy1) Is ArcBlock Then
                    '圆弧
                    p = Func.ComponentMath.GetOriginPtByMbr(Grapy1.DblMbr)
                    ' An arc is moved by shifting only its centre p, recovered from its MBR. The
                    ' radius stays, and the angles are converted with 360 minus and swapped, as in
                    ' GetZJPCPfid, before ConstructGraphy rebuilds the arc.
                    d = GetRadiusByMbr(Grapy1.DblMbr)
                    startang = 360 - CType(Grapy1, ArcBlock).EndAng
                    Endang = 360 - CType(Grapy1, ArcBlock).StartAng
                    p = GetExtendPt(p, Angle, OffLenth)
                    '构造单个圆弧部件
                    Union1.data.Add(ConstructGraphy(p, d, startang, Endang))
                End If
            Next
            EditGraphy(Union1, fno, gr.fid, gr)
        End If
        ''***************************************************************************************
        ''************************************以下基于墙垛线
        ''*************************************************************************************
        fno = fno + 1
        ' The second part uses the same fid on layer fno+1. A polyline here is written back
        ' through EditLines with the moved points rather than through EditGraphy, while a union is
        ' handled exactly as on the first layer.
        Grapy = CadObj.GetObjValue(fno, fid)
        If Grapy Is Nothing Then Exit Sub
        If TypeOf (Grapy) Is PolyLineBlock Then
            ReDim str(CType(Grapy, PolyLineBlock).ps.Length - 1)
            For i As Integer = 0 To CType(Grapy, PolyLineBlock).ps.Length - 1
                str(i) = GetExtendPt(CType(Grapy, PolyLineBlock).ps(i), Angle, OffLenth)
            Next
            EditLines(fno, gr, CadObj, str)
        ElseIf TypeOf (Grapy) Is UnionBlock Then
            Union1 = New UnionBlock
            Grapy1 = Nothing
            For i As Integer = 1 To CType(Grapy, UnionBlock).data.Count
                Grapy1 = CType(Grapy, UnionBlock).data(i)
                If TypeOf (Grapy1) Is PolyLineBlock Then
                    '如果是线段
                    '整体
                    ReDim str1(CType(Grapy1, PolyLineBlock).ps.Length - 1)
                    For j As Integer = 0 To CType(Grapy1, PolyLineBlock).ps.Length - 1
                        str1(j) = GetExtendPt(CType(Grapy1, PolyLineBlock).ps(j), Angle, OffLenth)
                    Next
                    Union1.data.Add(ConstructGraphy(str1))
                ElseIf TypeOf (Grapy1) Is ArcBlock Then
                    '圆弧
                    p = Func.ComponentMath.GetOriginPtByMbr(Grapy1.DblMbr)
                    d = GetRadiusByMbr(Grapy1.DblMbr)
                    startang = 360 - CType(Grapy1, ArcBlock).EndAng
                    Endang = 360 - CType(Grapy1, ArcBlock).StartAng
                    p = GetExtendPt(p, Angle, OffLenth)
                    '构造单个圆弧部件
                    Union1.data.Add(ConstructGraphy(p, d, startang, Endang))

                End If
            Next
            EditGraphy(Union1, fno, gr.fid, gr)
        End If

        ' The third part sits on fno+2, and it is moved only if it is a TextObjectBlock. Its text
        ' is reset to gr.caption, the caption from the record read on the first layer.
        fno = fno + 1
        Grapy = CadObj.GetObjValue(fno, fid)
        If Grapy Is Nothing Then Exit Sub
        If TypeOf (Grapy) Is TextObjectBlock Then
            Dim Poi As PointDouble
            Poi = New PointDouble
            Poi.X = CType(Grapy, TextObjectBlock).X
            Poi.Y = CType(Grapy, TextObjectBlock).Y
            Poi = GetExtendPt(Poi, Angle, OffLenth)
            CType(Grapy, TextObjectBlock).X = Poi.X
            CType(Grapy, TextObjectBlock).Y = Poi.Y
            CType(Grapy, TextObjectBlock).TextStr = gr.caption
            EditGraphy(Grapy, fno, fid, gr)
        End If

    End Sub


End Class
