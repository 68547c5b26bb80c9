' Splits the elements of a union block against a managed element and keeps the pieces that lie
' inside the managed element's region. The managed element can be a polyline or another union
' block. For each union sub-element whose bounding box overlaps the managed one, the code collects
' its end points plus every interior intersection with the managed geometry. It orders those
' points along the element and tests the midpoint of each consecutive piece, first against the
' managed outline and then against the GraphicsPath. Kept pieces are gathered as point pairs,
' merged by UnionLine or UnionArc, and appended to the ByRef LineObjs and ArcObjs arrays through
' LayerObjectClass.ConstructGraphy. UnionArc turns the kept arc point pairs into start/end angle
' pairs, joining pieces that share an end point.
Option Strict Off
Option Explicit On

Imports CadLib
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class OverlayClass

    ' *********************************************************************
    '       过程说明：根据用户选择的联合图元的图元与管理图元（在油罐区域内部）
    '                 得到联合部分被包含或相交于管理图元的部分
    '                 1.IsLineOver 为True时，对于完全包含点不为空的交点，不考虑其
    '                 是否位于管理图元的路径中。
    '                 2.IsLineOver 为False时，对完全包含有交点的线，进行完全包含的
    '                 判断
    ' *********************************************************************
    Public Shared Sub UnionOverLayGraphy(ByVal UnioObj As UnionBlock, ByVal mbr1 As MBRDoubleVar, ByVal mbrcol1 As Collection, ByVal obj As GraphicsBlock, ByVal mbr2 As MBRDoubleVar, ByVal mbrcol2 As Collection, ByVal Path As GraphicsPath, ByVal IsLineOver As Boolean, ByRef LineObjs() As PolyLineBlock, ByRef ArcObjs() As ArcBlock)

        ' Option Strict Off allows the implicit Double-to-Single assignments used for PointF
        ' below. It also allows Collection items to be passed straight to the MBR helpers.
        Dim tSubobj As GraphicsBlock
        Dim lineps() As PointDouble
        Dim i As Integer, j As Integer, k As Integer
        Dim ipt As PointDouble
        Dim Begpt As PointDouble, Endpt As PointDouble
        Dim aryind As Integer
        Dim aryPt() As PointDouble
        Dim tmi As Integer
        Dim UinObj As GraphicsBlock
        Dim unPtAry() As PointDouble
        Dim tIntersecPt As PointDouble
        Dim cirInd As Integer
        Dim unaryind As Integer
        Dim obaryind As Integer
        Dim aryi As Integer
        Dim tArcInd As Integer
        Dim tunind As Integer
        Dim tobind As Integer
        Dim tObjinUn As GraphicsBlock
        Dim uj As Integer
        Dim unli As Integer
        Dim obPind As Integer
        Dim tIn As Integer
        Dim expt As Integer
        Dim xli As Integer

        ' Exiting before the outputs are cleared means a null managed element leaves the caller's
        ' LineObjs and ArcObjs untouched.
        If obj Is Nothing Then Exit Sub
        ' From here on, every early exit returns both arrays as Nothing. Results are appended one
        ' element at a time with ReDim Preserve, so an array stays Nothing when no piece
        ' qualifies.
        LineObjs = Nothing
        ArcObjs = Nothing

        '如果不在选择的图元的最小边界范围内，则不进行处理
        '这样对利用POINT切割线的算法可以得到提高
        If Not IsMbrOver(mbr1, mbr2) Then Exit Sub

        ' In this branch, mbrcol1 holds one bounding box per union sub-element and mbrcol2 one per
        ' segment of the managed polyline. Both are read 1-based, in step with UnioObj.data and
        ' with segment index j.
        If TypeOf obj Is PolyLineBlock Then '对于被管理多段线

            ' The managed polyline's vertex list is scanned as consecutive segments aryPt(j) to
            ' aryPt(j + 1). With fewer than two points, those loops do nothing.
            aryPt = CType(obj, PolyLineBlock).ps
            If aryPt Is Nothing Then
                Exit Sub
            End If

            tSubobj = Nothing
            '对联合图元中的每一个图元进行处理
            For i = 1 To UnioObj.data.Count

                tSubobj = UnioObj.data.Item(i)
                ' The sub-element's own bounding box (mbrcol1, 1-based like UnioObj.data) must
                ' overlap the managed one. Otherwise the element produces no output at all.
                If IsMbrOver(mbrcol1.Item(i), mbr2) Then

                    If TypeOf tSubobj Is PolyLineBlock Then '对于联合多段线中的多段线

                        ' Each polyline in the union is treated as one segment: only ps(0) and
                        ' ps(1) are read. These two end points seed the split list, so the ordered
                        ' pieces cover the whole segment.
                        ReDim lineps(1)
                        lineps(0) = CType(tSubobj, PolyLineBlock).ps(0)
                        lineps(1) = CType(tSubobj, PolyLineBlock).ps(1)

                        '对于联合多段线中的每一个线段，如该线段的边界范围位于管理图元的边界范围内，
                        '求该线段与管理多段线中线段的交点
                        For j = 0 To aryPt.Length - 2

                            ' The box test uses the managed segment's entry mbrcol2.Item(j + 1),
                            ' so mbrcol2 must hold one box per managed segment.
                            If IsLineOverMbr(tSubobj, mbrcol2.Item(j + 1)) Then

                                ipt = ComponentMath.GetTowLineIntersecPt(CType(tSubobj, PolyLineBlock).ps(0), CType(tSubobj, PolyLineBlock).ps(1), aryPt(j), aryPt(j + 1))

                                ' Parallel or non-meeting segments give a point that
                                ' IsPtDblNothing reports as empty, and that segment is skipped.
                                If ComponentMath.IsPtDblNothing(ipt) Then
                                    Continue For
                                End If

                                ' An intersection at the union segment's own end point is already
                                ' in lineps. Adding it again would create a zero-length piece.
                                If ComponentMath.IsSamePoint(ipt, lineps(0)) = True Or ComponentMath.IsSamePoint(ipt, lineps(1)) = True Then
                                    Continue For
                                End If

                                '如果两线交点不位于其中的任一线段的端点
                                If ComponentMath.IsLineLineBreak(CType(tSubobj, PolyLineBlock).ps(0), CType(tSubobj, PolyLineBlock).ps(1), aryPt(j), aryPt(j + 1), ipt) Then

                                    ' The list grows by one slot per accepted intersection. For
                                    ' example, two crossings turn the 2-point list into 4 points.
                                    ReDim Preserve lineps(lineps.Length)
                                    lineps(lineps.Length - 1) = ipt
                                End If
                            End If
                        Next

                        '按距离小到大按顺序安排点列（以联合多段线中的线段的端点为基准）
                        OrderLine(lineps, CType(tSubobj, PolyLineBlock).ps(0), CType(tSubobj, PolyLineBlock).ps(1))

                        ' The jump lands on NextLine just before Next i, so it moves on to the
                        ' next union sub-element, the same as Continue For.
                        If lineps Is Nothing Then GoTo NextLine

                        Dim NewPolyLineps() As PointDouble = Nothing

                        '对于在选择的图元的边界内并位于管理图元内的部分，放入到矩阵中NewPolyLineps中
                        For k = 0 To lineps.Length - 2

                            ' The test point is the straight midpoint of the piece. Because the
                            ' piece has no crossings inside it, one point decides the whole piece.
                            Dim tltmidpt As New PointDouble '求两点的中点
                            tltmidpt.X = (lineps(k).X + lineps(k + 1).X) / 2
                            tltmidpt.Y = (lineps(k).Y + lineps(k + 1).Y) / 2

                            ' The keep rule has three cases. If the midpoint is off the managed
                            ' outline, the piece is kept only if the path's interior contains it.
                            ' If it is on the outline, the piece is kept only when IsLineOver is
                            ' True. Setting IsLineOver to False therefore drops pieces running
                            ' along the boundary.
                            If IsOnObjPath(obj, tltmidpt) = False Then '中点是否位于管理图元上

                                '数值转换为单精度形式
                                Dim tltmidPtF As New PointF
                                ' The Double coordinates are rounded to Single here, so a midpoint
                                ' very close to the path boundary is tested at single precision.
                                tltmidPtF.X = tltmidpt.X
                                tltmidPtF.Y = tltmidpt.Y

                                If Path.IsVisible(tltmidPtF) = False Then Continue For

                            ElseIf IsLineOver = False Then

                                Continue For
                            End If

                            '将满足条件的线段的两个端点放入到NewPolyLineps矩阵的最后
                            If NewPolyLineps Is Nothing Then
                                ReDim NewPolyLineps(1)
                            Else
                                ReDim Preserve NewPolyLineps(NewPolyLineps.Length + 1)
                            End If

                            NewPolyLineps(NewPolyLineps.Length - 2) = lineps(k)
                            NewPolyLineps(NewPolyLineps.Length - 1) = lineps(k + 1)


                        Next

                        '如果多段线该线段上的交点不满足条件，则执行下一线线段的交点考察
                        If NewPolyLineps Is Nothing Then Continue For

                        Dim UnionNewPolyLineps() As PointDouble = Nothing

                        '联合多段线中的起始点重复的点和提前结束的点
                        '主要是输入的源文件中存在不正常的部分
                        '但是这样却很实用该种情况
                        UnionLine(NewPolyLineps, UnionNewPolyLineps)

                        ' UnionLine's output is read in pairs, and each pair becomes one two-point
                        ' polyline appended to LineObjs.
                        For tmi = 0 To UnionNewPolyLineps.Length - 1 Step 2

                            If LineObjs Is Nothing Then
                                ReDim LineObjs(0)
                            Else
                                ReDim Preserve LineObjs(LineObjs.Length)
                            End If
                            LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(UnionNewPolyLineps(tmi), UnionNewPolyLineps(tmi + 1))
                        Next

                    Else '对于多段线中的圆弧部分

                        ' This branch runs for every union sub-element that is not a
                        ' PolyLineBlock, and it casts that element to ArcBlock.
                        Dim ICenter As PointDouble
                        Dim Ir As Double
                        Dim s2e As Double, s2s As Double
                        Dim Ipt1 As PointDouble, ipt2 As PointDouble
                        Dim Inipts() As PointDouble    '求圆弧与其他线段的交点

                        ' Center and radius come from the arc's bounding box, not from the arc's
                        ' own fields.
                        ICenter = ComponentMath.GetOriginPtByMbr(tSubobj.DblMbr)
                        Ir = ComponentMath.GetRadiusByMbr(tSubobj.DblMbr)
                        ' Both arc angles are mirrored as 360 minus the stored angle and passed
                        ' end-first. For example, StartAng 30 and EndAng 90 give s2e 270 and s2s
                        ' 330.
                        s2e = 360 - CType(tSubobj, ArcBlock).EndAng  '对于composite图元中的圆弧扇形
                        s2s = 360 - CType(tSubobj, ArcBlock).StartAng


                        Ipt1 = New PointDouble
                        ipt2 = New PointDouble
                        ' The arc's two end points seed the split list, so the ordered pieces span
                        ' the whole arc.
                        tSubobj.GetBegEndPoint(Ipt1, ipt2)

                        Dim tPtComp As PointDouble() = New PointDouble(1) {}
                        tPtComp(0) = Ipt1
                        tPtComp(1) = ipt2

                        If tPtComp Is Nothing Then Continue For

                        For aryind = 0 To aryPt.Length - 2

                            ' Here the managed segment's end points are tested against the union
                            ' arc's bounding box, rather than one mbrcol2 entry per segment.
                            If IsLineOverMbr(aryPt(aryind), aryPt(aryind + 1), mbrcol1.Item(i)) = False Then Continue For

                            Inipts = Nothing
                            ComponentMath.GetArcLineIntersectPt(aryPt(aryind), aryPt(aryind + 1), ICenter, Ir, s2e, s2s, Inipts)

                            '如果交点存在
                            If Not Inipts Is Nothing Then
                                ' Only results with at least two points are examined, so a result
                                ' holding a single point adds nothing.
                                If Inipts.Length >= 2 Then

                                    For tArcInd = 0 To Inipts.Length - 1

                                        ' A point is added only if it lies on the arc's angular
                                        ' span, lies on the managed segment, and differs from both
                                        ' arc end points.
                                        If ComponentMath.IsBreakArc(ICenter, Ir, 360 - CType(tSubobj, ArcBlock).EndAng, 360 - CType(tSubobj, ArcBlock).StartAng, Inipts(tArcInd)) = True Then  '如果是在框内的交点

                                            '判断该点是否是圆弧和折线的切点或交点(大于两个),与端点不相同，则放入到tPtComp中，
                                            If ComponentMath.IsBreakLine(aryPt(aryind), aryPt(aryind + 1), Inipts(tArcInd)) = True Then


                                                If ComponentMath.IsSamePoint(Inipts(tArcInd), tPtComp(0)) = False And ComponentMath.IsSamePoint(Inipts(tArcInd), tPtComp(1)) = False Then

                                                    ReDim Preserve tPtComp(tPtComp.Length)
                                                    tPtComp(tPtComp.Length - 1) = Inipts(tArcInd)
                                                End If
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        Next

                        ' The points are put into order along the arc so that consecutive entries
                        ' bound one arc piece.
                        OrderArc(tPtComp, CType(tSubobj, ArcBlock))

                        If tPtComp Is Nothing Then Continue For

                        Dim NewPildPt() As PointDouble = Nothing
                        Dim newPoit As PointDouble


                        '对于在选择的图元的边界内并位于管理图元内的部分，放入到矩阵中NewPildPt中
                        For aryi = 0 To tPtComp.Length - 2

                            ' This midpoint is the midpoint of the chord between the two points,
                            ' not a point on the arc. It goes through the same three-way keep rule
                            ' as the line pieces.
                            newPoit = New PointDouble
                            newPoit.X = (tPtComp(aryi).X + tPtComp(aryi + 1).X) / 2
                            newPoit.Y = (tPtComp(aryi).Y + tPtComp(aryi + 1).Y) / 2


                            If IsOnObjPath(obj, newPoit) = False Then '中点是否位于管理图元上

                                '数值转换为单精度形式
                                Dim newPoitF As New PointF
                                newPoitF.X = newPoit.X
                                newPoitF.Y = newPoit.Y

                                If Path.IsVisible(newPoitF) = False Then Continue For

                            ElseIf IsLineOver = False Then

                                Continue For
                            End If

                            '将满足条件的圆弧段的两个端点放入到NewPildPt矩阵的最后
                            If NewPildPt Is Nothing Then
                                ReDim NewPildPt(1)
                            Else
                                ReDim Preserve NewPildPt(NewPildPt.Length + 1)
                            End If

                            NewPildPt(NewPildPt.Length - 2) = tPtComp(aryi)
                            NewPildPt(NewPildPt.Length - 1) = tPtComp(aryi + 1)


                        Next

                        ' With no kept piece, the arc yields nothing and the loop moves to the
                        ' next sub-element.
                        If NewPildPt Is Nothing Then Continue For

                        Dim tangs1() As Double = Nothing
                        ' UnionArc converts the kept point pairs into start/end angle pairs about
                        ' ICenter. Pieces that meet at a shared point are merged into one span.
                        UnionArc(NewPildPt, ICenter, tangs1)

                        ' Each angle pair becomes one arc with the shared center and radius,
                        ' appended to ArcObjs.
                        For tArcInd = 0 To tangs1.Length - 1 Step 2

                            If ArcObjs Is Nothing Then
                                ReDim ArcObjs(0)
                            Else
                                ReDim Preserve ArcObjs(ArcObjs.Length)
                            End If
                            ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(ICenter, Ir, tangs1(tArcInd), tangs1(tArcInd + 1))
                        Next




                    End If
                End If
