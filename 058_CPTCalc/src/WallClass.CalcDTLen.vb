' Computes an adjusted insulation length for the current element (curEle). It starts from two
' per-end shares of the value returned by GetWallPlyByType and deducts whatever the components
' meeting its two ends use up. The wall section walks every crossing wall and decides, per end,
' one of two outcomes. Either the end is fully consumed, and its end edge length is subtracted, or
' a parallel wall overlaps it, and the overlap lengths are collected and deducted after the loop.
' Crossing poles and PoleInfo entries are then overlaid on the still-open end edges, and their
' overlap pieces are stored and subtracted at once. Every contributing element is registered by id
' in col3DCheckId, and the result is floored at zero.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Imports CADLib
Imports CPTLib
Imports ElevationLib
Imports ComponentLib
Imports CommonLib
Imports CPTCalc.BaoWenDecorate

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the remaining length and fills the ByRef outputs. colDTLine gets end edges still
    ''' needing a DT line, and colAreaGraphy gets OverObjClass records for pole and PoleInfo
    ''' overlaps. colCrossWallParam gets LevelLineGraphy records for parallel-wall overlaps, and
    ''' col3DCheckId gets ids of contributing elements. colDTLine and colAreaGraphy are always
    ''' replaced, and colCrossWallParam is created only when Nothing. col3DCheckId is used as
    ''' passed, so the caller must supply an existing collection whenever a crossing input is
    ''' non-empty. Reads the members curEle, CurGraphy, m_doc, m_app, upheight and downHeight.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function CalcDTLen(colCrossTwall As Collection, colCrossPole As Collection, colCrossRFQPole As List(Of PoleInfo), ByRef colDTLine As Collection, ByRef colAreaGraphy As Collection, ByRef colCrossWallParam As Collection, ByRef col3DCheckId As Collection) As Integer
        '内保温板全长
        Dim allPlyLen As Integer = 0
        ' Two shares, one per end. For example, a ply value of 120 gives 240, and an end found
        ' fully consumed later loses the length of its end edge from this total.
        allPlyLen = GetWallPlyByType(m_doc, curEle) * 2

        ' Both outputs are reset before any return, so every exit path, including the early ones,
        ' hands back fresh collections rather than data the caller passed in.
        colDTLine = New Collection
        colAreaGraphy = New Collection
        ' With no crossing walls, every non-parallel edge of the element becomes a DT line. The
        ' wall section further down only runs when crossing walls exist, so these edges are never
        ' added a second time.
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            ' GetNotParallelEdges is called again below with the same arguments to obtain the end
            ' edges; this first call only feeds colDTLine.
            Dim colLists As Collection = GetNotParallelEdges(curEle, False)
            If colLists IsNot Nothing AndAlso colLists.Count > 0 Then
                For Each pDTLine As GraphicsBlock In colLists
                    colDTLine.Add(pDTLine)
                Next
            End If
        End If

        ' Nothing crosses the element in any of the three inputs. The full two-share length is
        ' returned untouched, and colDTLine keeps the edges added just above.
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
                If colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0 Then
                    Return allPlyLen
                End If
            End If
        End If

        ' The first two non-parallel edges act as the two end edges. Throughout the wall section,
        ' Item(1) belongs to the begin end and Item(2) to the end end.
        Dim colPlyEdges As Collection
        colPlyEdges = GetNotParallelEdges(curEle, False)
        ' Collection indexing is 1-based. With fewer than two edges there is no pair of ends to
        ' measure, so 0 is returned; extra edges beyond two are accepted but ignored.
        If colPlyEdges Is Nothing OrElse colPlyEdges.Count = 0 OrElse colPlyEdges.Count = 1 Then
            Return 0
        End If

        '外墙保温的长宽
        Dim pBegPoint As New CadLib.PointDouble
        Dim pEndPoint As New CadLib.PointDouble
        ' The component center line supplies pBegPoint and pEndPoint, the reference points for the
        ' two ends. Without it no end can be tested, and the method returns 0.
        Dim pComLineGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curEle)
        If pComLineGraphy Is Nothing Then Return 0

        ' GetBegEndPoint fills the two PointDouble instances passed in; their order fixes which
        ' end is treated as the begin end for the rest of the method.
        pComLineGraphy.GetBegEndPoint(pBegPoint, pEndPoint)

        ' This element's own outline is used below to test whether a crossing wall's center-line
        ' endpoints lie on it or pass IsVisible against it.
        Dim pBasePlyGraphy As GraphicsBlock = GetWallGraphy(curEle)    '内墙体主墙体
        ' isCross1 and isCross2 become True once the begin or end end is judged fully consumed.
        ' After that, no later wall is tested for that end, and both pole sections skip it too.
        Dim isCross1 As Boolean = False
        Dim isCross2 As Boolean = False
        ' len1 and len2 sum overlap lengths from parallel crossing walls on edge 1 and edge 2.
        ' They are deducted only after the loop, and only for an end that stayed unconsumed.
        Dim len1 As Double = 0
        Dim len2 As Double = 0
        ' Per-end share, exactly half because allPlyLen is twice an Integer; for example, 240
        ' gives 120 for each end. A share of zero disables every wall test for that end.
        Dim param1 As Integer = allPlyLen / 2
        Dim cutPly As Integer = param1
        ' Created only when the caller passed Nothing. An existing collection is appended to, so
        ' records already in it are kept.
        If colCrossWallParam Is Nothing Then colCrossWallParam = New Collection
        If (colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0) Then
            ' These variables live outside the loop and are overwritten per element. An element
            ' that is neither a FamilyInstance nor a Wall is tested with the heights left by the
            ' previous element, or 0 for the first.
            Dim upHeight1 As Double = 0
            Dim downHeight1 As Double = 0
            Dim pComLineGraphy1 As GraphicsBlock = Nothing
            Dim pGraphy1 As GraphicsBlock = Nothing
            Dim pNewPoint1 As New CadLib.PointDouble
            Dim pNewPoint2 As New CadLib.PointDouble
            Dim pEle1 As Element
            ' Each crossing element goes through the same chain: height range, range test, center
            ' line, outline, begin-end test, then end-end test. Deductions accumulate across
            ' elements, so order matters. The first element that consumes an end fixes it, and
            ' later elements are not tested against that end.
            For Each pEle1 In colCrossTwall
                If TypeOf pEle1 Is FamilyInstance Then
                    GetPoleAbsoluteUDHeight(m_doc, pEle1, upHeight1, downHeight1)
                ElseIf TypeOf pEle1 Is Wall Then
                    GetWallAbsoluteUDHeight(m_doc, pEle1, upHeight1, downHeight1)
                End If

                '对象层相交
                Dim res1 As Integer = 0
                ' Only an element whose height range IsCross reports as crossing this element's
                ' range (the members upheight and downHeight) is examined further.
                If IsCross(upheight, downHeight, upHeight1, downHeight1, res1) Then
                    '得到相交保温对象的中线
                    pComLineGraphy1 = GetComponentLineGraphy(m_doc, m_app, pEle1)
                    ' An element without a center line here, or without a wall outline just below,
                    ' is passed over with no deduction and is not registered in col3DCheckId.
                    If pComLineGraphy1 IsNot Nothing Then
                        '提取墙体
                        pGraphy1 = GetWallGraphy(pEle1)
                        If pGraphy1 IsNot Nothing Then
                            '对象层相交
                            '获取边的两个端点
                            pComLineGraphy1.GetBegEndPoint(pNewPoint1, pNewPoint2)
                            ' Begin end, tested with pBegPoint and edge 1. A parallel crossing
                            ' wall never consumes the end; its overlap with edge 1 is measured and
                            ' recorded instead. A non-parallel wall consumes it in two cases: its
                            ' center line starts or ends exactly at pBegPoint, or the IsVisible,
                            ' IsOnObjPath, overlay and IsBigger tests below judge the two bodies
                            ' as meeting.
                            If isCross1 = False AndAlso param1 <> 0 Then
                                If GraphicsMathLib.ComponentMath.IsParallel(pBegPoint, pEndPoint, pNewPoint1, pNewPoint2) = True Then
                                    Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                                    ' GetOverObj1Graphy fills colAreaGraphy1 with the overlay
                                    ' result of edge 1 against the crossing outline and leaves it
                                    ' Nothing when there is nothing to return.
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CType(colPlyEdges.Item(1), GraphicsBlock), pGraphy1, colAreaGraphy1)

                                    If colAreaGraphy1 IsNot Nothing Then
                                        For Each pGraphy As GraphicsBlock In colAreaGraphy1
                                            ' len1 is only applied after the loop. Overlaps
                                            ' recorded here before a later element consumes the
                                            ' begin end stay in colCrossWallParam, but are then
                                            ' never deducted.
                                            len1 += pGraphy.CalcLen
                                            Dim pClass As New LevelLineGraphy
                                            ' Each LevelLineGraphy pairs one overlap piece with
                                            ' the crossing element and its height range, so later
                                            ' readers of colCrossWallParam know which element and
                                            ' level range it came from.
                                            pClass.lineGraphy = pGraphy
                                            pClass.upheight = upHeight1
                                            pClass.downheight = downHeight1
                                            pClass.elem = pEle1
                                            colCrossWallParam.Add(pClass)
                                        Next
                                        ' Adding an existing key to a VB Collection throws, so the
                                        ' id string is checked as key first; the integer id itself
                                        ' is stored as the item.
                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Else
                                    '不平行
                                    '外墙保温构件的长宽的端点落在相交墙体构件的中线上
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(pBegPoint, pNewPoint1) = True OrElse GraphicsMathLib.ComponentMath.IsSamePoint(pBegPoint, pNewPoint2) = True Then
                                        ' Worked example: allPlyLen 240 with edge 1 measuring 120
                                        ' leaves 120 for the end end and the pole sections.
                                        isCross1 = True
                                        allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        '外墙保温构件的长宽的端点与相交的墙体构件处于非相交状态
                                        If GraphicsMathLib.LayerObjectClass.IsVisible(pGraphy1, pBegPoint) = True Then
                                            '不位于墙体上
                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pBegPoint) = False Then
                                                ' pBegPoint passes IsVisible against the crossing
                                                ' outline but is not on its path. The begin end
                                                ' counts as consumed outright, without consulting
                                                ' IsBigger.
                                                isCross1 = True
                                                allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                End If
                                            Else
                                                '相交墙体构件的叶面（或底面）上包含外墙保温构件长宽对应的直线，
                                                '并且外墙保温构件长宽直线的端点位于相交墙体构件叶面(或底面的)边线上
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pBegPoint) Then

                                                    ' pBegPoint is on the crossing outline's path. If
                                                    ' either crossing center-line endpoint also lies on
                                                    ' this element's outline path, IsBigger alone
                                                    ' decides the outcome.
                                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) Then
                                                        ' A False result leaves the begin end open, so a
                                                        ' later crossing element may still consume it.
                                                        If IsBigger(curEle, pEle1, False) Then
                                                            isCross1 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen

                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    Else
                                                        ' Otherwise the member CurGraphy is overlaid with
                                                        ' the crossing outline, and a Nothing result deducts
                                                        ' edge 1 straight away.
                                                        Dim pGraphy2 As GraphicsBlock()
                                                        pGraphy2 = Nothing
                                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pGraphy1, pGraphy2)
                                                        If pGraphy2 Is Nothing Then
                                                            isCross1 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            ' An overlay result exists. If either crossing
                                                            ' center-line endpoint passes IsVisible against this
                                                            ' element's outline while neither lies on its path,
                                                            ' the element is dropped.
                                                            If GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint1) = True OrElse GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint2) = True Then
                                                                ' Continue For leaves this crossing element
                                                                ' altogether, so its end-end test and the allPlyLen
                                                                ' check below are not run for it.
                                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) = False AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) = False Then
                                                                    Continue For
                                                                End If
                                                            End If
                                                            ' In every other case, IsBigger decides whether edge
                                                            ' 1 is deducted.
                                                            If IsBigger(curEle, pEle1, False) Then
                                                                isCross1 = True
                                                                allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' pBegPoint does not pass IsVisible. Only when it
                                            ' still lies on the crossing outline's path does the
                                            ' same path, overlay and IsBigger sequence apply;
                                            ' otherwise this element leaves the begin end
                                            ' untouched.
                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pBegPoint) = True Then
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) Then
                                                    If IsBigger(curEle, pEle1, False) Then
                                                        isCross1 = True
                                                        allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen

                                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    Dim pGraphy4 As GraphicsBlock()
                                                    pGraphy4 = Nothing
                                                    ' Same CurGraphy overlay fallback as in the
                                                    ' IsVisible branch; a Nothing result consumes the
                                                    ' begin end immediately.
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pGraphy1, pGraphy4)
                                                    If pGraphy4 Is Nothing Then
                                                        isCross1 = True
                                                        allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                        End If
                                                    Else
                                                        ' As above, Continue For here also skips the end-end
                                                        ' test for this element.
                                                        If GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint1) = True OrElse GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint2) = True Then
                                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) = False AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) = False Then
                                                                Continue For
                                                            End If
                                                        End If
                                                        If IsBigger(curEle, pEle1, False) Then
                                                            isCross1 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(1), GraphicsBlock).CalcLen
                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' End end, mirroring the begin-end logic with pEndPoint, edge 2,
                            ' isCross2, cutPly and len2. Both blocks run for the same element, so
                            ' one crossing wall can consume both ends. A single parallel wall can
                            ' likewise add overlap to both len1 and len2.
                            If isCross2 = False AndAlso cutPly <> 0 Then
                                If GraphicsMathLib.ComponentMath.IsParallel(pBegPoint, pEndPoint, pNewPoint1, pNewPoint2) = True Then
                                    Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                                    ' Overlap of edge 2 with the crossing outline feeds len2 and
                                    ' colCrossWallParam.
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CType(colPlyEdges.Item(2), GraphicsBlock), pGraphy1, colAreaGraphy1)
                                    If colAreaGraphy1 IsNot Nothing Then
                                        For Each pGraphy As GraphicsBlock In colAreaGraphy1
                                            len2 += pGraphy.CalcLen
                                            Dim pClass As New LevelLineGraphy
                                            pClass.lineGraphy = pGraphy
                                            pClass.upheight = upHeight1
                                            pClass.downheight = downHeight1
                                            pClass.elem = pEle1
                                            colCrossWallParam.Add(pClass)
                                            ' Here registration sits inside the piece loop, and
                                            ' the key check keeps it to one entry per element.
                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                            End If
                                        Next
                                    End If
                                Else
                                    '不平行
                                    '外墙保温构件的长宽的端点落在相交墙体构件的中线上
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(pEndPoint, pNewPoint1) = True OrElse GraphicsMathLib.ComponentMath.IsSamePoint(pEndPoint, pNewPoint2) = True Then
                                        ' A crossing center line that starts or ends exactly at
                                        ' pEndPoint consumes the end end, and edge 2's length is
                                        ' deducted.
                                        isCross2 = True
                                        allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        '外墙保温构件的长宽的端点与相交的墙体构件处于非相交状态
                                        If GraphicsMathLib.LayerObjectClass.IsVisible(pGraphy1, pEndPoint) = True Then
                                            '不位于墙体上
                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pEndPoint) = False Then
                                                ' pEndPoint passes IsVisible but is not on the
                                                ' crossing outline's path, so edge 2 is deducted
                                                ' without an IsBigger check.
                                                isCross2 = True
                                                allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                End If
                                            Else
                                                '相交墙体构件的叶面（或底面）上包含外墙保温构件长宽对应的直线，
                                                '并且外墙保温构件长宽直线的端点位于相交墙体构件叶面(或底面的)边线上
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pEndPoint) Then
                                                    ' Both bodies meet on their paths; IsBigger alone
                                                    ' decides whether edge 2 is deducted.
                                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) Then
                                                        If IsBigger(curEle, pEle1, False) Then
                                                            isCross2 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    Else
                                                        Dim pGraphy3 As GraphicsBlock()
                                                        pGraphy3 = Nothing
                                                        ' CurGraphy overlay fallback for the end end; no
                                                        ' overlay result deducts edge 2.
                                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pGraphy1, pGraphy3)
                                                        If pGraphy3 Is Nothing Then
                                                            isCross2 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        Else
                                                            ' Dropping the element here skips only the allPlyLen
                                                            ' check below, because the begin-end block has
                                                            ' already run; any begin-end deduction it made
                                                            ' stays.
                                                            If GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint1) = True OrElse GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint2) = True Then
                                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) = False AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) = False Then
                                                                    Continue For
                                                                End If
                                                            End If
                                                            If IsBigger(curEle, pEle1, False) Then
                                                                isCross2 = True
                                                                allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' pEndPoint does not pass IsVisible, so only the
                                            ' on-path case can consume the end end.
                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pGraphy1, pEndPoint) = True Then
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) Then
                                                    If IsBigger(curEle, pEle1, False) Then
                                                        isCross2 = True
                                                        allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen

                                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    Dim pGraphy5 As GraphicsBlock()
                                                    pGraphy5 = Nothing
                                                    ' Same CurGraphy overlay fallback; a Nothing result
                                                    ' consumes the end end at once.
                                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, pGraphy1, pGraphy5)
                                                    If pGraphy5 Is Nothing Then
                                                        isCross2 = True
                                                        allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                        If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                        End If
                                                    Else
                                                        ' Continue For here only skips the allPlyLen check
                                                        ' for this element.
                                                        If GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint1) = True OrElse GraphicsMathLib.LayerObjectClass.IsVisible(pBasePlyGraphy, pNewPoint2) = True Then
                                                            If GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint1) = False AndAlso GraphicsMathLib.OverlayClass.IsOnObjPath(pBasePlyGraphy, pNewPoint2) = False Then
                                                                Continue For
                                                            End If
                                                        End If
                                                        If IsBigger(curEle, pEle1, False) Then
                                                            isCross2 = True
                                                            allPlyLen -= CType(colPlyEdges.Item(2), GraphicsBlock).CalcLen
                                                            If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' The two shares are used up, for example 240 minus two end edges of
                            ' 120 each. No further element can raise the value, so 0 is returned.
                            ' colDTLine is still empty at this point, while colCrossWallParam and
                            ' col3DCheckId keep what was added.
                            If allPlyLen <= 0 Then
                                Return 0
                            End If
                        End If
                    End If
                End If
            Next pEle1

            ' A begin end not consumed by any wall keeps its share minus the parallel overlap.
            ' Worked example: share 120 with len1 120 gives param1 0, so no DT line is needed.
            ' With len1 45, param1 becomes 75, allPlyLen drops by 45 and an edge is added. The
            ' Double len1 is rounded back to Integer after subtraction.
            If isCross1 = False Then
                param1 -= len1
                allPlyLen -= len1
                ' A negative remainder also passes this test; for example, share 120 with overlap
                ' 150 gives -30, which still adds a DT line.
                If param1 <> 0 Then
                    '如果相交，变长
                    Dim pPoint1 As New CadLib.PointDouble
                    Dim pPoint2 As New CadLib.PointDouble
                    ' The edge is chosen by position rather than index: edge 1 if pBegPoint lies
                    ' on its segment, otherwise edge 2.
                    Call CType(colPlyEdges.Item(1), GraphicsBlock).GetBegEndPoint(pPoint1, pPoint2)
                    '最长边是否相交
                    If GraphicsMathLib.ComponentMath.IsOnSect(pBegPoint, pPoint1, pPoint2) = True Then
                        colDTLine.Add(colPlyEdges.Item(1))
                    Else
                        colDTLine.Add(colPlyEdges.Item(2))
                    End If
                End If
            End If

            ' Same bookkeeping for the end end with cutPly and len2; the whole length is again
            ' reduced by the parallel overlap.
            If isCross2 = False Then
                cutPly -= len2
                allPlyLen -= len2
                If isCross2 = False Then
                    If cutPly <> 0 Then
                        '如果相交，变长
                        Dim pPoint1 As New CadLib.PointDouble
                        Dim pPoint2 As New CadLib.PointDouble
                        ' Here pEndPoint on edge 2 selects edge 2, otherwise edge 1 is taken,
                        ' mirroring the begin-end choice.
                        Call CType(colPlyEdges.Item(2), GraphicsBlock).GetBegEndPoint(pPoint1, pPoint2)
                        '最长边是否相交
                        If GraphicsMathLib.ComponentMath.IsOnSect(pEndPoint, pPoint1, pPoint2) = True Then
                            colDTLine.Add(colPlyEdges.Item(2))
                        Else
                            colDTLine.Add(colPlyEdges.Item(1))
                        End If
                    End If
                End If
            End If
        End If

        ' Crossing poles whose height range meets this element's range are overlaid on the end
        ' edges still open. Unlike walls, a pole never sets isCross1 or isCross2, so several poles
        ' can each deduct from the same end. Their overlaps are subtracted immediately and stored
        ' as OverObjClass records.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            Dim poleUpHeight As Integer = 0
            Dim poleDownHeight As Integer = 0
            Dim pEle1 As Element
            For Each pEle1 In colCrossPole
                If TypeOf pEle1 Is FamilyInstance Then
                    GetPoleAbsoluteUDHeight(m_doc, pEle1, poleUpHeight, poleDownHeight)
                ElseIf TypeOf pEle1 Is Wall Then
                    GetWallAbsoluteUDHeight(m_doc, pEle1, poleUpHeight, poleDownHeight)
                End If

                Dim res1 As Integer = 0
                ' Uses the same member height range as the wall loop, against the pole's Integer
                ' heights.
                If IsCross(Me.upheight, Me.downHeight, poleUpHeight, poleDownHeight, res1) = True Then
                    ' Skipped when a crossing wall already consumed the begin end, since that
                    ' share is gone.
                    If isCross1 = False Then
                        Dim pEdge1 As GraphicsBlock = colPlyEdges.Item(1)
                        Dim pEdge2 As GraphicsBlock = colPlyEdges.Item(2)
                        Dim pPoint1 As New CadLib.PointDouble
                        Dim pPoint2 As New CadLib.PointDouble
                        Dim pPoint3 As New CadLib.PointDouble
                        Dim pPoint4 As New CadLib.PointDouble
                        ' Both edges' endpoints are read because the pole test locates pBegPoint's
                        ' edge with IsOnSect instead of assuming Item(1).
                        pEdge1.GetBegEndPoint(pPoint1, pPoint2)
                        pEdge2.GetBegEndPoint(pPoint3, pPoint4)

                        Dim pAreaGraphy As GraphicsBlock = Nothing
                        ' A pole whose area outline cannot be obtained is skipped entirely, which
                        ' also bypasses its end-end check.
                        If GetComponentAreaGraphy(m_doc, m_app, pEle1, pAreaGraphy) = False OrElse pAreaGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                        ' If pBegPoint lies on neither edge segment, this pole deducts nothing at
                        ' the begin end.
                        If GraphicsMathLib.ComponentMath.IsOnSect(pBegPoint, pPoint1, pPoint2) = True Then
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge1, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    ' Each overlap piece becomes a record carrying the pole's
                                    ' heights and element id; every record made in this method
                                    ' gets priority 1.
                                    Dim pClass As New CptLib.OverObjClass
                                    pClass.obj = pGraphy
                                    pClass.upHeight = poleUpHeight
                                    pClass.downHeight = poleDownHeight
                                    pClass.id = pEle1.Id.IntegerValue
                                    pClass.priority = 1
                                    colAreaGraphy.Add(pClass)
                                Next
                                ' Lengths are deducted in a second pass over the same pieces; for
                                ' example, pieces of 30 and 20 take 50 off allPlyLen, rounded to
                                ' Integer after each subtraction.
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                ' Same duplicate-key guard as in the wall loop.
                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(pBegPoint, pPoint3, pPoint4) = True Then
                            ' Reached only when pBegPoint is not on edge 1, so a pole is overlaid
                            ' on at most one edge per end.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge2, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass As New CptLib.OverObjClass
                                    pClass.obj = pGraphy
                                    pClass.upHeight = poleUpHeight
                                    pClass.downHeight = poleDownHeight
                                    pClass.id = pEle1.Id.IntegerValue
                                    pClass.priority = 1
                                    colAreaGraphy.Add(pClass)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                    '这条边是否相交
                    If isCross2 = False Then
                        ' End-end counterpart using pEndPoint. It is skipped when a wall consumed
                        ' that end, and it runs even after the begin-end block deducted for the
                        ' same pole.
                        Dim pEdge1 As GraphicsBlock = colPlyEdges.Item(1)
                        Dim pEdge2 As GraphicsBlock = colPlyEdges.Item(2)
                        Dim pPoint1 As New CadLib.PointDouble
                        Dim pPoint2 As New CadLib.PointDouble
                        Dim pPoint3 As New CadLib.PointDouble
                        Dim pPoint4 As New CadLib.PointDouble
                        pEdge1.GetBegEndPoint(pPoint1, pPoint2)
                        pEdge2.GetBegEndPoint(pPoint3, pPoint4)

                        Dim pAreaGraphy As GraphicsBlock = Nothing
                        ' The pole's area outline is fetched again here; if this fetch fails, only
                        ' the end-end part of this pole is lost.
                        If GetComponentAreaGraphy(m_doc, m_app, pEle1, pAreaGraphy) = False OrElse pAreaGraphy Is Nothing Then
                            Continue For
                        End If

                        Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                        ' pEndPoint on edge 1 overlays edge 1; only when it is not there is edge 2
                        ' tried.
                        If GraphicsMathLib.ComponentMath.IsOnSect(pEndPoint, pPoint1, pPoint2) = True Then
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge1, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass As New CptLib.OverObjClass
                                    pClass.obj = pGraphy
                                    pClass.upHeight = poleUpHeight
                                    pClass.downHeight = poleDownHeight
                                    pClass.id = pEle1.Id.IntegerValue
                                    pClass.priority = 1
                                    colAreaGraphy.Add(pClass)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                End If
                            End If
                        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(pEndPoint, pPoint3, pPoint4) = True Then
                            ' The edge 2 overlay is added and deducted exactly like the edge 1
                            ' case.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge2, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass As New CptLib.OverObjClass
                                    pClass.obj = pGraphy
                                    pClass.upHeight = poleUpHeight
                                    pClass.downHeight = poleDownHeight
                                    pClass.id = pEle1.Id.IntegerValue
                                    pClass.priority = 1
                                    colAreaGraphy.Add(pClass)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                If Not col3DCheckId.Contains(pEle1.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(pEle1.Id.IntegerValue, pEle1.Id.IntegerValue.ToString)
                                End If
                            End If
                        End If
                    End If
                End If
            Next pEle1
        End If
        '过入户门时的漏口高度
        If colCrossRFQPole IsNot Nothing AndAlso colCrossRFQPole.Count > 0 Then
            ' Each PoleInfo supplies its own heights, area outline and id, so no element lookup or
            ' GetComponentAreaGraphy call is needed; otherwise the steps match the crossing-pole
            ' loop.
            For Each pClass In colCrossRFQPole
                ' CInt rounds half to even, so for example 2500.5 becomes 2500 and 2501.5 becomes
                ' 2502.
                Dim rfqUpHeight As Integer = CInt(pClass.upHeight)
                Dim rfqDownHeight As Integer = CInt(pClass.downHeight)

                '两层是否相交
                Dim res1 As Integer = 0
                ' Same range test as for walls and poles, using the rounded PoleInfo heights.
                If IsCross(Me.upheight, Me.downHeight, rfqUpHeight, rfqDownHeight, res1) = True Then
                    ' As with poles, a begin end consumed by a crossing wall is skipped.
                    If isCross1 = False Then
                        Dim pEdge1 As GraphicsBlock = colPlyEdges.Item(1)
                        Dim pEdge2 As GraphicsBlock = colPlyEdges.Item(2)
                        Dim pPoint1 As New CadLib.PointDouble
                        Dim pPoint2 As New CadLib.PointDouble
                        Dim pPoint3 As New CadLib.PointDouble
                        Dim pPoint4 As New CadLib.PointDouble
                        pEdge1.GetBegEndPoint(pPoint1, pPoint2)
                        pEdge2.GetBegEndPoint(pPoint3, pPoint4)

                        Dim pAreaGraphy As GraphicsBlock = pClass.areaObj
                        ' An entry without an area outline is skipped, including its end-end
                        ' check.
                        If pAreaGraphy Is Nothing Then Continue For

                        Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                        If GraphicsMathLib.ComponentMath.IsOnSect(pBegPoint, pPoint1, pPoint2) = True Then
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge1, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass1 As New CptLib.OverObjClass
                                    pClass1.obj = pGraphy
                                    pClass1.upHeight = rfqUpHeight
                                    pClass1.downHeight = rfqDownHeight
                                    ' Records and col3DCheckId keys use the PoleInfo id rather
                                    ' than an element id.
                                    pClass1.id = pClass.id
                                    pClass1.priority = 1
                                    colAreaGraphy.Add(pClass1)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                ' Same duplicate-key guard, keyed by the PoleInfo id string.
                                If Not col3DCheckId.Contains(pClass.id.ToString) Then
                                    col3DCheckId.Add(pClass.id, pClass.id.ToString)
                                End If
                            End If
                        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(pBegPoint, pPoint3, pPoint4) = True Then
                            ' Reached only when pBegPoint is not on edge 1.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge2, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass1 As New CptLib.OverObjClass
                                    pClass1.obj = pGraphy
                                    pClass1.upHeight = rfqUpHeight
                                    pClass1.downHeight = rfqDownHeight
                                    pClass1.id = pClass.id
                                    pClass1.priority = 1
                                    colAreaGraphy.Add(pClass1)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                If Not col3DCheckId.Contains(pClass.id.ToString) Then
                                    col3DCheckId.Add(pClass.id, pClass.id.ToString)
                                End If
                            End If
                        End If
                    End If
                    '这条边是否相交
                    If isCross2 = False Then
                        ' End-end counterpart using pEndPoint, skipped when a wall consumed that
                        ' end.
                        Dim pEdge1 As GraphicsBlock = colPlyEdges.Item(1)
                        Dim pEdge2 As GraphicsBlock = colPlyEdges.Item(2)
                        Dim pPoint1 As New CadLib.PointDouble
                        Dim pPoint2 As New CadLib.PointDouble
                        Dim pPoint3 As New CadLib.PointDouble
                        Dim pPoint4 As New CadLib.PointDouble
                        pEdge1.GetBegEndPoint(pPoint1, pPoint2)
                        pEdge2.GetBegEndPoint(pPoint3, pPoint4)

                        Dim pAreaGraphy As GraphicsBlock = pClass.areaObj
                        If pAreaGraphy Is Nothing Then Continue For

                        Dim colAreaGraphy1 As GraphicsBlock() = Nothing
                        ' pEndPoint on edge 1 overlays edge 1, otherwise edge 2 is tried below.
                        If GraphicsMathLib.ComponentMath.IsOnSect(pEndPoint, pPoint1, pPoint2) = True Then
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge1, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass1 As New CptLib.OverObjClass
                                    pClass1.obj = pGraphy
                                    pClass1.upHeight = rfqUpHeight
                                    pClass1.downHeight = rfqDownHeight
                                    pClass1.id = pClass.id
                                    pClass1.priority = 1
                                    colAreaGraphy.Add(pClass1)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next


                                If Not col3DCheckId.Contains(pClass.id.ToString) Then
                                    col3DCheckId.Add(pClass.id, pClass.id.ToString)
                                End If
                            End If
                        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(pEndPoint, pPoint3, pPoint4) = True Then
                            ' Edge 2 overlay for the end end, recorded and deducted like the
                            ' others.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pEdge2, pAreaGraphy, colAreaGraphy1)
                            If colAreaGraphy1 IsNot Nothing Then
                                For Each pGraphy In colAreaGraphy1
                                    Dim pClass1 As New CptLib.OverObjClass
                                    pClass1.obj = pGraphy
                                    pClass1.upHeight = rfqUpHeight
                                    pClass1.downHeight = rfqDownHeight
                                    pClass1.id = pClass.id
                                    pClass1.priority = 1
                                    colAreaGraphy.Add(pClass1)
                                Next
                                For Each pGraphy In colAreaGraphy1
                                    allPlyLen -= pGraphy.CalcLen()
                                Next

                                If Not col3DCheckId.Contains(pClass.id.ToString) Then
                                    col3DCheckId.Add(pClass.id, pClass.id.ToString)
                                End If
                            End If
                        End If
                    End If
                End If
            Next pClass
        End If

        ' Pole and PoleInfo deductions are not checked against zero as they happen, so the total
        ' can go negative. It is floored here; for example, 40 minus an overlap of 55 returns 0.
        If allPlyLen < 0 Then
            allPlyLen = 0
        End If

        ' Result: the two shares minus consumed end edges, parallel-wall overlaps of open ends and
        ' all pole and PoleInfo overlaps.
        Return allPlyLen
    End Function
End Class
