' Orders a chain of grider pieces so their paragraph curves run one after another, and finds where
' bar lines meet supports. GetSorderOrderSpans drives the ordering: it turns each top-level
' NewGriderInfo into an OrderSpan through the recursive GetChangeOrderGriderInfo, which also fills
' the shared listGp with one CalGrider per element Id. It then flips paragraphs by
' GetSorderOrderArcSpans, by neighbour distances, or, for a single grider, by its end supports.
' The GetXJCurve overloads choose among the center, upper and lower curves by testing them against
' a support's solid, with Cylinder as a fallback point finder. TrimExtendGriderParagraph joins a
' new paragraph to the last one in a span.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarFunc.DB
Imports CadLib.CadGeometry
Imports CadLib.CreatGraphy

Imports RevitGeometryLib
Imports CadLib
Imports RevitGeometryLib.GeometryGraphy

Imports RebarEngine.Calculate
Imports RebarEngine.PubModule
Imports CadLib.XLine


Imports CXSolidClass
Imports FormArchGeometry
Imports RevitCXConversionLib

Imports System.Math
Imports MiscFunction.TopoPath
Imports CxGeometryLib.Calculation
Imports RevitLib.LevelClass
Imports Func.YMargin
Imports RevitLib
Imports GraphicsMathLib.SameGraphyClass