NextLine:
            Next i

        ElseIf TypeOf obj Is UnionBlock Then

            ' In this branch, mbrcol2 holds one bounding box per managed sub-element, indexed
            ' 1-based like obj's data. mbrcol1 still follows UnioObj.data.
            For tunind = 1 To UnioObj.data.Count
                UinObj = UnioObj.data.Item(tunind)
                ' Null entries in the union are skipped, which the polyline branch above does not
                ' do.
                If UinObj Is Nothing Then Continue For


                If IsMbrOver(mbrcol1.Item(tunind), mbr2) Then
                    If TypeOf UinObj Is PolyLineBlock Then

                        ' As above, the union polyline is reduced to its first segment, ps(0) to
                        ' ps(1). These two points seed the split list.
                        ReDim unPtAry(1)
                        '对于联合多段线中的线段部分
                        unPtAry(0) = CType(UinObj, PolyLineBlock).ps(0)
                        unPtAry(1) = CType(UinObj, PolyLineBlock).ps(1)

                        tObjinUn = Nothing

                        For tobind = 1 To CType(obj, UnionBlock).data.Count

                            ' The union segment is compared only with managed sub-elements whose
                            ' box (mbrcol2.Item(tobind)) it overlaps.
                            If Not IsLineOverMbr(UinObj, mbrcol2.Item(tobind)) Then Continue For

                            tObjinUn = CType(obj, UnionBlock).data.Item(tobind)
                            If TypeOf tObjinUn Is PolyLineBlock Then

                                ' A managed polyline is also reduced to its first segment here.
                                tIntersecPt = ComponentMath.GetTowLineIntersecPt(CType(UinObj, PolyLineBlock).ps(0), CType(UinObj, PolyLineBlock).ps(1), _
                                                                          CType(tObjinUn, PolyLineBlock).ps(0), CType(tObjinUn, PolyLineBlock).ps(1))

                                ' An empty intersection or one at the union segment's end points
                                ' adds nothing. This keeps the seed end points unique in the list.
                                If ComponentMath.IsPtDblNothing(tIntersecPt) = True Then Continue For

                                If ComponentMath.IsSamePoint(tIntersecPt, unPtAry(0)) = True Or _
                                    ComponentMath.IsSamePoint(tIntersecPt, unPtAry(1)) = True Then Continue For

                                '如果两个相交多线段的交点不位于任一相交多线段的端点 
                                If ComponentMath.IsLineLineBreak(CType(UinObj, PolyLineBlock).ps(0), CType(UinObj, PolyLineBlock).ps(1), _
                                   CType(tObjinUn, PolyLineBlock).ps(0), CType(tObjinUn, PolyLineBlock).ps(1), tIntersecPt) = True Then

                                    '则将此交点放入到参与矩阵中，用于构成composite对象
                                    ReDim Preserve unPtAry(unPtAry.Length)
                                    unPtAry(unPtAry.Length - 1) = tIntersecPt
                                End If
                            Else

                                '计算composite图元中线段与管理图元中弧段的交点
                                Dim ICenter As PointDouble
                                Dim Ir As Double
                                Dim s2e As Double, s2s As Double
                                Dim Inipts() As PointDouble

                                ICenter = ComponentMath.GetOriginPtByMbr(tObjinUn.DblMbr)
                                Ir = ComponentMath.GetRadiusByMbr(tObjinUn.DblMbr)
                                s2e = 360 - CType(tObjinUn, ArcBlock).EndAng  '对于管理图元中的圆弧扇形
                                s2s = 360 - CType(tObjinUn, ArcBlock).StartAng

                                Inipts = Nothing
                                ComponentMath.GetArcLineIntersectPt(CType(UinObj, PolyLineBlock).ps(0), CType(UinObj, PolyLineBlock).ps(1), ICenter, Ir, s2e, s2s, Inipts)

                                If Not Inipts Is Nothing Then
                                    If Inipts.Length >= 2 Then

                                        For uj = 0 To Inipts.Length - 1

                                            '如果交点位于管理图元圆弧内，并位于联合图元线段内，则有效
                                            If ComponentMath.IsBreakArc(ICenter, Ir, 360 - CType(tObjinUn, ArcBlock).EndAng, 360 - CType(tObjinUn, ArcBlock).StartAng, Inipts(uj)) = True Then

                                                ' A point counts only when it lies on both the
                                                ' managed arc's span and the union segment, and is
                                                ' not one of the segment's end points.
                                                If ComponentMath.IsBreakLine(unPtAry(0), unPtAry(1), Inipts(uj)) = True Then

                                                    If ComponentMath.IsSamePoint(Inipts(uj), unPtAry(0)) = False And ComponentMath.IsSamePoint(Inipts(uj), unPtAry(1)) = False Then

                                                        ReDim Preserve unPtAry(unPtAry.Length)
                                                        unPtAry(unPtAry.Length - 1) = Inipts(uj)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                            End If
                        Next
                        ' Ordering, midpoint testing, merging and output below repeat the
                        ' polyline-branch steps. The only difference is that the crossings come
                        ' from several managed sub-elements.
                        OrderLine(unPtAry, CType(UinObj, PolyLineBlock).ps(0), CType(UinObj, PolyLineBlock).ps(1))
                        If unPtAry Is Nothing Then Continue For


                        Dim nnewAryPt() As PointDouble = Nothing

                        For unaryind = 0 To unPtAry.Length - 2

                            Dim tltmidpt As New PointDouble '求两点的中点
                            tltmidpt.X = (unPtAry(unaryind).X + unPtAry(unaryind + 1).X) / 2
                            tltmidpt.Y = (unPtAry(unaryind).Y + unPtAry(unaryind + 1).Y) / 2

                            ' Same three-way keep rule: off the outline needs the path interior,
                            ' on the outline needs IsLineOver.
                            If IsOnObjPath(obj, tltmidpt) = False Then '中点是否位于管理图元上

                                '数值转换为单精度形式
                                Dim tltmidPtF As New PointF
                                tltmidPtF.X = tltmidpt.X
                                tltmidPtF.Y = tltmidpt.Y

                                If Path.IsVisible(tltmidPtF) = False Then Continue For

                            ElseIf IsLineOver = False Then

                                Continue For
                            End If

                            If nnewAryPt Is Nothing Then
                                ReDim nnewAryPt(1)
                            Else
                                ReDim Preserve nnewAryPt(nnewAryPt.Length + 1)
                            End If
                            nnewAryPt(nnewAryPt.Length - 2) = unPtAry(unaryind)
                            nnewAryPt(nnewAryPt.Length - 1) = unPtAry(unaryind + 1)


                        Next

                        ' A segment with no kept piece contributes nothing, and the union's next
                        ' sub-element is processed.
                        If nnewAryPt Is Nothing Then Continue For

                        Dim UinewnnULineObjAry() As PointDouble = Nothing
                        UnionLine(nnewAryPt, UinewnnULineObjAry)
                        ' UnionLine's output is read as pairs, and each pair is appended to
                        ' LineObjs as one two-point polyline.
                        For unli = 0 To UinewnnULineObjAry.Length - 1 Step 2

                            If LineObjs Is Nothing Then
                                ReDim LineObjs(0)
                            Else
                                ReDim Preserve LineObjs(LineObjs.Length)
                            End If
                            LineObjs(LineObjs.Length - 1) = LayerObjectClass.ConstructGraphy(UinewnnULineObjAry(unli), UinewnnULineObjAry(unli + 1))
                        Next

                    Else


                        '对于联合多段线中的圆弧部分
                        '首先求出联合部分中圆弧端点的延长线与管理图元的交点

                        Dim ExtendAry() As PointDouble
                        ' This branch handles a union sub-element that is not a PolyLineBlock,
                        ' cast to ArcBlock. It intersects the arc with every overlapping managed
                        ' polyline segment and managed arc.
                        Dim xCen As PointDouble, xr As Double, xs2e As Double, xs2s As Double
                        Dim Spt1 As PointDouble
                        Dim ExtPt1 As PointDouble
                        Dim tIntPolyPtary() As PointDouble
                        Dim Inipts() As PointDouble

                        '求管理图元与联合图元中圆弧的交点，
                        tObjinUn = Nothing

                        '求圆弧的两个延长线与obj的交点，扩建为圆弧对象的一部分
                        xCen = ComponentMath.GetOriginPtByMbr(UinObj.DblMbr)
                        ' Center and radius again come from the sub-element's bounding box.
                        xr = ComponentMath.GetRadiusByMbr(UinObj.DblMbr)
                        Spt1 = Nothing : ExtPt1 = Nothing
                        xs2e = 360 - CType(UinObj, ArcBlock).EndAng  '对于composite图元中的圆弧扇形
                        xs2s = 360 - CType(UinObj, ArcBlock).StartAng
                        ' Spt1 and ExtPt1 are the points GetExtendPt gives for the two mirrored
                        ' angles at radius xr. They play the role that GetBegEndPoint's end points
                        ' play in the earlier arc case.
                        Spt1 = ComponentMath.GetExtendPt(xCen, xs2e, xr)
                        ExtPt1 = ComponentMath.GetExtendPt(xCen, xs2s, xr)

                        ReDim ExtendAry(1)
                        ExtendAry(0) = Spt1
                        ExtendAry(1) = ExtPt1

                        For obaryind = 1 To CType(obj, UnionBlock).data.Count

                            ' Each managed sub-element is used only if its box overlaps the union
                            ' arc's box. Both come from the parallel MBR collections.
                            If IsMbrOver(mbrcol1.Item(tunind), mbrcol2.Item(obaryind)) = False Then Continue For
                            tObjinUn = CType(obj, UnionBlock).data.Item(obaryind)

                            If TypeOf tObjinUn Is PolyLineBlock Then  '对于管理图元中的多段线

                                tIntPolyPtary = CType(tObjinUn, PolyLineBlock).ps
                                ' A managed polyline with no points is skipped, and the next
                                ' managed element is tested.
                                If tIntPolyPtary Is Nothing Then Continue For

                                ' Every segment of the managed polyline is tried, not only the
                                ' first as in the line case.
                                For obPind = 0 To tIntPolyPtary.Length - 2

                                    Inipts = Nothing
                                    ComponentMath.GetArcLineIntersectPt(tIntPolyPtary(obPind), tIntPolyPtary(obPind + 1), xCen, xr, xs2e, xs2s, Inipts)


                                    '如果交点存在
                                    If Not Inipts Is Nothing Then
                                        If Inipts.Length >= 2 Then

                                            For tIn = 0 To Inipts.Length - 1


                                                '如果是在框内的交点
                                                If ComponentMath.IsBreakArc(xCen, xr, 360 - CType(UinObj, ArcBlock).EndAng, 360 - CType(UinObj, ArcBlock).StartAng, Inipts(tIn)) = True Then

                                                    '判断该点是否是圆弧和折线的切点或交点(大于两个),与端点不相同，则放入到ExtendAry中，
                                                    If ComponentMath.IsBreakLine(tIntPolyPtary(obPind), tIntPolyPtary(obPind + 1), Inipts(tIn)) = True Then

                                                        ' Points equal to either extension point are
                                                        ' dropped, so the seed ends are not duplicated.
                                                        If ComponentMath.IsSamePoint(Inipts(tIn), ExtendAry(0)) = False And ComponentMath.IsSamePoint(Inipts(tIn), ExtendAry(1)) = False Then

                                                            ReDim Preserve ExtendAry(ExtendAry.Length)
                                                            ExtendAry(ExtendAry.Length - 1) = Inipts(tIn)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If

                                Next
                            Else

                                '计算联合图元中圆弧与管理图元中圆弧的交点
                                Dim obCenter As PointDouble
                                Dim r1 As Double
                                Dim tCirPtar() As PointDouble

                                ' The managed arc's center and radius are also derived from its
                                ' bounding box.
                                obCenter = ComponentMath.GetOriginPtByMbr(tObjinUn.DblMbr)
                                r1 = ComponentMath.GetRadiusByMbr(tObjinUn.DblMbr)
                                tObjinUn.GetBegEndPoint(Begpt, Endpt)

                                tCirPtar = Nothing
                                ' GetTowArcIntersectPt works with centers and radii only. The
                                ' angular limits are applied afterwards, point by point.
                                ComponentMath.GetTowArcIntersectPt(xCen, xr, obCenter, r1, tCirPtar)

                                If Not tCirPtar Is Nothing Then
                                    If tCirPtar.Length >= 2 Then

                                        For cirInd = 0 To tCirPtar.Length - 1

                                            ' A circle-circle point is added only when it lies
                                            ' within the union arc's span and the managed arc's
                                            ' span, and differs from both seed points.
                                            If ComponentMath.IsBreakArc(xCen, xr, xs2e, xs2s, tCirPtar(cirInd)) = True Then

                                                If ComponentMath.IsBreakArc(obCenter, r1, 360 - CType(tObjinUn, ArcBlock).EndAng, 360 - CType(tObjinUn, ArcBlock).StartAng, tCirPtar(cirInd)) = True Then

                                                    If ComponentMath.IsSamePoint(tCirPtar(cirInd), ExtendAry(0)) = False And _
                                                        ComponentMath.IsSamePoint(tCirPtar(cirInd), ExtendAry(1)) = False Then

                                                        ReDim Preserve ExtendAry(ExtendAry.Length)
                                                        ExtendAry(ExtendAry.Length - 1) = tCirPtar(cirInd)

                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If
                                End If
                            End If
                        Next

                        ' The points are ordered along the union arc before being split into
                        ' consecutive pieces.
                        OrderArc(ExtendAry, CType(UinObj, ArcBlock))


                        If ExtendAry Is Nothing Then Continue For

                        Dim AddPt() As PointDouble = Nothing

                        '给composite图元添加圆弧的延长线的一部分的坐标
                        For expt = 0 To ExtendAry.Length - 2

                            Dim pta As PointDouble, SubMidPt As PointF

                            ' Unlike the earlier arc case, the test point for each piece comes
                            ' from GetMidPt on the arc itself, not from the chord.
                            pta = GetMidPt(CType(UinObj, ArcBlock), ExtendAry(expt), ExtendAry(expt + 1)) '得到联合图元与扩展线处在相应比例下的中点

                            ' Same keep rule: off the outline needs the path interior, on the
                            ' outline needs IsLineOver.
                            If IsOnObjPath(obj, pta) = False Then '中点是否位于管理图元上

                                '数值转换为单精度形式
                                SubMidPt = ComponentMath.PointDblToPointF(pta)

                                If Path.IsVisible(SubMidPt) = False Then Continue For

                            ElseIf IsLineOver = False Then

                                Continue For
                            End If

                            If AddPt Is Nothing Then
                                ReDim AddPt(1)
                            Else
                                ReDim Preserve AddPt(AddPt.Length + 1)
                            End If

                            AddPt(AddPt.Length - 2) = ExtendAry(expt)
                            AddPt(AddPt.Length - 1) = ExtendAry(expt + 1)

                        Next


                        ' With no kept piece, this union arc produces nothing.
                        If AddPt Is Nothing Then Continue For

                        Dim aryangs() As Double = Nothing
                        UnionArc(AddPt, xCen, aryangs)
                        ' The angle pairs from UnionArc become arcs on the union arc's own center
                        ' and radius, appended to ArcObjs.
                        For xli = 0 To aryangs.Length - 1 Step 2


                            If ArcObjs Is Nothing Then
                                ReDim ArcObjs(0)
                            Else
                                ReDim Preserve ArcObjs(ArcObjs.Length)
                            End If

                            ArcObjs(ArcObjs.Length - 1) = LayerObjectClass.ConstructGraphy(xCen, xr, aryangs(xli), aryangs(xli + 1))
                        Next
                    End If

                End If

            Next


        ElseIf TypeOf obj Is ArcBlock Then


        End If

    End Sub

    '**************************************************************
    '过程说明：针对原有的弧扇形中含有圆弧闭合特点的删除情况 添加闭合处理代码
    '过程说明：将含有重复点的列表进行合并，并删除重复点
    '参数说明：ps--带有重复点的列表
    '          ori--圆弧的圆心
    '          angs--合并后各段圆弧的起止角度
    '**************************************************************
    Public Shared Sub UnionArc(ByVal ps() As PointDouble, ByVal ori As PointDouble, ByRef angs() As Double)

        ' With no input or only one point, the sub exits before angs is cleared. The caller's
        ' array then comes back unchanged.
        If ps Is Nothing Then Exit Sub
        If ps.Length < 2 Then Exit Sub

        angs = Nothing

        ' A single pair needs no merging, so its two point angles are returned directly.
        If ps.Length = 2 Then

            ReDim angs(1)
            angs(angs.Length - 2) = ComponentMath.GetLineAngle(ps(0), ori)
            angs(angs.Length - 1) = ComponentMath.GetLineAngle(ps(1), ori)
            Exit Sub
        End If


        ' tempAry holds the outer ends of a run of pairs that are joined end to start.
        Dim tempAry() As PointDouble = Nothing

        ' ps is read as pairs (0,1), (2,3) and so on. Each step compares the end of one pair,
        ' ps(i), with the start of the next, ps(i + 1).
        For i = 1 To ps.Length - 2 Step 2

            ' When the two points match, the run is extended to the next pair's end, ps(i + 2).
            ' The start of the run is kept.
            If ComponentMath.IsSamePoint(ps(i), ps(i + 1)) Then   '如果相邻两点相等
                If tempAry Is Nothing Then    ''对于第一个相等点
                    ReDim tempAry(1)
                    tempAry(0) = ps(i - 1)
                    tempAry(1) = ps(i + 2)
                Else ''如果以前存在相等点,将最后一个点修改为相等点之后的那一点
                    tempAry(1) = ps(i + 2)
                End If
            Else
                ' A break with no open run emits the current pair (i - 1, i) as its own span.
                If tempAry Is Nothing Then  '对于第一个不相等点
                    If angs Is Nothing Then
                        ReDim angs(1)
                    Else
                        ReDim Preserve angs(angs.Length + 1)
                    End If
                    angs(angs.Length - 2) = ComponentMath.GetLineAngle(ps(i - 1), ori)
                    angs(angs.Length - 1) = ComponentMath.GetLineAngle(ps(i), ori)
                Else
                    If angs Is Nothing Then
                        ReDim angs(1)
                    Else
                        ReDim Preserve angs(angs.Length + 1)
                    End If
                    angs(angs.Length - 2) = ComponentMath.GetLineAngle(tempAry(0), ori)
                    angs(angs.Length - 1) = ComponentMath.GetLineAngle(tempAry(1), ori)
                    tempAry = Nothing
                End If
            End If

        Next

        ' A run still open after the loop is emitted as the last span.
        If Not tempAry Is Nothing Then
            If angs Is Nothing Then
                ReDim angs(1)
            Else
                ReDim Preserve angs(angs.Length + 1)
            End If
            angs(angs.Length - 2) = ComponentMath.GetLineAngle(tempAry(0), ori)
            angs(angs.Length - 1) = ComponentMath.GetLineAngle(tempAry(1), ori)
        End If

        ' The loop never emits the final pair on its own, so this step completes the list. If the
        ' last angle already equals the last point's angle, nothing is added. If it equals the
        ' angle of the last pair's start, that span is extended to the last point. Otherwise the
        ' final pair is appended. Example: P0,P1,P1,P3,P4,P5 gives spans P0 to P3 and then P4 to
        ' P5.
        If ComponentMath.IsSameAngle1(angs(angs.Length - 1), ComponentMath.GetLineAngle(ps(ps.Length - 1), ori)) = True Then

        ElseIf ComponentMath.IsSameAngle1(angs(angs.Length - 1), ComponentMath.GetLineAngle(ps(ps.Length - 2), ori)) = True Then

            angs(angs.Length - 1) = ComponentMath.GetLineAngle(ps(ps.Length - 1), ori)
        Else
            ReDim Preserve angs(angs.Length + 1)
            angs(angs.Length - 2) = ComponentMath.GetLineAngle(ps(ps.Length - 2), ori)
            angs(angs.Length - 1) = ComponentMath.GetLineAngle(ps(ps.Length - 1), ori)
        End If

    End Sub


End Class
