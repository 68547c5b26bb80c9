' Builds the first node of a stair-column bar where the bar anchors into a stair girder. Each
' function measures the girder width along the bar, picks a named length formula by the style
' string, and evaluates it with the girder width and the bar diameter. It then places points from
' the anchor start, dividing millimetres by 304.8 to get Revit's internal feet.
' Set_Node_AnchorLowerBeam takes a downward leg from a second formula, while the NoBend variant
' turns any length past the girder into that leg. A leg that is too short is dropped, and the
' points and length expressions go into a NodeCalcClass.
Imports Autodesk.Revit.DB
Imports RebarEngine

Imports Func.ThreeDCalcClass
Imports RebarFunc

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "计算钢筋节点"

    ''' <summary>
    ''' 设置梯柱第一个节点信息,位于梯梁内  穿过梯梁  锚入梯梁
    ''' isAddHook:在梯梁内时，如果大于25，是否加90度直钩，锚入时，是否只在非抗震构造时才加直钩
    ''' 返回穿过梯梁的两个点集信息
    ''' </summary>
    ''' <param name="anchorBegXyz"></param>
    ''' <param name="reinInfo"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="style"></param>
    ''' <returns></returns>
    Private Function Set_Node_AnchorLowerBeam(ByRef anchorBegXyz As XYZ,
                                         reinInfo As ReinInfoAnalyClass, lineVert As XYZ,
                                         style As String,
                                         girderInfo As GirderInfoClass, isAddHook As Boolean, isUpperRib As Boolean) As NodeCalcClass

        ' Girder width along lineVert in millimetres, filled by CalcGirderWidth; it also feeds the
        ' formula variables 间距, 板筋间距 and g_hz below.
        Dim gjZlhz As Double = 0

        Dim gjBhc As Double

        Dim clcZdmhz As Double = 0 '计算弯直段层面 需要扣除首部保护层厚度
        Dim clcZlhz As Double = 0

        '判断重复锚入
        If Not CalcGirderWidth(anchorBegXyz, lineVert, girderInfo, gjZlhz) Then Exit Function

        ' Girder cover thickness: the straight part stops this far short of the far face, and a
        ' trimmed leg end sits this far above the intersection with the girder solid.
        gjBhc = GetGirderBhc(girderInfo.colProfile, tdbhc)

        Dim clcZdmh As String = ""
        Dim clcZdmhz1 As String = ""

        ' Each style picks a pair of named settings, one formula for the straight part and one for
        ' the bent leg; a style not listed leaves both strings empty.
        Select Case style
            Case mCalcName & "_锚梯梁至上层ln拉/2"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_上梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_上梯梁内弯直段拐点")
            Case mCalcName & "_锚入上层梁1736-15"
                If isUpperRib Then
                    clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上梯梁肋内弯直段层面")
                    clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_锚入上梯梁肋弯直段拐点高")
                Else
                    clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面不考虑修正")
                    clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段拐点不考虑修正")
                End If
            Case mCalcName & "_锚入上梯梁"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段拐点")
            Case "_I_上梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName("_上梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName("_上梯梁内弯直段拐点")
            Case mCalcName & "_II_上梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_上梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_上梯梁内弯直段拐点")
            Case mCalcName & "_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段拐点")
            Case "_I_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName("_下梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName("_下梯梁内弯直段拐点")
            Case mCalcName & "_II_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段层面")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段拐点")
            Case mCalcName & "_上排钢筋向下锚入上层梁1736-11", mCalcName & "_I_上排钢筋向下锚入上层梁1736-11"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面不考虑修正")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段拐点不考虑修正")
            Case mCalcName & "_下排钢筋向下锚入上层梁1736-12", mCalcName & "_II_下排钢筋向下锚入上层梁1736-12"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面不考虑修正")
                clcZdmhz1 = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段拐点不考虑修正2020")
        End Select

        ' All three width names resolve to the girder width, so a formula written with any of them
        ' gives the same length; g_zj is the bar diameter.
        Dim calcZdmh As JssMapData = New JssMapData({"间距", "板筋间距", "g_hz", "g_zj"}, {gjZlhz, gjZlhz, gjZlhz, reinInfo.zj}, False)

        ' Express keeps the formula text for the length report and Value holds the result in
        ' millimetres; the straight length is rounded to whole millimetres, but the leg length
        ' below is not.
        Dim resultZdmh As JssResult = GetCalcMGValue(FormatString(clcZdmh), reinInfo.zj, reinInfo.lb, calcZdmh)
        Dim zdmhExpress As String = resultZdmh.Express
        clcZdmhz = Math.Round(resultZdmh.Value)
        ' A zero or negative straight length means no anchorage here, so the function returns
        ' without building a node.
        If clcZdmhz <= 0 Then Exit Function

        Dim resultZdmhz1 As JssResult =
                GetCalcMGValue(FormatString(clcZdmhz1), reinInfo.zj, reinInfo.lb, calcZdmh)
        Dim zdmhz1Express As String = resultZdmhz1.Express
        clcZlhz = resultZdmhz1.Value

        '锚入上部梁，直段长度控制，起始位置不同 0812

        If clcZdmhz > gjZlhz - gjBhc Then
            ' Clamp to the usable width: a width of 250, cover of 25 and a formula result of 300
            ' give 225, and the expression text records the replacement.
            clcZdmhz = gjZlhz - gjBhc
            zdmhExpress = "弯直段" & zdmhExpress & "大于梯梁宽-保护层厚度（" & gjZlhz & "-" & gjBhc & "）,已修改为锚入长度"
        End If

        ' Can still be non-positive when the cover is at least the girder width.
        If clcZdmhz <= 0 Then Exit Function

        ' Bend point: the anchor start moved clcZdmhz millimetres along lineVert.
        Dim pt1_1 As XYZ = GetExpendPt(anchorBegXyz, lineVert, clcZdmhz / 304.8)
        '计算第一段弯直段拐点坐标

        Dim pt1_2 As XYZ = Nothing
        If clcZlhz > 0 Then
            ' Candidate leg end: the bend point moved straight down by the leg length.
            pt1_2 = GetExpendPt(pt1_1, -XYZ.BasisZ, clcZlhz / 304.8)
            '计算第二段拐点坐标 为下部锚入时的端点
            Dim retZs As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(pt1_2, pt1_1), girderInfo.solid)
            ' If the leg meets the girder solid, the leg end is moved to cover height above the
            ' first returned intersection, and the leg length is remeasured, rounded and written
            ' into the expression as a plain number.
            If Not retZs Is Nothing AndAlso retZs.Count > 0 Then
                '说明有交点 计算交点
                pt1_2 = GetExpendPt(retZs(0), XYZ.BasisZ, gjBhc / 304.8)
                clcZlhz = Math.Round(CalcDistance(pt1_2, pt1_1))
                zdmhz1Express = clcZlhz
            End If
            ' Short legs are dropped: 25 mm or less, under 4.5d with isAddHook, or under 3d
            ' without it. With d = 20 the limits are 90 and 60, so a 75 mm leg is kept only when
            ' isAddHook is False.
            If clcZlhz <= 25 _
            OrElse (isAddHook AndAlso clcZlhz < 4.5 * reinInfo.zj) _
            OrElse (Not isAddHook AndAlso clcZlhz < 3 * reinInfo.zj) Then '不满足锚入长度和直钩长度  不加直钩 22.10.11
                pt1_2 = Nothing
            End If
        End If

        Dim tmpClcPts() As XYZ = Nothing
        Dim pt1Express As String = ""
        Dim pt2Express As String = ""
        ' With no leg, the node is the single bend point with end code "N". With a leg, the points
        ' run from the leg end back to the bend point, the expression adds both lengths, and the
        ' code is "O5".
        If IsXYZDblNothing(pt1_2) Then
            tmpClcPts = {pt1_1}
            pt1Express = zdmhExpress
            pt2Express = "N"
        Else
            tmpClcPts = {pt1_2, pt1_1}
            pt1Express = zdmhExpress & "+" & zdmhz1Express
            pt2Express = "O5"
        End If

        Dim headNode As New NodeCalcClass(tmpClcPts, pt1Express, pt2Express)

        Return headNode
    End Function


    ''' <summary>
    ''' 设置梯柱  判断下部直锚不能锚入的情况
    ''' </summary>
    ''' <param name="anchorBegXyz"></param>
    ''' <param name="reinInfo"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="style"></param>
    ''' <returns></returns>
    Private Function Set_Node_AnchorLowerBeam_NoBend(ByRef anchorBegXyz As XYZ,
                                         reinInfo As ReinInfoAnalyClass, lineVert As XYZ,
                                         style As String,
                                         girderInfo As GirderInfoClass, isAddHook As Boolean, isUpperRib As Boolean) As NodeCalcClass

        Dim gjZlhz As Double = 0
        Dim gjBhc As Double
        Dim clcZdmhz As Double = 0 '计算弯直段层面 需要扣除首部保护层厚度

        '判断重复锚入
        If Not CalcGirderWidth(anchorBegXyz, lineVert, girderInfo, gjZlhz) Then Exit Function

        gjBhc = GetGirderBhc(girderInfo.colProfile, tdbhc)

        Dim clcZdmh As String = ""
        ' Only the total-length formula is looked up here, because any length past the girder
        ' becomes the downward leg. Some cases lack the mCalcName prefix and match only an
        ' unprefixed style string.
        Select Case style
            Case mCalcName & "_锚梯梁至上层ln拉/2"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚梯梁至上层ln拉/2")
            Case "_锚入上梯梁1736-16"
                If isUpperRib Then
                    clcZdmh = GetCalcSetValueByName("_锚入上梯梁肋内弯直段层面")
                Else
                    clcZdmh = GetCalcSetValueByName("_锚入上层梁弯直段层面不考虑修正")
                End If
            Case mCalcName & "_锚入上梯梁"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面")
            Case "_I_上梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName("_上梯梁内弯直段层面")
            Case mCalcName & "_II_上梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_II_上梯梁内弯直段层面")
            Case "_上梯梁内弯直段层面1736-31"
                If isUpperRib Then
                    clcZdmh = GetCalcSetValueByName("_锚入上梯梁肋内弯直段层面")
                Else
                    clcZdmh = GetCalcSetValueByName("_锚入上层梁弯直段层面不考虑修正")
                End If
            Case mCalcName & "_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段层面")
            Case "_I_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName("_I_未伸到尽端下梯梁内弯直段层面")
            Case mCalcName & "_II_下梯梁内弯直段层面"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_下梯梁内弯直段层面")
            Case "_下梯梁内弯直段层面1736-32"
                If isUpperRib Then
                    clcZdmh = GetCalcSetValueByName("_锚入上梯梁肋内弯直段层面")
                Else
                    clcZdmh = GetCalcSetValueByName("_锚入上层梁弯直段层面不考虑修正")
                End If
            Case mCalcName & "_I_上排钢筋向下锚入上层梁1736-11", mCalcName & "_上排钢筋向下锚入上层梁1736-11"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面不考虑修正")
            Case mCalcName & "_II_下排钢筋向下锚入上层梁1736-12", mCalcName & "_下排钢筋向下锚入上层梁1736-12"
                clcZdmh = GetCalcSetValueByName(mCalcName & "_锚入上层梁弯直段层面不考虑修正")
        End Select

        Dim calcZdmh As JssMapData = New JssMapData({"间距", "板筋间距", "g_hz", "g_zj"}, {gjZlhz, gjZlhz, gjZlhz, reinInfo.zj}, False)

        Dim resultZdmh As JssResult = GetCalcMGValue(FormatString(clcZdmh), reinInfo.zj, reinInfo.lb, calcZdmh)
        Dim zdmhExpress As String = resultZdmh.Express
        clcZdmhz = Math.Round(resultZdmh.Value)
        ' A non-positive length gives no node, as in Set_Node_AnchorLowerBeam.
        If clcZdmhz <= 0 Then Exit Function

        '锚入上部梁，直段长度控制，起始位置不同 0812

        Dim tmpClcPts() As XYZ = Nothing
        Dim pt1Express As String = ""
        ' The end code stays "N" in every branch, even when a downward leg is produced.
        Dim pt2Express As String = "N"

        ' The length fits within the girder width minus the cover, so one straight point is used
        ' and the formula expression is kept.
        If clcZdmhz <= gjZlhz - gjBhc Then  '不是下伸到尽端
            Dim pt1_1 As XYZ = GetExpendPt(anchorBegXyz, lineVert, clcZdmhz / 304.8)
            tmpClcPts = {pt1_1}
            pt1Express = zdmhExpress
        Else
            '长度扣除
            Dim pt1_0 As XYZ = GetExpendPt(anchorBegXyz, lineVert, (gjZlhz - gjBhc) / 304.8)
            ' The remainder past the width minus the cover becomes the downward leg. With a width
            ' of 200, cover of 20 and length of 300, the straight part ends at pt1_0 after 180 mm
            ' and the leg is 120 mm.
            Dim pt1_3 As Double = clcZdmhz - (gjZlhz - gjBhc)
            Dim pt1_2 As XYZ = GetExpendPt(pt1_0, -XYZ.BasisZ, pt1_3 / 304.8)
            ' The leg line runs from the bend point downward. If it meets the girder solid, the
            ' leg end is set at cover height above the first returned point and the leg is
            ' remeasured.
            Dim retZs As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(pt1_0, pt1_2), girderInfo.solid)
            If Not retZs Is Nothing AndAlso retZs.Count > 0 Then
                '说明有交点 计算交点
                pt1_2 = GetExpendPt(retZs(0), XYZ.BasisZ, gjBhc / 304.8)
                pt1_3 = Math.Round(CalcDistance(pt1_2, pt1_0))
            End If
            ' The same short-leg rule as in Set_Node_AnchorLowerBeam applies. With d = 16 and no
            ' hook the limit is 48, so the 120 mm leg in the example is kept.
            If pt1_3 <= 25 _
            OrElse (isAddHook AndAlso pt1_3 < 4.5 * reinInfo.zj) _
            OrElse (Not isAddHook AndAlso pt1_3 < 3 * reinInfo.zj) Then   '不满足锚入长度和直钩长度  不加直钩 22.10.11
                pt1_2 = Nothing
            End If
            If Not IsXYZDblNothing(pt1_2) Then
                '拆成两段
                If pt1_3 + gjZlhz - gjBhc <> clcZdmhz Then
                    zdmhExpress = pt1_3 + gjZlhz - gjBhc
                End If
                ' Points are ordered from the leg end back to the bend point, the same order
                ' Set_Node_AnchorLowerBeam uses.
                tmpClcPts = {pt1_2, pt1_0}
                pt1Express = zdmhExpress
            Else
                ' With the leg dropped, only the clamped straight part remains, and its expression
                ' is the number width minus cover, which is 180 in the example.
                tmpClcPts = {pt1_0}
                pt1Express = (gjZlhz - gjBhc)
            End If
        End If

        Dim headNode As New NodeCalcClass(tmpClcPts, pt1Express, pt2Express)

        Return headNode
    End Function

#End Region

End Class
