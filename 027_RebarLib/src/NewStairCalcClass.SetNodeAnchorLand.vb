' Computes the end points of stair-slab longitudinal bars where they anchor into a landing or run
' on along a stair run, plus a point offset by a beam depth less two covers. Each node method
' looks up a length formula by layout style, evaluates it with the bar diameter and rounds it. It
' then walks that length from the anchor point, partly along the bar direction and partly
' horizontally, clipping against the landing solid. GetTheDistRunToFarLand supplies the distance
' to the landing edge for that clipping. Each result is a NodeCalcClass holding one or two points,
' a length label and a fixed span tag; lengths are millimetres, divided by 304.8 to get Revit
' feet.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RebarFunc
Imports Func
Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "根据构件求各个节点"
    ''' <summary>
    ''' 求上梯板起始下侧纵筋下参考端点水平投影点
    ''' </summary>
    ''' <param name="anchorXyz"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="reinInfo"></param>
    ''' <param name="landClass"></param>
    ''' <returns></returns>
    Private Function Set_Node_AnchorLowerLand(anchorXyz As XYZ, lineVert As XYZ,
                                            reinInfo As ReinInfoAnalyClass, landClass As StairLandClass, style As String, isAddHook As Boolean) As NodeCalcClass
        Dim val$ = ""

        ' Layouts 1 and 2 share the StandardLayout1 formula, and some style names carry the
        ' mCalcName prefix while others do not; a style matching no case leaves val empty before
        ' formatting.
        Select Case style
            Case mCalcName & "StandardLayout"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout")
            Case "LayoutSpacerPlate"
                val = GetCalcSetValueByName("LayoutSpacerPlate")
            Case mCalcName & "StandardLayoutDisk"
                val = GetCalcSetValueByName(mCalcName & "StandardLayoutDisk")
            Case "SpacerPlateDisk"
                val = GetCalcSetValueByName("SpacerPlateDisk")
            Case mCalcName & "StandardLayout3"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout3")
            Case "SpacerPlate3"
                val = GetCalcSetValueByName("SpacerPlate3")
            Case mCalcName & "StandardLayout1", mCalcName & "StandardLayout2"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout1")
        End Select

        val = FormatString(val)


        Dim mapdata As New JssMapData("lg", reinInfo.zj, False)
        ' Express is the formula text kept as the label and Value the length in millimetres, which
        ' is rounded next with .NET's default to-even rule, so 152.5 becomes 152.
        Dim rst = GetCalcMGValue(val, reinInfo.zj, reinInfo.lb, mapdata)
        Dim strRebarLen As String = rst.Express
        Dim nodeLen As Double = Math.Round(rst.Value)
        ' A zero or negative length means this bar gets no anchorage node.
        If nodeLen <= 0 Then Return Nothing

        '平梯板的坡度
        Dim landAng# = lineVert.AngleTo(-XYZ.BasisZ)
        Dim landCos# = Math.Cos(landAng)
        Dim isboistride As Boolean = False  '是否是跨梯板
        ' Horizontal part of the bar direction, used for each leg that runs across the landing; it
        ' is not rescaled to unit length here.
        Dim vert As XYZ = New XYZ(lineVert.X, lineVert.Y, 0)

        Dim lasStr$ = ""
        Dim span$ = "D-25"

        Dim pts() As XYZ = Nothing

        ' Only a non-horizontal bar direction is tested against the crossing height; a horizontal
        ' one goes straight to the horizontal branch below.
        If Math.Abs(landAng - Math.PI / 2) >= 0.00001 Then  '不是垂直地面的平梯
            ' Height in feet above which the anchor counts as crossing onto the landing: maxZ less
            ' the slab thickness, the landing height and half a bar diameter, plus the cover
            ' ptbbhc.
            Dim dist As Double = landClass.maxZ - (tbHou + landClass.Height - ptbbhc - reinInfo.zj / 2) / 304.8
            If anchorXyz.Z > dist Then  '跨梯板
                isboistride = True

                ' Sloped length from the anchor down to that height, e.g. a drop of 0.4 ft with
                ' cosine 0.8 gives 0.4 / 0.8 * 304.8 = 152.4, rounded to 152 mm.
                Dim runLen As Double = Math.Round((anchorXyz.Z - dist) / landCos * 304.8)
                If nodeLen <= runLen Then  '完全在起始端，不会跨平梯
                    Dim node As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, lineVert, nodeLen / 304.8)
                    pts = {node}
                    lasStr = strRebarLen

                Else   '跨平梯板
                    Dim node As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, lineVert, runLen / 304.8)
                    Dim arun# = nodeLen - runLen
                    ' The leftover leg is drawn only if longer than 3 bar diameters, or 4.5 with a
                    ' hook; with zj 12 that means over 36 or 54, otherwise the bar stops at node
                    ' and the label is just runLen.
                    If (Not isAddHook AndAlso arun > 3 * reinInfo.zj) OrElse (isAddHook AndAlso arun > 4.5 * reinInfo.zj) Then
                        Dim fxNode As XYZ = Nothing
                        Dim landDist As Double = GetTheDistRunToFarLand(node, vert, landClass.maxMbrLen * 2, landClass.solid, fxNode)
                        ' A zero distance means no landing edge was found and nothing is clipped;
                        ' otherwise the leg stops one cover short of the edge and the label
                        ' becomes the summed number in place of the formula text.
                        If landDist <> 0 AndAlso arun > landDist - ptbbhc Then
                            landDist -= ptbbhc
                            arun = landDist
                            strRebarLen = landDist + runLen
                        End If
                        Dim node2 As XYZ = ThreeDCalcClass.GetExpendPt(node, vert, arun / 304.8)
                        ' The far end comes first, then the point where the bar turns horizontal.
                        pts = {node2, node}
                        lasStr = strRebarLen
                    Else
                        pts = {node}
                        lasStr = runLen
                    End If

                End If
            End If
        End If

        ' Anchor at or below the crossing height, or a horizontal direction: the whole length runs
        ' horizontally from the anchor, clipped to the landing edge less cover, e.g. an edge at
        ' 400 with cover 15 cuts a 500 length to 385.
        If Not isboistride Then
            Dim nodeVert As XYZ = anchorXyz
            Dim exLen# = landClass.maxMbrLen * 2
            Dim fxNode As XYZ = Nothing
            Dim arun As Double = GetTheDistRunToFarLand(nodeVert, vert, exLen, landClass.solid, fxNode)
            If arun <> 0 AndAlso nodeLen > arun - ptbbhc Then
                nodeLen = arun - ptbbhc '减去保护层厚度
                strRebarLen = nodeLen
            End If

            Dim node As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, vert, nodeLen / 304.8)
            pts = {node}
            lasStr = strRebarLen
        End If

        If pts Is Nothing Then Return Nothing
        Dim graphNode As NodeCalcClass = New NodeCalcClass(pts, lasStr, span)
        Return graphNode
    End Function

    ''' <summary>
    ''' 求其实上侧纵筋下参考端点水平投影点
    ''' </summary>
    ''' <param name="anchorXyz"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="reinInfo"></param>
    ''' <param name="landClass"></param>
    ''' <returns></returns>
    Private Function Set_Node_AnchorUpperLand(anchorXyz As XYZ, lineVert As XYZ,
                                       reinInfo As ReinInfoAnalyClass, landClass As StairLandClass, style As String, isAddHook As Boolean) As NodeCalcClass
        Dim val$ = ""

        ' Same lookup pattern as the lower-land node with its own style list; Layouts 1 and 2
        ' share the StandardLayout1 formula, and Step and StepEqual share the Step formula.
        Select Case style
            Case mCalcName & "LayoutSpacerPlate"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlate")
            Case "LayoutSpacerPlateDisk"
                val = GetCalcSetValueByName("LayoutSpacerPlateDisk")
            Case mCalcName & "StandardLayout3"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout3")
            Case "SpacerPlate3"
                val = GetCalcSetValueByName("SpacerPlate3")
            Case mCalcName & "StandardLayoutDup"
                val = GetCalcSetValueByName(mCalcName & "StandardLayoutDup")
            Case mCalcName & "LayoutSpacerPlateWuJ"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlateWuJ")
            Case mCalcName & "StandardLayoutDisk"
                val = GetCalcSetValueByName(mCalcName & "StandardLayoutDisk")
            Case "SpacerPlateDisk"
                val = GetCalcSetValueByName("SpacerPlateDisk")
            Case mCalcName & "StandardLayout2", mCalcName & "StandardLayout1"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout1")
            Case mCalcName & "LayoutSpacerPlateStep", mCalcName & "LayoutSpacerPlateStepEqual"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlateStep")
        End Select

        val = FormatString(val)

        Dim mapdata As New JssMapData("lg", reinInfo.zj, False)
        Dim rst = GetCalcMGValue(val, reinInfo.zj, reinInfo.lb, mapdata)
        Dim strRebarLen As String = rst.Express
        Dim nodeLen As Double = Math.Round(rst.Value)
        If nodeLen <= 0 Then Return Nothing

        ' Height in feet where the bar meets the upper reference at the landing end: maxZ less the
        ' slab thickness, the cover and one bar diameter.
        Dim ldzHouYxOfG1 As Double = landClass.maxZ - (tbHou + ptbbhc + reinInfo.zj) / 304.8  '平梯与端部上参考的交点 ----------> 高度位置
        Dim fjdT As Double = landClass.maxZ - (tbHou + landClass.Height - ptbbhc - reinInfo.zj) / 304.8  '平梯与梯段分界线上的交点
        ' Measured from straight up here, unlike the lower-land node, so an upward-sloping bar
        ' gives a positive cosine.
        Dim cosAng As Double = Math.Cos(lineVert.AngleTo(XYZ.BasisZ))
        ' Sloped length from the anchor up to that height; it is positive only when the anchor
        ' lies below it.
        Dim ldJSArun# = Math.Round((ldzHouYxOfG1 - anchorXyz.Z) / cosAng * 304.8)
        Dim vert As XYZ = New XYZ(lineVert.X, lineVert.Y, 0)

        Dim lasStr$ = ""
        Dim span$ = "D-26"
        Dim pts() As XYZ = Nothing
        ' The whole length fits on the slope, so a single point along lineVert ends the bar.
        If ldJSArun > 0 AndAlso nodeLen <= ldJSArun Then
            Dim node = ThreeDCalcClass.GetExpendPt(anchorXyz, lineVert, nodeLen / 304.8)   '起始段上侧纵筋下端点
            pts = {node}
            lasStr = strRebarLen
        ElseIf ldJSArun > 0 AndAlso nodeLen > ldJSArun Then  '分界线下主筋穿过起始平段的情况
            Dim pt1 As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, lineVert, ldJSArun / 304.8)   '起始段上侧纵筋下端点
            ' pt2 lies twice the landing's largest member length away horizontally, giving a
            ' segment back to pt1 that reaches across the landing.
            Dim pt2 As XYZ = ThreeDCalcClass.GetExpendPt(pt1, vert, landClass.maxMbrLen * 2 / 304.8)   '参照上侧纵筋下端点计算梯板最大宽度得到另外一个点
            Dim ldBDC As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(pt2, pt1), landClass.solid)  '平段边界与起始一跑梯段的交点
            ' Without an intersection with the landing solid the node is abandoned.
            If ThreeDCalcClass.IsXYZDblNothing(ldBDC) Then Return Nothing
            Dim ldBDCArun# = Math.Round(ThreeDCalcClass.CalcDistance(ldBDC, pt1))  '平段边界与起始一跑梯段的交点的水平投影面上的距离
            Dim oughtTolen = nodeLen - ldJSArun   '水平投影面上的理论距离
            ' Same 3 or 4.5 bar-diameter rule as the lower-land node, but inclusive; a shorter
            ' leftover drops the horizontal leg and labels the bar with ldJSArun.
            If (isAddHook AndAlso oughtTolen >= 4.5 * reinInfo.zj) OrElse (Not isAddHook AndAlso oughtTolen >= 3 * reinInfo.zj) Then  '没有穿过平段的情况
                Dim node2 As XYZ = Nothing
                ' Past the landing edge the leg stops exactly at the intersection, with no cover
                ' deducted, and the label is the summed length.
                If oughtTolen > ldBDCArun Then  '分界线下主筋超出休息平台边线
                    node2 = ldBDC
                    lasStr = ldJSArun + ldBDCArun
                Else  '分界线下主筋未超出休息平台边线
                    node2 = ThreeDCalcClass.GetExpendPt(pt1, vert, oughtTolen / 304.8)
                    lasStr = strRebarLen
                End If
                ' Unlike the lower-land node, the bend point comes first and the far end second.
                pts = {pt1, node2}  '分界线下主筋2个断点
            Else
                pts = {pt1}
                lasStr = ldJSArun
            End If
        Else
            ' Anchor at or above the reference height: the bar runs horizontally from the anchor
            ' only.
            Dim secondPt = landClass.maxMbrLen * 2 / 304.8   '2倍的最大梯板的宽度
            Dim pt_fJwQJ_Interation As XYZ = ThreeDCalcClass.GetExpendPt(anchorXyz, vert, secondPt) '分界线下主筋于起始端
            Dim pt_fJwQJ As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(pt_fJwQJ_Interation, anchorXyz), landClass.solid) '分界线超出边界的交点
            If ThreeDCalcClass.IsXYZDblNothing(pt_fJwQJ) Then Return Nothing
            Dim fjzgo = Math.Round(ThreeDCalcClass.CalcDistance(pt_fJwQJ, anchorXyz))
            Dim fjzP As XYZ = Nothing  '分界线下主筋的断点
            ' E.g. an edge 300 away with nodeLen 350 stops the bar at the edge and labels it 300;
            ' no cover is deducted.
            If nodeLen > fjzgo Then
                fjzP = pt_fJwQJ
                lasStr = fjzgo
            Else
                fjzP = ThreeDCalcClass.GetExpendPt(anchorXyz, vert, nodeLen / 304.8)
                lasStr = strRebarLen
            End If

            pts = {fjzP}
        End If


        If pts Is Nothing Then Return Nothing
        Dim graphNode As NodeCalcClass = New NodeCalcClass(pts, lasStr, span)
        Return graphNode
    End Function

    ''' <summary>
    ''' //SDP/BDJ：上下锚固长度(度量位置不跨休息平台)
    ''' </summary>
    ''' <param name="anchorXyz"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="spLenInRun">跑上的水平投影长度</param>
    ''' <param name="reinInfo"></param>
    ''' <param name="landClass"></param>
    ''' <returns></returns>
    Private Function Set_Node_SDPBDJ_AnchorStairRun(anchorXyz As XYZ, lineVert As XYZ,
                                       spLenInRun As Double, reinInfo As ReinInfoAnalyClass, landClass As StairLandClass, style As String, isAddHook As Boolean, ByRef reLen As Double) As NodeCalcClass
        Dim val$ = ""

        ' Same lookup pattern again; the Step styles and Layouts 1 and 2 are merged as in the
        ' upper-land node.
        Select Case style
            Case mCalcName & "LayoutSpacerPlate"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlate")
            Case "LayoutSpacerPlateDisk"
                val = GetCalcSetValueByName("LayoutSpacerPlateDisk")
            Case mCalcName & "StandardLayoutDisk"
                val = GetCalcSetValueByName(mCalcName & "StandardLayoutDisk")
            Case "SpacerPlateDisk"
                val = GetCalcSetValueByName("SpacerPlateDisk")
            Case mCalcName & "StandardLayout3"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout3")
            Case "SpacerPlate3"
                val = GetCalcSetValueByName("SpacerPlate3")
            Case mCalcName & "StandardLayoutDup"
                val = GetCalcSetValueByName(mCalcName & "StandardLayoutDup")
            Case mCalcName & "LayoutSpacerPlateWuJ"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlateWuJ")
            Case mCalcName & "LayoutSpacerPlateStep", mCalcName & "LayoutSpacerPlateStepEqual"
                val = GetCalcSetValueByName(mCalcName & "LayoutSpacerPlateStep")
            Case mCalcName & "StandardLayout2", mCalcName & "StandardLayout1"
                val = GetCalcSetValueByName(mCalcName & "StandardLayout1")
        End Select

        val = FormatString(val)

        Dim mapdata As New JssMapData("lg", reinInfo.zj, False)
        Dim Rst = GetCalcMGValue(val, reinInfo.zj, reinInfo.lb, mapdata)
        Dim strRebarLen As String = Rst.Express
        Dim nodeLen As Double = Math.Round(Rst.Value)
        ' Unlike the two landing nodes, a zero length passes this check and gives a point at
        ' distance zero from the anchor.
        If nodeLen < 0 Then Return Nothing
        Dim pts() As XYZ = Nothing
        Dim lasstr As String = ""
        Dim pern$ = "D-22"

        '图解：Reinforcingwithanchorage.scf
        If spLenInRun = 0 Then  '跑没有水平投影，梯板的垂直面方向无尺寸
            Dim oPt = ThreeDCalcClass.GetExpendPt(anchorXyz, lineVert, nodeLen / 304.8)
            lasstr = strRebarLen
            pts = {oPt}

        Else  '跑有水平投影
            Dim vert As XYZ = New XYZ(lineVert.X, lineVert.Y, 0)   '跑
            ' The length fits within the run's horizontal extent, so one horizontal point ends the
            ' bar.
            If nodeLen <= spLenInRun Then  '配筋范围没有跨休息平台
                Dim oPt = ThreeDCalcClass.GetExpendPt(anchorXyz, vert, nodeLen / 304.8)
                lasstr = strRebarLen
                pts = {oPt}
            Else    '配筋范围跨休息平台
                ' Here the horizontal leg comes first, up to spLenInRun, and the remainder
                ' continues along the sloped lineVert, the reverse of the lower-land node.
                Dim oPt1 = ThreeDCalcClass.GetExpendPt(anchorXyz, vert, spLenInRun / 304.8)
                Dim dist As Double = nodeLen - spLenInRun
                ' E.g. nodeLen 400, spLenInRun 350 and zj 12 without a hook leave 50, at least 36,
                ' so two points are kept and the label stays the formula text with no clipping.
                If (isAddHook AndAlso dist >= 4.5 * reinInfo.zj) OrElse (Not isAddHook AndAlso dist >= 3 * reinInfo.zj) Then
                    Dim oPt2 = ThreeDCalcClass.GetExpendPt(oPt1, lineVert, dist / 304.8)
                    lasstr = strRebarLen
                    pts = {oPt2, oPt1}
                Else
                    lasstr = spLenInRun
                    pts = {oPt1}
                End If
            End If

        End If

        If pts Is Nothing Then Return Nothing
        ' reLen receives the full rounded formula length, even when the drawn bar was cut back to
        ' spLenInRun.
        reLen = nodeLen
        Dim graphNode As NodeCalcClass = New NodeCalcClass(pts, lasstr, pern)
        Return graphNode
    End Function

    ''' <summary>
    ''' 求最近边一个梯板的宽度
    ''' </summary>
    ''' <param name="oXyz"></param>
    ''' <param name="vert"></param>
    ''' <param name="exLen"></param>
    ''' <param name="landSolid"></param>
    ''' <param name="landSideXyz"></param>
    ''' <returns></returns>
    Private Function GetTheDistRunToFarLand(oXyz As XYZ, vert As XYZ, exLen As Double, landSolid As Solid, ByRef landSideXyz As XYZ) As Double
        ' The probe line spans exLen on both sides of oXyz, so an edge behind the point can be hit
        ' too; exLen is in millimetres.
        Dim oneXyz As XYZ = ThreeDCalcClass.GetExpendPt(oXyz, vert, exLen / 304.8)
        Dim twoXyz As XYZ = ThreeDCalcClass.GetExpendPt(oXyz, -vert, exLen / 304.8)
        landSideXyz = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(oneXyz, twoXyz), landSolid)
        ' Zero signals that no edge was found; callers test for it before clipping.
        If ThreeDCalcClass.IsXYZDblNothing(landSideXyz) Then Return 0
        ' Rounded to a whole number to match the rounded lengths it is compared with.
        Dim dist# = Math.Round(ThreeDCalcClass.CalcDistance(landSideXyz, oXyz))
        Return dist

    End Function


    ''' <summary>
    ''' 返回符合型钢底面锚入框架梁顶部的点
    ''' </summary>
    ''' <param name="fwjXyz"></param>
    ''' <param name="vert"></param>
    ''' <returns></returns>
    Private Function Set_FwjWz(fwjXyz As XYZ, vert As XYZ, strudDeep As Double) As NodeCalcClass
        ' Offsets by the depth less two covers tdbhc, e.g. 500 and 25 give 450 mm, that is 450 /
        ' 304.8 ft along vert.
        Dim fwjWz As XYZ = ThreeDCalcClass.GetExpendPt(fwjXyz, vert, (strudDeep - 2 * tdbhc) / 304.8)
        ' The label holds only the expression ending in an equals sign, e.g. 梁高500-2*保护层25=, and
        ' the span tag is left empty.
        Dim cal As String = "梁高" & strudDeep & "-2*保护层" & tdbhc & "="
        Dim fwjSpan As String = ""
        Dim graphNode As NodeCalcClass = New NodeCalcClass({fwjWz}, cal, fwjSpan)
        Return graphNode

    End Function

#End Region

End Class
