' Selects girder lines and arcs for a region and sorts girders by length. GetCalccGirder and
' GetCalccGirder1 share one pipeline: they build a GraphicsPath from SrcObj and bounding
' rectangles for both areas, then gather overlapping polyline and arc pieces with GetOverLineArc.
' FilterLineGraphy then splits those pieces against SrcObj's outline, and the survivors are kept
' by the shape of destLineObj. Both methods append to the caller's CalcGriders array, and
' GetCalccGirder1 also returns an offset through toWallPly. GetCalcGirderType works on its own,
' grouping an array of blocks into a Collection keyed "低梁" or "暗梁" by near-equal CalcLen.
Imports CadLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.ComponentMath

Partial Public Class DecorateClass
    Inherits CPTCalc.BaoWenDecorateBase
    ''' <summary>
    ''' Builds a new Collection of sub-collections. A block whose CalcLen is within 1 of a later
    ''' block goes under "暗梁", and the later partner is cleared. A block with no such partner goes
    ''' under "低梁". For lengths 3000, 3000.5 and 4200, the first goes to "暗梁", the second is
    ''' cleared, and the third goes to "低梁". Arrays are reference types, so clearing entries also
    ''' changes the caller's array.
    ''' </summary>
    Private Sub GetCalcGirderType(ByVal Calgirders() As GraphicsBlock, ByRef CalCol As Collection)
        If (Calgirders Is Nothing) Then Exit Sub
        ' CalCol is replaced rather than extended, so any collection the caller passed in is
        ' discarded. A Nothing array returns before this point and leaves CalCol as it was.
        CalCol = New Microsoft.VisualBasic.Collection
        ' A single block has nothing to pair with, so it goes straight into "低梁" without a null
        ' check on the element.
        If Calgirders.Length = 1 Then
            Dim girderCol As Microsoft.VisualBasic.Collection = New Collection
            ' Each sub-collection is created on first use of its key. Later blocks are added to
            ' the existing one, because the key lookup returns the stored collection.
            If Not CalCol.Contains("低梁") Then CalCol.Add(girderCol, "低梁")
            CType(CalCol.Item("低梁"), Microsoft.VisualBasic.Collection).Add(Calgirders(0))
            Exit Sub
        End If
        For i As Integer = 0 To Calgirders.Length - 1
            ' Entries cleared as partners in an earlier pass are skipped here, so each block is
            ' grouped at most once.
            If (Calgirders(i) Is Nothing) Then Continue For
            Dim j As Integer
            For j = i + 1 To Calgirders.Length - 1
                If Calgirders(j) Is Nothing Then Continue For
                If Math.Abs(Calgirders(i).CalcLen - Calgirders(j).CalcLen) < 1 Then
                    Dim girderCol As Microsoft.VisualBasic.Collection = New Collection
                    If Not CalCol.Contains("暗梁") Then CalCol.Add(girderCol, "暗梁")
                    CType(CalCol.Item("暗梁"), Microsoft.VisualBasic.Collection).Add(Calgirders(i))
                    ' Only the earlier block of a pair is recorded; the partner is removed so the
                    ' outer loop does not visit it again.
                    Calgirders(j) = Nothing
                    Exit For
                End If
            Next
            ' After a full inner loop, j ends at Calgirders.Length, which means no partner was
            ' found. Exit For leaves j below that bound. When i is the last index, the inner loop
            ' never runs, and j = i + 1 equals Length.
            If (j >= Calgirders.Length()) Then
                Dim girderCol As Microsoft.VisualBasic.Collection = New Collection
                If Not CalCol.Contains("低梁") Then CalCol.Add(girderCol, "低梁")
                CType(CalCol.Item("低梁"), Microsoft.VisualBasic.Collection).Add(Calgirders(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike GetCalccGirder, this version does not test IsLineOverAreaGraphy, and it also reports
    ''' an offset in toWallPly. Early exits before toWallPly is reset leave the caller's value
    ''' unchanged.
    ''' </summary>
    Private Sub GetCalccGirder1(ByVal SrcObj As GraphicsBlock, ByVal destObj As GraphicsBlock, ByVal destLineObj As GraphicsBlock, ByRef CalcGriders() As GraphicsBlock, ByRef toWallPly As Double)
        ''''''取得处于区域范围内的高梁
        ''''''是否穿过墙身线的条件可取消，可依据墙身线层来判定
        ''''''取得与梁高区相交线与区域边界线交点高梁
        If SrcObj Is Nothing Or destObj Is Nothing Then Exit Sub
        Dim destPathObj As System.Drawing.Drawing2D.GraphicsPath = Nothing
        ' The names are crossed: destPathObj is built from SrcObj and srcPathObj from destObj.
        ' Each path is passed to the GetOverLineArc call whose first area is the other shape.
        GraphyTransPath(SrcObj, destPathObj)
        If destPathObj Is Nothing Then Exit Sub
        Dim srcPathObj As System.Drawing.Drawing2D.GraphicsPath = Nothing
        GraphyTransPath(destObj, srcPathObj)
        If srcPathObj Is Nothing Then Exit Sub
        Dim overPolylineObj() As PolyLineBlock = Nothing
        Dim overArcobj() As ArcBlock = Nothing

        Dim varfriend2 As MBRDoubleVar
        Dim varfriend1 As MBRDoubleVar
        Dim varfriendPly2 As Collection = Nothing
        Dim varfriendPly1 As Collection = Nothing

        ' The bounding rectangles and their collections are computed once and reused by both
        ' GetOverLineArc calls, with their roles swapped.
        varfriend2 = GetMbrByAreaObj(SrcObj, varfriendPly2)
        varfriend1 = GetMbrByAreaObj(destObj, varfriendPly1)
        Call GetOverLineArc(destObj, varfriend1, varfriendPly1, SrcObj, varfriend2, varfriendPly2, destPathObj, overPolylineObj, overArcobj, True)
        ''''''''''''''''''''经过测试，采用下列方法运行明显比较流畅
        Dim srcPolylineObj() As PolyLineBlock = Nothing
        Dim srcArcobj() As ArcBlock = Nothing
        ' This second pass, with the areas reversed, fills srcPolylineObj. That array is used
        ' later only to measure the distance from a girder line to a parallel line of SrcObj.
        Call GetOverLineArc(SrcObj, varfriend2, varfriendPly2, destObj, varfriend1, varfriendPly1, srcPathObj, srcPolylineObj, srcArcobj, True)
        ' Only the first pass's pieces decide whether to continue; an empty second pass still lets
        ' processing go on.
        If overPolylineObj Is Nothing And overArcobj Is Nothing Then Exit Sub
        Dim girderPolylineObj() As PolyLineBlock = Nothing
        Dim girderArcobj() As ArcBlock = Nothing
        ' The overlap pieces are cut against SrcObj's outline, so that pieces lying on it are
        ' separated from those that are not.
        Call FilterLineGraphy(overPolylineObj, overArcobj, SrcObj, girderPolylineObj, girderArcobj)
        If girderPolylineObj Is Nothing And girderArcobj Is Nothing Then Exit Sub     ''''''需要考虑圆弧轴线的情况

        Dim p1 As New PointDouble, p2 As New PointDouble
        destLineObj.GetBegEndPoint(p1, p2)   ''''''取得外墙边线
        ' The offset is reset only after all early exits. From here on, a call that accepts
        ' nothing leaves toWallPly at 0.
        toWallPly = 0
        If TypeOf destLineObj Is ArcBlock Then   ''''''如果画墙身线是圆弧的话
            If Not girderArcobj Is Nothing Then
                Dim n1 As New PointDouble, n2 As New PointDouble
                destLineObj.GetBegEndPoint(n1, n2)
                ''''''得到与区域边界相交的弧线（交线为圆弧），
                Dim radiLst() As Double = Nothing
                Dim tmpObj As GraphicsBlock = Nothing
                If TypeOf destObj Is UnionBlock Then
                    ' Collects the radii of the arc members of the union, in member order. A
                    ' non-union destObj skips the arc handling entirely.
                    For Each tmpObj In CType(destObj, UnionBlock).data
                        If TypeOf tmpObj Is ArcBlock Then
                            If radiLst Is Nothing Then
                                ReDim Preserve radiLst(0)
                            Else
                                ReDim Preserve radiLst(radiLst.Length)
                            End If
                            radiLst(radiLst.Length - 1) = GetRadiusByMbr(tmpObj.DblMbr)
                        End If
                    Next
                    ' The offset is derived only for exactly two arcs. Radii 5000 and 4600 give
                    ' minusWidth = 400 / 2 = 200.
                    If radiLst.Length = 2 Then
                        Dim minusWidth As Double = Math.Abs(radiLst(0) - radiLst(1)) / 2
                        ''''''依据梁的轴位线偏移
                        For i As Integer = 0 To girderArcobj.Length - 1
                            ' An arc is rejected only when the two areas overlap and the arc lies
                            ' on SrcObj's path. Otherwise it is accepted.
                            If IsOverGraphy1(SrcObj, destObj) Then
                                If IsOnObjPath(SrcObj, girderArcobj(i)) Then Continue For
                            End If
                            If CalcGriders Is Nothing Then
                                ' CalcGriders grows by one slot per accepted item, and existing
                                ' entries from the caller are kept.
                                ReDim Preserve CalcGriders(0)
                            Else
                                ReDim Preserve CalcGriders(CalcGriders.Length)
                            End If
                            CalcGriders(CalcGriders.Length - 1) = girderArcobj(i)
                            ' Each accepted arc sets the offset to minusWidth, so two accepted arcs
                            ' with minusWidth 200 give toWallPly 200.
                            toWallPly = minusWidth
                        Next
                        ' The sub returns here once the two-radius case is handled. In all other
                        ' arc cases it falls through, and toWallPly stays 0.
                        Exit Sub
                    End If
                End If
            End If
        ElseIf TypeOf destLineObj Is PolyLineBlock Then
            If Not girderPolylineObj Is Nothing Then
                Dim n1 As New PointDouble, n2 As New PointDouble
                ' p1 and p2 are the end points of the wall line. Only girder pieces parallel to
                ' that line are accepted.
                For i As Integer = 0 To girderPolylineObj.Length - 1   ''''''需要判断是否是在梁上
                    If IsOverGraphy1(SrcObj, destObj) Then
                        If IsOnObjPath(SrcObj, girderPolylineObj(i)) Then Continue For
                    End If
                    girderPolylineObj(i).GetBegEndPoint(n1, n2)
                    If IsParallel(p1, p2, n1, n2) Then
                        ''''取得梁离外墙的距离
                        If srcPolylineObj Is Nothing Then  ''''如果墙身线下没有梁的话,依据墙身线来取值
                            ' Without any second-pass lines there is nothing to measure against,
                            ' so the offset is 0.
                            toWallPly = 0
                        Else
                            For m As Integer = 0 To srcPolylineObj.Length - 1
                                Dim n3 As New PointDouble, n4 As New PointDouble
                                srcPolylineObj(m).GetBegEndPoint(n3, n4)
                                If IsParallel(n3, n4, n1, n2) Then
                                    ' The distance is measured from the start of the parallel
                                    ' SrcObj line to the girder line. Values under 10 are treated
                                    ' as coincident and the search continues: 5 is skipped, 150
                                    ' stops the search. If every value is under 10, the last one
                                    ' measured remains.
                                    toWallPly = GetPtToLine(n1, n2, n3)
                                    If toWallPly < 10 Then Continue For
                                    Exit For
                                End If
                            Next
                        End If
                        ' Every accepted parallel piece overwrites toWallPly, so the value
                        ' returned belongs to the last accepted piece.
                        If CalcGriders Is Nothing Then
                            ReDim Preserve CalcGriders(0)
                        Else
                            ReDim Preserve CalcGriders(CalcGriders.Length)
                        End If
                        CalcGriders(CalcGriders.Length - 1) = girderPolylineObj(i)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps only pieces that IsLineOverAreaGraphy accepts against SrcObj. Unlike GetCalccGirder1,
    ''' there is no second GetOverLineArc pass and no offset output.
    ''' </summary>
    Private Sub GetCalccGirder(ByVal SrcObj As GraphicsBlock, ByVal destObj As GraphicsBlock, ByVal destLineObj As GraphicsBlock, ByRef CalcGriders() As GraphicsBlock)
        ''''''取得处于区域范围内的高梁
        ''''''是否穿过墙身线的条件可取消，可依据墙身线层来判定
        ''''''取得与梁高区相交线与区域边界线交点高梁
        If SrcObj Is Nothing Or destObj Is Nothing Then Exit Sub
        Dim destPathObj As System.Drawing.Drawing2D.GraphicsPath = Nothing
        ' The path built from SrcObj is used to gather the pieces of destObj that overlap it.
        GraphyTransPath(SrcObj, destPathObj)
        If destPathObj Is Nothing Then Exit Sub
        Dim overPolylineObj() As PolyLineBlock = Nothing
        Dim overArcobj() As ArcBlock = Nothing
        Dim girderLst() As GraphicsBlock = Nothing

        Dim varfriend2 As MBRDoubleVar
        Dim varfriend1 As MBRDoubleVar
        Dim varfriendPly2 As Collection = Nothing
        Dim varfriendPly1 As Collection = Nothing

        varfriend2 = GetMbrByAreaObj(SrcObj, varfriendPly2)
        varfriend1 = GetMbrByAreaObj(destObj, varfriendPly1)
        Call GetOverLineArc(destObj, varfriend1, varfriendPly1, SrcObj, varfriend2, varfriendPly2, destPathObj, overPolylineObj, overArcobj, True)
        If overPolylineObj Is Nothing And overArcobj Is Nothing Then Exit Sub

        Dim girderPolylineObj() As PolyLineBlock = Nothing
        Dim girderArcobj() As ArcBlock = Nothing
        Call FilterLineGraphy(overPolylineObj, overArcobj, SrcObj, girderPolylineObj, girderArcobj)
        If girderPolylineObj Is Nothing And girderArcobj Is Nothing Then Exit Sub     ''''''需要考虑圆弧轴线的情况
        Dim p1 As New PointDouble, p2 As New PointDouble
        destLineObj.GetBegEndPoint(p1, p2)   ''''''取得外墙边线

        If TypeOf destLineObj Is ArcBlock Then   ''''''如果画墙身线是圆弧的话
            If Not girderArcobj Is Nothing Then
                Dim n1 As New PointDouble, n2 As New PointDouble
                destLineObj.GetBegEndPoint(n1, n2)
                ''''''得到与区域边界相交的弧线（交线为圆弧），
                Dim radiLst() As Double = Nothing
                Dim tmpObj As GraphicsBlock = Nothing
                If TypeOf destObj Is UnionBlock Then
                    For Each tmpObj In CType(destObj, UnionBlock).data
                        If TypeOf tmpObj Is ArcBlock Then
                            If radiLst Is Nothing Then
                                ReDim Preserve radiLst(0)
                            Else
                                ReDim Preserve radiLst(radiLst.Length)
                            End If
                            radiLst(radiLst.Length - 1) = GetRadiusByMbr(tmpObj.DblMbr)
                        End If
                    Next
                    If radiLst.Length = 2 Then
                        Dim minusWidth As Double = Math.Abs(radiLst(0) - radiLst(1)) / 2
                        ''''''依据梁的轴位线偏移
                        For i As Integer = 0 To girderArcobj.Length - 1
                            ' The IsLineOverAreaGraphy check comes before the overlap and path
                            ' tests, so arcs outside SrcObj are never appended.
                            If IsLineOverAreaGraphy(girderArcobj(i), SrcObj) Then
                                If IsOverGraphy1(SrcObj, destObj) Then
                                    If IsOnObjPath(SrcObj, girderArcobj(i)) Then Continue For
                                End If
                                If CalcGriders Is Nothing Then
                                    ReDim Preserve CalcGriders(0)
                                Else
                                    ReDim Preserve CalcGriders(CalcGriders.Length)
                                End If
                                CalcGriders(CalcGriders.Length - 1) = girderArcobj(i)
                            End If
                        Next
                        ' Once the two-radius arc case is handled, the sub returns. Other arc
                        ' cases fall through and add nothing.
                        Exit Sub
                    End If
                End If
            End If
        ElseIf TypeOf destLineObj Is PolyLineBlock Then
            If Not girderPolylineObj Is Nothing Then
                Dim n1 As New PointDouble, n2 As New PointDouble
                ' Accepted polylines are first collected in girderLst, which stays local, and then
                ' appended to CalcGriders in the same order.
                For i As Integer = 0 To girderPolylineObj.Length - 1   ''''''需要判断是否是在梁上
                    girderPolylineObj(i).GetBegEndPoint(n1, n2)
                    ' A piece must pass IsLineOverAreaGraphy against SrcObj and be parallel to the
                    ' wall line p1-p2 before the overlap and path rejection is applied.
                    If IsLineOverAreaGraphy(girderPolylineObj(i), SrcObj) Then
                        If IsParallel(p1, p2, n1, n2) Then
                            If IsOverGraphy1(SrcObj, destObj) Then
                                If IsOnObjPath(SrcObj, girderPolylineObj(i)) Then Continue For
                            End If
                            ''''取得梁离外墙的距离
                            If girderLst Is Nothing Then
                                ReDim Preserve girderLst(0)
                            Else
                                ReDim Preserve girderLst(girderLst.Length)
                            End If
                            girderLst(girderLst.Length - 1) = girderPolylineObj(i)
                        End If
                    End If
                Next
                ' Each collected girder is appended after any entries the caller already had in
                ' CalcGriders.
                If Not girderLst Is Nothing Then
                    For i As Integer = 0 To girderLst.Length - 1
                        Dim n3 As New PointDouble, n4 As New PointDouble
                        girderLst(i).GetBegEndPoint(n3, n4)
                        Dim toWallPly As Double = GetPtToLine(p1, p2, n3)
                        If CalcGriders Is Nothing Then
                            ReDim Preserve CalcGriders(0)
                        Else
                            ReDim Preserve CalcGriders(CalcGriders.Length)
                        End If
                        CalcGriders(CalcGriders.Length - 1) = girderLst(i)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits each line and arc against the edges of SrcObj's outline. A piece with no matching
    ''' edge is kept whole. A matched piece is replaced by its shared parts with each edge, followed
    ''' by its parts off those edges. The output arrays are appended to, not reset.
    ''' </summary>
    Private Sub FilterLineGraphy(ByVal lineObjs() As PolyLineBlock, ByVal arcObjs() As ArcBlock, ByVal SrcObj As GraphicsBlock, ByRef filteredLineObjs() As PolyLineBlock, ByRef filteredArcObjs() As ArcBlock)
        ' With no SrcObj, or an outline that yields no edges, the inputs are passed through
        ' unchanged.
        If SrcObj Is Nothing Then
            filteredLineObjs = lineObjs
            filteredArcObjs = arcObjs
            Exit Sub
        End If
        Dim girderObjs As Microsoft.VisualBasic.Collection = BaseGraphy.TransAreaobjToLineObj(SrcObj)
        If girderObjs Is Nothing OrElse girderObjs.Count = 0 Then
            filteredLineObjs = lineObjs
            filteredArcObjs = arcObjs
            Exit Sub
        End If
        ''''''对选择的对象层进行过滤，将在层上的线条进行保留，像字符标注的引出线需要用定特殊的符号才行
        If Not lineObjs Is Nothing AndAlso lineObjs.Length > 0 Then
            For Each polylineObj As PolyLineBlock In lineObjs
                Dim p1 As New PointDouble, p2 As New PointDouble
                polylineObj.GetBegEndPoint(p1, p2)
                Dim bIsExistFlag As Boolean = False
                Dim interLst() As GraphicsBlock = Nothing
                ' Every straight edge of the outline that IsLineCantionLine matches against this
                ' piece is collected, so one piece can be split against several edges.
                For Each tmpGraphic As GraphicsBlock In girderObjs
                    If TypeOf tmpGraphic Is PolyLineBlock Then
                        Dim n1 As New PointDouble, n2 As New PointDouble
                        tmpGraphic.GetBegEndPoint(n1, n2)
                        If IsLineCantionLine(p1, p2, n1, n2, False) Then
                            If interLst Is Nothing Then
                                ReDim Preserve interLst(0)
                            Else
                                ReDim Preserve interLst(interLst.Length)
                            End If
                            interLst(interLst.Length - 1) = tmpGraphic
                            bIsExistFlag = True
                        End If
                    End If
                Next
                If Not bIsExistFlag Then
                    If filteredLineObjs Is Nothing Then
                        ReDim Preserve filteredLineObjs(0)
                    Else
                        ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                    End If
                    filteredLineObjs(filteredLineObjs.Length - 1) = polylineObj
                Else
                    Dim crossTmpObj As GraphicsBlock = Nothing
                    For Each tmpObj As GraphicsBlock In interLst
                        ' Each shared part must be a PolyLineBlock, because CType raises an
                        ' exception for any other type. A Nothing result simply adds nothing.
                        crossTmpObj = GetCrossPartObj(polylineObj, tmpObj)
                        If Not crossTmpObj Is Nothing Then
                            If filteredLineObjs Is Nothing Then
                                ReDim Preserve filteredLineObjs(0)
                            Else
                                ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                            End If
                            filteredLineObjs(filteredLineObjs.Length - 1) = CType(crossTmpObj, PolyLineBlock)
                        End If
                    Next
                    ''考虑交点
                    Dim noOverObjs() As GraphicsBlock = Nothing
                    ' The remaining parts of the piece, those not on any matched edge, are added
                    ' after the shared parts.
                    GetNotOverPart(polylineObj, interLst, noOverObjs)
                    If Not noOverObjs Is Nothing Then  ''''''获取不在层上的线条
                        For Each tmpObj1 As GraphicsBlock In noOverObjs
                            If filteredLineObjs Is Nothing Then
                                ReDim Preserve filteredLineObjs(0)
                            Else
                                ReDim Preserve filteredLineObjs(filteredLineObjs.Length)
                            End If
                            filteredLineObjs(filteredLineObjs.Length - 1) = CType(tmpObj1, PolyLineBlock)
                        Next
                    End If
                End If
            Next
        End If
        ''''''对选择的对象层进行过滤，将在层上的线条进行保留，像字符标注的引出线需要用定特殊的符号才行
        If Not arcObjs Is Nothing AndAlso arcObjs.Length > 0 Then
            For Each arcObj As ArcBlock In arcObjs
                ''''''实在不行就根据圆弧的中心点与半径进行判定，在一定的误差范围内
                Dim n1 As Double, n2 As Double, centerpt As PointDouble, radius As Double
                ' The arc's angles are mirrored and swapped before the containment test. StartAng
                ' 30 and EndAng 90 give n1 = 270 and n2 = 330. Edge arcs get the same conversion,
                ' so both sides are compared in one convention.
                n1 = 360 - arcObj.EndAng
                n2 = 360 - arcObj.StartAng
                ' Centre and radius come from the arc's bounding rectangle rather than from its
                ' angles.
                radius = GetRadiusByMbr(arcObj.DblMbr)
                centerpt = GetOriginPtByMbr(arcObj.DblMbr)
                Dim bIsExistFlag As Boolean = False
                Dim interLst() As GraphicsBlock = Nothing
                For Each tmpGraphic As GraphicsBlock In girderObjs
                    If TypeOf tmpGraphic Is ArcBlock Then
                        Dim n3 As Double, n4 As Double, centerpt1 As PointDouble, radius1 As Double
                        n3 = 360 - CType(tmpGraphic, ArcBlock).EndAng
                        n4 = 360 - CType(tmpGraphic, ArcBlock).StartAng
                        radius1 = GetRadiusByMbr(CType(tmpGraphic, ArcBlock).DblMbr)
                        centerpt1 = GetOriginPtByMbr(CType(tmpGraphic, ArcBlock).DblMbr)
                        ' An outline arc is collected when IsArcContainArc accepts the two
                        ' centres, radii and converted angle ranges.
                        If IsArcContainArc(centerpt, radius, n1, n2, centerpt1, radius1, n3, n4) Then
                            If interLst Is Nothing Then
                                ReDim Preserve interLst(0)
                            Else
                                ReDim Preserve interLst(interLst.Length)
                            End If
                            interLst(interLst.Length - 1) = tmpGraphic
                            bIsExistFlag = True
                        End If
                    End If
                Next
                If Not bIsExistFlag Then
                    If filteredArcObjs Is Nothing Then
                        ReDim Preserve filteredArcObjs(0)
                    Else
                        ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                    End If
                    filteredArcObjs(filteredArcObjs.Length - 1) = arcObj
                Else
                    Dim crossTmpObj As GraphicsBlock = Nothing
                    For Each tmpObj As GraphicsBlock In interLst
                        ' Arc pieces are split the same way as lines: shared parts first, then
                        ' parts off the matched edges. Each result must be an ArcBlock for the
                        ' CType conversion to succeed.
                        crossTmpObj = GetCrossPartObj(arcObj, tmpObj)
                        If Not crossTmpObj Is Nothing Then
                            If filteredArcObjs Is Nothing Then
                                ReDim Preserve filteredArcObjs(0)
                            Else
                                ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                            End If
                            filteredArcObjs(filteredArcObjs.Length - 1) = CType(crossTmpObj, ArcBlock)
                        End If
                    Next
                    ''考虑交点
                    Dim noOverObjs() As GraphicsBlock = Nothing
                    GetNotOverPart(arcObj, interLst, noOverObjs)
                    If Not noOverObjs Is Nothing Then  ''''''获取不在层上的线条
                        For Each tmpObj1 As GraphicsBlock In noOverObjs
                            If filteredArcObjs Is Nothing Then
                                ReDim Preserve filteredArcObjs(0)
                            Else
                                ReDim Preserve filteredArcObjs(filteredArcObjs.Length)
                            End If
                            filteredArcObjs(filteredArcObjs.Length - 1) = CType(tmpObj1, ArcBlock)
                        Next
                    End If
                End If
            Next
        End If
    End Sub

End Class