Partial Public Class RebarGriderClass
    ''' <summary>
    ''' Holds a current point and index, a second point and index named minPt and minIndex, and an
    ''' IsUser flag; it has no behaviour of its own.
    ''' </summary>
    Public Class GraphyPoint
        Public curindex As Integer
        Public curpt As PointDouble
        Public minPt As PointDouble
        Public minIndex As Integer
        Public IsUser As Boolean
    End Class

    ''' <summary>
    ''' 求扩展信息
    ''' </summary>
    ''' <param name="Pt"></param>
    ''' <param name="Sup"></param>
    ''' <param name="CenterCurve"></param>
    ''' <param name="upCurve"></param>
    ''' <param name="DownCurve"></param>
    ''' <remarks></remarks>
    Private Shared Sub GetXJCurve(ByRef Pt As CxXYZ, ByVal IsStart As Boolean, ByVal Sup As Support, ByVal pGp As CalGrider,
    ByVal CenterCurve As CxCurve, ByVal upCurve As CxCurve, ByVal DownCurve As CxCurve)

        ' The center curve is tested first, then the upper, then the lower; the first that meets
        ' the support solid gives Pt as its inner crossing point for the chosen end.
        Dim IntersectSolid As CxSolid = Sup.CalElm.CalSolid.Solid

        If IntersectSolid.Intersect(CenterCurve, False).Count > 0 Then
            Pt = Sup.GetCrossInnerPt(CenterCurve, IsStart)
        ElseIf IntersectSolid.Intersect(upCurve, False).Count > 0 Then
            Pt = Sup.GetCrossInnerPt(upCurve, IsStart)
        ElseIf IntersectSolid.Intersect(DownCurve, False).Count > 0 Then
            Pt = Sup.GetCrossInnerPt(DownCurve, IsStart)
        Else

            '标高线标高之上的圆柱
            If GetJMType(Sup.CalElm.GetBottomGraph) = "圆柱" Then
                ' When none of the three curves meets the solid and the support's bottom section
                ' type is "圆柱", the point comes from Cylinder. It is pulled back to the upper
                ' curve's point at parameter 0 (start) or 1 (end) if it lies off that curve. Any
                ' other support still uses the upper curve's crossing point.
                Call Cylinder(Pt, IsStart, Sup, pGp)
                If IsStart Then
                    If upCurve.IsOnCurve(Pt, True) = False Then
                        Pt = upCurve.Evaluate(0)
                    End If
                Else
                    If upCurve.IsOnCurve(Pt, True) = False Then
                        Pt = upCurve.Evaluate(1)
                    End If
                End If

            Else
                Pt = Sup.GetCrossInnerPt(upCurve, IsStart)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the same priority as the point overload but passes True to Intersect, returns the curve
    ''' itself, and falls back to the center curve when none meets the solid.
    ''' </summary>
    Private Shared Sub GetXJCurve(ByRef curve As CxCurve, ByVal Sup As Support,
    ByVal CenterCurve As CxCurve, ByVal upCurve As CxCurve, ByVal DownCurve As CxCurve)

        Dim IntersectSolid As CxSolid = Sup.CalElm.CalSolid.Solid

        If IntersectSolid.Intersect(CenterCurve, True).Count > 0 Then
            curve = CenterCurve
        ElseIf IntersectSolid.Intersect(upCurve, True).Count > 0 Then
            curve = upCurve
        ElseIf IntersectSolid.Intersect(DownCurve, True).Count > 0 Then
            curve = DownCurve
        Else
            curve = CenterCurve
        End If

    End Sub



    ''' <summary>
    ''' 锚固到圆柱上
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub Cylinder(ByRef Pt As CxXYZ, ByVal IsStart As Boolean, ByVal Sup As Support, ByVal pGp As CalGrider)
        ' MiddlePt is the midpoint of the support top face's first two vertices, and Dis is half
        ' their spacing. The loop then keeps the nearest projection of MiddlePt onto the grider's
        ' top-face loop curves as CenterPt, at distance TempDis.
        Dim UpFce As CxFace = Sup.CalElm.CalSolid.UpFace
        Dim MiddlePt As CxXYZ = (UpFce.Xyzs(0) + UpFce.Xyzs(1)) / 2
        Dim CenterPt As CxXYZ = Nothing
        Dim Dis As Double = MiddlePt.CalcDistance(UpFce.Xyzs(0))
        Dim TempDis As Double = -1
        For Each pCurve As CxCurve In pGp.CalSolid.UpFace.LoopList
            Dim ProjectPt As CxXYZ = pCurve.GetProjectPt(MiddlePt)
            Dim CenterPt2MiddlePt As Double = MiddlePt.CalcDistance(ProjectPt)

            ' TempDis = -1 marks "no candidate yet", so the first curve is always accepted; on
            ' equal distances the earlier curve stays.
            If CenterPt2MiddlePt < TempDis Or TempDis = -1 Then
                TempDis = CenterPt2MiddlePt
                CenterPt = pCurve.GetProjectPt(MiddlePt)
            End If
        Next
        ' HalfLen is the remaining leg of a right triangle with hypotenuse Dis and leg TempDis;
        ' for example, Dis 300 and TempDis 180 give 240.
        Dim HalfLen As Double = Sqrt(Pow(Dis, 2) - Pow(TempDis, 2))

        Dim VectorM2C As CxXYZ
        Dim TempVectorA As CxXYZ
        ' The branches differ only in the sign of VectorM2C, so start and end points sit HalfLen
        ' on opposite sides of CenterPt, along the same horizontal direction perpendicular to it.
        If IsStart Then
            VectorM2C = CenterPt - MiddlePt
            TempVectorA = VectorM2C.CrossProduct(CxXYZ.BasisZ)
            Pt = CenterPt.GetExtendXyz(TempVectorA, HalfLen)
        Else
            VectorM2C = MiddlePt - CenterPt
            TempVectorA = VectorM2C.CrossProduct(CxXYZ.BasisZ)
            Pt = CenterPt.GetExtendXyz(TempVectorA, HalfLen)
        End If

    End Sub


    Private Shared Sub TrimExtendGriderParagraph(ByRef pGriderSpan As GriderSpan, ByRef pGp As GriderParagraph)
        ' Nothing happens for an empty span or when the two paragraphs start in directions
        ' parallel within 0.025; otherwise both are cut or lengthened to meet.
        If pGriderSpan.Count > 0 Then
            Dim pGp1 As GriderParagraph = pGriderSpan.Item(pGriderSpan.Count - 1)

            Dim Curve1 As CxCurve = pGp1.GetCenterCurve
            Dim VectorB As CxXYZ = Curve1.ComputeDerivatives(Curve1.Starxyz)

            Dim Curve2 As CxCurve = pGp.GetCenterCurve
            Dim VectorA As CxXYZ = Curve2.ComputeDerivatives(Curve2.Starxyz)

            If VectorB.IsParallelVector(VectorA, 0.025) = False Then
                ' The plane through the last paragraph's start spans both directions; moving the
                ' new center line onto it places both lines in one plane so they can intersect.
                Dim JiaoPlane As New CxPlane(Curve1.Starxyz, VectorB, VectorA)
                Dim NewPt As CxXYZ = JiaoPlane.GetProjectPt(Curve2.Starxyz)
                Dim OffsetCurve2 As CxCurve = Curve2.Move(Curve2.Starxyz, NewPt)
                Dim PtLst As List(Of CxXYZ) = Curve1.Intersect(OffsetCurve2, False, False)
                If PtLst IsNot Nothing AndAlso PtLst.Count > 0 Then
                    ' The first intersection is projected onto each paragraph curve: the last
                    ' paragraph keeps its start and now ends there, and the new one starts there
                    ' and keeps its end. No intersection leaves both unchanged.
                    Dim PP As CxXYZ = pGp1.Curve.GetProjectPt(PtLst(0))
                    pGp1.TrimExtend(pGp1.Curve.Starxyz, PP)
                    Dim PP1 As CxXYZ = pGp.Curve.GetProjectPt(PtLst(0))
                    pGp.TrimExtend(PP1, pGp.Curve.Endxyz)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' One ordered run of griders with its end supports, either of which may be Nothing; StartGp
    ''' and EndGp index ListSp directly, so they need at least one entry.
    ''' </summary>
    Private Class OrderSpan
        Public LeftSupport As Support
        Public RightSupport As Support
        Public ListSp As New List(Of CalGrider)
        Public ReadOnly Property StartGp As CalGrider
            Get
                Return ListSp(0)
            End Get
        End Property

        Public ReadOnly Property EndGp As CalGrider
            Get
                Return ListSp(ListSp.Count - 1)
            End Get
        End Property
    End Class

    Private Shared Function GetSorderOrderSpans(ByVal reObj As Collection, ByRef listGp As List(Of CalGrider)) As List(Of OrderSpan)
        Dim listOrderSpan As New List(Of OrderSpan)
        ' reObj is a VB Collection, so items are read from 1 to Count; each item is used as a
        ' NewGriderInfo and produces exactly one OrderSpan.
        For n As Integer = 1 To reObj.Count
            Dim pGInfo As NewGriderInfo = reObj.Item(n)
            Dim pOrderGriderInfo As New OrderSpan
            GetChangeOrderGriderInfo(pGInfo, listGp, pOrderGriderInfo)
            listOrderSpan.Add(pOrderGriderInfo)
        Next

        ' With several griders, arc handling runs first. Only when it finds nothing to fix does
        ' the pairwise pass orient each neighbour so that the current end meets the next start.
        If listGp.Count > 1 Then
            '有圆弧需要特殊处理.
            If GetSorderOrderArcSpans(listOrderSpan, listGp) = False Then
                For i As Integer = 0 To listGp.Count - 2
                    Dim Curgp1 As CalGrider = listGp(i)
                    Dim nxtgp1 As CalGrider = listGp(i + 1)

                    Dim d1A As Double = Curgp1.Paragraph.Curve.Endxyz.CalcDistance(nxtgp1.Paragraph.Curve.Starxyz)
                    Dim d1B As Double = Curgp1.Paragraph.Curve.Endxyz.CalcDistance(nxtgp1.Paragraph.Curve.Endxyz)
                    ' The next grider is flipped when its end lies nearer the current end; for
                    ' example, current A→B and next C→B give d1A = |BC| > d1B = 0, so next becomes
                    ' B→C. The current grider is then flipped if next's start is nearer current's
                    ' start than its end.
                    If d1A > d1B Then
                        nxtgp1.Paragraph.Reversed()
                    End If

                    Dim d2A As Double = nxtgp1.Paragraph.Curve.Starxyz.CalcDistance(Curgp1.Paragraph.Curve.Starxyz)
                    Dim d2B As Double = nxtgp1.Paragraph.Curve.Starxyz.CalcDistance(Curgp1.Paragraph.Curve.Endxyz)
                    If d2A < d2B Then
                        Curgp1.Paragraph.Reversed()
                    End If
                Next
            End If
        Else
            ' A single grider is oriented by supports, reading listGp(0) and the outer supports of
            ' the first and last spans, so at least one grider and one span must exist.
            Dim pGp1 As CalGrider = listGp(0)
            Dim pLeftSup As Support = listOrderSpan(0).LeftSupport
            Dim pRightSup As Support = listOrderSpan(listOrderSpan.Count - 1).RightSupport
            ' With only a right support, flip when the start is nearer it, so the curve ends at
            ' the right support.
            If pLeftSup Is Nothing AndAlso pRightSup IsNot Nothing Then
                Dim dmin As Double = pRightSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Starxyz)
                Dim dmax As Double = pRightSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Endxyz)
                If dmin < dmax Then
                    pGp1.Paragraph.Reversed()
                End If
            ElseIf pLeftSup IsNot Nothing AndAlso pRightSup IsNot Nothing Then
                ' Here and in the left-only case below, flip when the start is farther from the
                ' left support than the end, so the curve starts at the left support.
                Dim dmin As Double = pLeftSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Starxyz)
                Dim dmax As Double = pLeftSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Endxyz)
                If dmin > dmax Then
                    pGp1.Paragraph.Reversed()
                End If
            ElseIf pLeftSup IsNot Nothing AndAlso pRightSup Is Nothing Then
                Dim dmin As Double = pLeftSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Starxyz)
                Dim dmax As Double = pLeftSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Endxyz)
                If dmin > dmax Then
                    pGp1.Paragraph.Reversed()
                End If
            ElseIf pLeftSup Is Nothing AndAlso pRightSup Is Nothing Then
                If listOrderSpan.Count > 1 AndAlso listOrderSpan(0).RightSupport IsNot Nothing AndAlso listOrderSpan(listOrderSpan.Count - 1).LeftSupport IsNot Nothing Then
                    pLeftSup = listOrderSpan(0).RightSupport
                    pRightSup = listOrderSpan(listOrderSpan.Count - 1).LeftSupport
                    Dim dmin As Double = pLeftSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Starxyz)
                    Dim dmax As Double = pRightSup.Solid.GetMinDistByXYZ(pGp1.Paragraph.Curve.Starxyz)
                    If dmin > dmax Then
                        pGp1.Paragraph.Reversed()
                    End If
                End If

            End If
        End If

        Return listOrderSpan
    End Function

    ''' <summary>
    ''' Looks for the first span that has at least one support and exactly one grider, and whose
    ''' GetXJParam result has EndS below StartS. That grider is flipped and its Id kept. False means
    ''' none was found, so the caller falls back to the pairwise pass.
    ''' </summary>
    Private Shared Function GetSorderOrderArcSpans(ByVal listOrderSpan As List(Of OrderSpan), ByRef listGp As List(Of CalGrider)) As Boolean
        Dim SplitIndex As Integer = -1
        For Each pOrderSp As OrderSpan In listOrderSpan
            If Not (pOrderSp.LeftSupport Is Nothing AndAlso pOrderSp.RightSupport Is Nothing) Then
                If pOrderSp.ListSp.Count <> 1 Then
                    Continue For
                End If
                Dim StartS As Double
                Dim EndS As Double
                Call GetXJParam(pOrderSp, pOrderSp.ListSp(0), StartS, EndS)
                If EndS < StartS Then
                    pOrderSp.ListSp(0).Paragraph.Reversed()
                    SplitIndex = pOrderSp.ListSp(0).Id
                    Exit For
                End If
            End If
        Next

        If SplitIndex = -1 Then
            Return False
        End If

        ' From the flipped grider's place in listGp, later griders are chained forward, each
        ' flipped if its end is nearer the previous end point. Earlier griders are chained
        ' backward, each flipped if its start is nearer the following start point. The seeds are
        ' the end and start of listGp(i).Curve.Reversed.
        For i As Integer = 0 To listGp.Count - 1
            If listGp(i).Id <> SplitIndex Then
                Continue For
            End If

            Dim Curve As CxCurve = listGp(i).Curve.Reversed
            Dim pt1 As CxXYZ = Curve.Endxyz
            For i1 As Integer = i + 1 To listGp.Count - 1
                Dim grd2 As CalGrider = listGp(i1)
                Dim dd1 As Double = pt1.CalcDistance(grd2.Curve.Starxyz)
                Dim dd2 As Double = pt1.CalcDistance(grd2.Curve.Endxyz)
                If dd1 > dd2 Then
                    grd2.Paragraph.Reversed()
                End If
                pt1 = grd2.Paragraph.Curve.Endxyz
            Next

            Dim pt0 As CxXYZ = Curve.Starxyz

            For j As Integer = i - 1 To 0 Step -1
                Dim grd1 As CalGrider = listGp(j)
                Dim d1 As Double = pt0.CalcDistance(grd1.Curve.Starxyz)
                Dim d2 As Double = pt0.CalcDistance(grd1.Curve.Endxyz)
                If d1 < d2 Then
                    grd1.Paragraph.Reversed()
                End If
                pt0 = grd1.Paragraph.Curve.Starxyz
            Next

            Exit For
        Next
        ' True is returned once a grider was flipped, even if its Id is not found in listGp.
        Return True
    End Function

    Private Shared Sub GetChangeOrderGriderInfo(ByVal pGinfo As NewGriderInfo, ByRef listGp As List(Of CalGrider), ByRef pOrderGriderInfo As OrderSpan)
        ' A grider already in listGp with the same element Id is reused; otherwise a new one is
        ' created and appended, so listGp holds one entry per Id in first-seen order.
        Dim GpId As Integer = pGinfo.Obj.element.Id.IntegerValue
        Dim pCal As CalGrider = Nothing
        For Each pGpCal As CalGrider In listGp
            If pGpCal.Id = GpId Then
                pCal = pGpCal
                Exit For
            End If
        Next
        If pCal Is Nothing Then
            pCal = CalDoc.CreateCalBase(pGinfo.Obj.element.Id.IntegerValue)
            listGp.Add(pCal)
        End If

        ' Side objects become Support instances only when CalDoc returns a CalBase that has a
        ' CalSolid; otherwise that side keeps its previous value.
        pOrderGriderInfo.ListSp.Add(pCal)
        If pGinfo.leftObj IsNot Nothing Then
            Dim pElm As CalBase = CalDoc.CreateCalBase(pGinfo.leftObj.element.Id.IntegerValue)
            If pElm IsNot Nothing Then
                If pElm.CalSolid IsNot Nothing Then
                    Dim pSup As Support = Support.Create(pElm)
                    pOrderGriderInfo.LeftSupport = pSup
                End If
            End If
        End If
        If pGinfo.rightObj IsNot Nothing Then
            Dim pElm As CalBase = CalDoc.CreateCalBase(pGinfo.rightObj.element.Id.IntegerValue)
            If pElm IsNot Nothing Then
                If pElm.CalSolid IsNot Nothing Then
                    Dim pSup As Support = Support.Create(pElm)
                    pOrderGriderInfo.RightSupport = pSup
                End If
            End If
        End If
        ' Nested infos are walked depth-first into the same span, appending their griders after
        ' this one; a nested entry with its own support replaces the span's support on that side.
        If pGinfo.ObjCol.Count > 0 Then
            For Each pDirectGinfo As NewGriderInfo In pGinfo.ObjCol
                GetChangeOrderGriderInfo(pDirectGinfo, listGp, pOrderGriderInfo)
            Next

        End If
    End Sub
End Class
