' Part of WallClass that totals the length of overlap between Me.CurGraphy and the walls that
' cross the current wall. CalcSubLen filters the crossing elements by wall kind and height, builds
' a polygon for each remaining wall, and overlays it on CurGraphy. It removes column-covered parts
' from each overlap piece, then runs a chain of priority rules that decide whether the current
' wall counts that piece. Counted pieces add to the returned total and also go into two
' collections owned by the caller. The instance fields curEle, m_doc, m_app, upheight, downHeight
' and CurGraphy must be set before the call.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports CadLib.MathClass
Imports CptLib.OverObjClass
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Returns the summed length of counted overlap pieces, a Double total rounded to Integer on
    ''' return. For each counted piece it appends one OverObjClass to colWallAreaObj, so one wall
    ''' can appear several times there. It adds the wall id to col3DCheckId under its string key
    ''' only once. idQqOrDE is only passed through to GetWallPly, and ply is used only for the
    ''' current wall's own polygon.
    ''' </summary>
    Private Function CalcSubLen(ByVal colCrossWall As Collection, ByVal cutObj As CadLib.GraphicsBlock, ByVal ply As Double, ByVal idQqOrDE As Boolean, ByVal Poleobjs As CadLib.GraphicsBlock(), ByRef colWallAreaObj As Collection, ByRef col3DCheckId As Collection) As Integer
        Dim sum As Double = 0
        ' An empty or missing crossing list returns 0 before colWallAreaObj is created, so callers
        ' may still get Nothing back in that case.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection
        Dim lengthByCutObj As Double = 0
        Dim cutPByCutObj As New CadLib.PointDouble
        Dim cutPByCutObj2 As New CadLib.PointDouble
        ' The two ends of cutObj are the reference points that later tests compare against each
        ' crossing wall's line ends and polygon.
        cutObj.GetBegEndPoint(cutPByCutObj, cutPByCutObj2)

        Dim currentWall As GraphicsBlock = Nothing
        ' Walls of class "FZ_QiTa_KGDX" get their area polygon from ConstructWallAreaObj. All
        ' others are offset by the given ply. currentWall is used only for the point-inside and
        ' on-path tests further down.
        Dim currentWallComponentClassName As String = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "S_WallID")
        If currentWallComponentClassName = "FZ_QiTa_KGDX" Then
            currentWall = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            currentWall = BaseGraphy.GetWallGraphy(curEle, ply)
        End If
        Dim curHeight As Integer = GetWallHeight(m_doc, curEle)
        Dim doorJudge As New Judgement
        ' Elements that are not Wall fall through the outer If and are ignored.
        For Each ele As Element In colCrossWall
            If TypeOf ele Is Wall Then
                Dim componentClassName As String = MemoryProperDataClass.GetComponentClassName(ele, m_doc, "S_WallID")
                ' Only walls passing IsTWall or IsQWall, or of the two listed class names, are
                ' candidates.
                If IsTWall(ele) OrElse IsQWall(ele) OrElse componentClassName = "FZ_QiTa_KGDX" OrElse componentClassName = "FZ_QiTa_MenDongKouJK" Then
                Else
                    Continue For
                End If
                ' A current wall that passes IsTWall only ever counts candidates that also pass
                ' IsTWall. Otherwise, a current wall of class KGDX or KuangLiang never counts a
                ' KGDX candidate.
                If IsTWall(curEle) Then
                    If IsTWall(ele) Then
                    Else
                        Continue For
                    End If
                Else
                    If (currentWallComponentClassName = "FZ_QiTa_KGDX" OrElse currentWallComponentClassName = "FZ_QiTa_KuangLiang") _
                    AndAlso componentClassName = "FZ_QiTa_KGDX" Then Continue For
                End If
                Dim eleUpHeight, eleDownHeight As Integer
                eleUpHeight = 0
                eleDownHeight = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, ele, eleUpHeight, eleDownHeight)
                Dim isCross As Boolean = False '是否相交
                Dim insertType As Integer = 0
                ' IsCross compares the vertical ranges of the two walls and reports a value in
                ' insertType. That value must reach half the current wall height. For example,
                ' curHeight 3000 needs insertType of at least 1500, so 1200 skips the candidate.
                isCross = BaseGraphy.IsCross(Me.upheight, Me.downHeight, eleUpHeight, eleDownHeight, insertType)
                If isCross = False OrElse insertType < curHeight / 2 Then Continue For '是否相交
                Dim wallHeight As Integer = GetWallHeight(m_doc, ele)
                ' The candidate's component line supplies p1 and p2, the candidate's line ends,
                ' used in every priority test below. Without it the candidate is skipped.
                Dim cutWallML As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                If cutWallML Is Nothing Then Continue For
                Dim willWall As GraphicsBlock = Nothing
                ' When the current wall passes IsQWall and the candidate passes IsTWall, the
                ' candidate's midline is first extended by GetExtendWallLocation relative to
                ' curEle. It is then widened by half its ply on each side, so the polygon reaches
                ' the current wall.
                If IsQWall(curEle) AndAlso IsTWall(ele) Then '如果是墙套墙、墙上开门情况  2011.09.30
                    Dim colCurEle As Collection = New Collection '当前构件
                    colCurEle.Add(curEle)
                    Dim curWallMidObj = BaseGraphy.GetWallMidlineObj(ele)
                    curWallMidObj = GetExtendWallLocation(curWallMidObj, ele, curEle)
                    If curWallMidObj Is Nothing Then Continue For
                    Dim midPly = GetWallPly(ele, idQqOrDE)
                    willWall = BaseGraphy.GetAreaObj(curWallMidObj, midPly / 2) '得到待裁后的多边形
                ElseIf componentClassName = "FZ_QiTa_KGDX" Then
                    willWall = BaseGraphy.ConstructWallAreaObj(ele)
                Else
                    Dim eleply As Double = GetWallPly(ele, idQqOrDE)
                    willWall = BaseGraphy.GetWallGraphy(ele, eleply) '得到待裁后的多边形
                End If
                If willWall Is Nothing Then Continue For
                Dim overlayByCutObj As GraphicsBlock() = Nothing '裁切区域
                ' overlayByCutObj receives the pieces of CurGraphy that overlap willWall, and each
                ' piece is handled separately below.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, willWall, overlayByCutObj)

                If Not overlayByCutObj Is Nothing Then
                    For Each obj As GraphicsBlock In overlayByCutObj
                        Dim pLen As Integer = 0
                        Dim PoleSubLen As Double = 0
                        If Not Poleobjs Is Nothing Then
                            ' If any column fully contains the piece, the loop exits early and the
                            ' piece is dropped. Otherwise every column crossing the piece adds the
                            ' length of its crossing segment to PoleSubLen. Collection items 1 to
                            ' 4 are passed to CalcDistance as the segment's coordinates.
                            For pLen = 0 To Poleobjs.Length - 1
                                If LayerObjectClass.IsFullContain(Poleobjs(pLen), obj) Then Exit For
                                '除去柱子对腰线的裁剪
                                Dim colPole As Collection = New Collection
                                If ComponentMath.LineArea(obj, Poleobjs(pLen), colPole) Then
                                    PoleSubLen = PoleSubLen + CadLib.MathClass.CalcDistance(colPole(1), colPole(2), colPole(3), colPole(4))
                                End If
                            Next
                            ' After a normal finish the For variable equals Poleobjs.Length, so a
                            ' smaller pLen means the early exit for a fully contained piece was
                            ' taken.
                            If pLen < Poleobjs.Length Then Continue For
                        End If

                        ' The piece length minus column length must stay positive, then CInt
                        ' rounds it. For example, 1250.6 - 300.2 = 950.4 becomes 950, while 300 -
                        ' 300 = 0 skips the piece.
                        lengthByCutObj = obj.CalcLen
                        If lengthByCutObj - PoleSubLen <= 0 Then Continue For
                        lengthByCutObj = CInt(lengthByCutObj - PoleSubLen)


                        Dim p1 As CadLib.PointDouble
                        Dim p2 As CadLib.PointDouble
                        cutWallML.GetBegEndPoint(p1, p2)

                        Dim paBeg As New CadLib.PointDouble
                        Dim paEnd As New CadLib.PointDouble
                        obj.GetBegEndPoint(paBeg, paEnd)

                        ' The record keeps the candidate's polygon and id but the current wall's
                        ' own top and bottom heights.
                        Dim op As New CptLib.OverObjClass
                        op.obj = willWall
                        op.id = ele.Id.IntegerValue
                        op.upHeight = Me.upheight
                        op.downHeight = Me.downHeight
                        ' This branch applies when the candidate's line ends exactly where the cut
                        ' line starts or ends, meaning the two walls meet end to end.
                        If GraphicsMathLib.ComponentMath.IsSamePoint(p1, cutPByCutObj) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(p2, cutPByCutObj) _
                            OrElse GraphicsMathLib.ComponentMath.IsSamePoint(p1, cutPByCutObj2) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(p2, cutPByCutObj2) Then
                            ' In an end-to-end meeting of the same wall type, only a taller
                            ' candidate takes the overlap from the current wall.
                            If doorJudge.IsSameTypeWall(m_doc, curEle, ele) Then
                                If wallHeight <= curHeight Then Continue For '只有当前墙高大于截止墙时才进行计算，相同墙高时用房间布置的墙裙线
                                sum += lengthByCutObj '算出墙面积
                                colWallAreaObj.Add(op)
                                If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                End If
                                Continue For
                            Else
                                ' Across wall types, a current wall passing IsTWall never counts
                                ' the piece, and a candidate passing IsTWall always does. Any
                                ' other pair falls through to the general rules below.
                                If IsTWall(curEle) Then Continue For
                                If IsTWall(ele) Then
                                    sum += lengthByCutObj '算出墙面积
                                    colWallAreaObj.Add(op)
                                    If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                    End If
                                    Continue For
                                Else
                                End If
                            End If
                        Else
                        End If
                        '关于墙包柱时，柱按照腰线裁剪后压线问题 2011.03.26

                        If currentWallComponentClassName = "FZ_QiTa_KuangLiang" OrElse currentWallComponentClassName = "FZ_QiTa_KGDX" Then
                            sum += lengthByCutObj '算出墙面积
                            colWallAreaObj.Add(op)
                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                            End If
                        ElseIf LayerObjectClass.IsVisible(willWall, cutPByCutObj) OrElse LayerObjectClass.IsVisible(willWall, cutPByCutObj2) OrElse OverlayClass.IsOnObjPath(willWall, cutPByCutObj) OrElse OverlayClass.IsOnObjPath(willWall, cutPByCutObj2) Then
                            If OverlayClass.IsOnObjPath(willWall, cutPByCutObj) OrElse OverlayClass.IsOnObjPath(willWall, cutPByCutObj2) Then
                                ' When a cut end is on the candidate's outline and a candidate
                                ' line end is on the current wall's outline, the decision is final
                                ' here. A same-type pair counts only if IsBigger(curEle, ele)
                                ' holds. A different-type pair counts only when curEle fails and
                                ' ele passes doorJudge.IsTWall.
                                If OverlayClass.IsOnObjPath(currentWall, p1) OrElse OverlayClass.IsOnObjPath(currentWall, p2) Then
                                    If doorJudge.IsSameTypeWall(m_doc, curEle, ele) Then
                                        ' 相同墙
                                        If IsBigger(curEle, ele, False) Then
                                            sum += lengthByCutObj '算出墙面积
                                            colWallAreaObj.Add(op)
                                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    ElseIf doorJudge.IsTWall(m_doc, curEle) = False Then
                                        ' 不同墙
                                        If doorJudge.IsTWall(m_doc, ele) Then
                                            ' 不同T墙
                                            sum += lengthByCutObj '算出墙面积
                                            colWallAreaObj.Add(op)
                                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    End If
                                    Continue For
                                End If
                            End If
                            ' A piece that lies on willWall's outline is not counted here. The
                            ' same applies to wall pairs outside the listed kind combinations or
                            ' class match.
                            If Not OverlayClass.IsOnObjPath(willWall, obj) AndAlso ((IsTWall(curEle) AndAlso IsTWall(ele)) OrElse (IsQWall(curEle) AndAlso IsQWall(ele)) OrElse (IsQWall(curEle) AndAlso IsTWall(ele)) OrElse (currentWallComponentClassName = componentClassName)) Then
                                ' When cutObj and the candidate line are not parallel, the piece
                                ' always counts if neither candidate end is inside the current
                                ' wall. If a candidate end is inside, the piece counts only when
                                ' IsBigger holds.
                                If LayerObjectClass.IsParallelObj(cutObj, cutWallML) = False Then
                                    '关于墙上开门时，取消作墙裙的门两边不做处理 2011.03.29
                                    If LayerObjectClass.IsVisible(currentWall, p1) OrElse LayerObjectClass.IsVisible(currentWall, p2) Then
                                        If IsBigger(curEle, ele, False) Then
                                            sum += lengthByCutObj '算出墙面积
                                            colWallAreaObj.Add(op)
                                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                            End If
                                        Else

                                        End If
                                    Else
                                        sum += lengthByCutObj '算出墙面积
                                        colWallAreaObj.Add(op)
                                        If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Else
                                    ' With parallel lines and the same type, the thicker wall by
                                    ' type ply takes the overlap. With equal ply, the id
                                    ' comparison holds in one direction only for two distinct
                                    ' walls, so only one of the pair counts the shared piece. A
                                    ' different type always counts.
                                    If doorJudge.IsSameTypeWall(m_doc, ele, curEle) Then
                                        If MemoryProperDataClass.GetWallPlyByType(m_doc, ele) > MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                            sum += lengthByCutObj '算出墙面积
                                            colWallAreaObj.Add(op)
                                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                            End If
                                        ElseIf MemoryProperDataClass.GetWallPlyByType(m_doc, ele) = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                            If ele.Id < curEle.Id Then
                                                sum += lengthByCutObj '算出墙面积
                                                colWallAreaObj.Add(op)
                                                If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' 不同墙
                                        sum += lengthByCutObj '算出墙面积
                                        colWallAreaObj.Add(op)
                                        If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                End If
                            Else ' '如果墙类型不同,则不相交相减
                            End If
                        Else
                            ' Here neither cut end touches willWall. The parallel-line priority
                            ' applies only when a candidate end lies strictly inside the current
                            ' wall and not on its outline, and that path always ends with Continue
                            ' For.
                            If LayerObjectClass.IsVisible(currentWall, p1) OrElse LayerObjectClass.IsVisible(currentWall, p2) Then
                                If OverlayClass.IsOnObjPath(currentWall, p1) OrElse OverlayClass.IsOnObjPath(currentWall, p2) Then
                                Else
                                    If LayerObjectClass.IsParallelObj(cutObj, cutWallML) = True Then

                                        If doorJudge.IsSameTypeWall(m_doc, ele, curEle) Then
                                            If MemoryProperDataClass.GetWallPlyByType(m_doc, ele) > MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                                sum += lengthByCutObj '算出墙面积
                                                colWallAreaObj.Add(op)
                                                If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                End If
                                            ElseIf MemoryProperDataClass.GetWallPlyByType(m_doc, ele) = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle) Then
                                                ' With equal ply, a taller candidate wins first. For
                                                ' example, wallHeight 3200 against curHeight 3000
                                                ' counts. At equal height the lower id decides, as
                                                ' above.
                                                If wallHeight > curHeight Then
                                                    sum += lengthByCutObj '算出墙面积
                                                    colWallAreaObj.Add(op)
                                                    If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                    End If
                                                ElseIf ele.Id < curEle.Id Then
                                                    sum += lengthByCutObj '算出墙面积
                                                    colWallAreaObj.Add(op)
                                                    If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            sum += lengthByCutObj '算出墙面积
                                            colWallAreaObj.Add(op)
                                            If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                            End If
                                        End If
                                    ElseIf doorJudge.IsSameTypeWall(m_doc, curEle, ele) = False AndAlso IsTWall(curEle) = False AndAlso IsTWall(ele) = True Then
                                        ' 不同墙
                                        sum += lengthByCutObj '算出墙面积
                                        colWallAreaObj.Add(op)
                                        If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                    Continue For
                                End If
                            End If
                            ' Remaining pieces of like-kind pairs (both IsTWall, both IsQWall, or
                            ' the same class name) count only when IsBigger holds. Unlike pairs
                            ' always count.
                            If (IsTWall(curEle) AndAlso IsTWall(ele)) OrElse (IsQWall(curEle) AndAlso IsQWall(ele)) OrElse componentClassName = currentWallComponentClassName Then
                                If IsBigger(curEle, ele, False) Then
                                    sum += lengthByCutObj '算出墙面积
                                    colWallAreaObj.Add(op)
                                    If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                    End If
                                Else
                                End If
                            Else
                                sum += lengthByCutObj '算出墙面积
                                colWallAreaObj.Add(op)
                                If col3DCheckId.Contains(ele.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(ele.Id.IntegerValue, ele.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If '是墙
        Next
        ' sum holds whole numbers from the rounded piece lengths, so the conversion to the Integer
        ' return value does not change it.
        Return sum
    End Function

End Class
