' Measures masonry columns from Revit solids. GetPoleInfo reads a solid's height range in
' millimetres and collects its side faces. It also finds the solid's downward-facing planar face,
' classifies that face's first edge loop as rectangle, arc or other, and stores an area object
' built from the face. calcPoleVol and calcPoleCGVol branch on that areaType and areaObj, so
' GetPoleInfo must run first. Each computes a gross volume from section and height, subtracts
' either fourteen component volumes or slab thickness and embedded wall volume, and returns cubic
' metres plus a readable formula string through ByRef.
Imports Autodesk.Revit.DB

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

    #Region "砌体柱"
    ''' <summary>
    ''' 获取砌体柱信息
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleInfo(solid As Solid) As PoleCalcInfo
        ' Builds the column record; xs is set to 1 and the solid is kept so the volume methods can
        ' pass it to GetPoleSubVol.
        Dim info As New PoleCalcInfo
        info.xs = 1
        info.solid = solid
        Dim bb As BoundingBoxXYZ = solid.GetBoundingBox
        ' Z bounds are shifted by the box transform's origin and converted from Revit's internal
        ' feet to millimetres (1 ft = 304.8 mm). For example, Min.Z 0 and Max.Z 10 ft with origin
        ' 0 give downHeight 0, upHeight 3048 and height 3048.
        info.upHeight = (bb.Max.Z + bb.Transform.Origin.Z) * 304.8
        info.downHeight = (bb.Min.Z + bb.Transform.Origin.Z) * 304.8
        info.height = info.upHeight - info.downHeight
        '获取建筑物外形侧面（带曲面、平面是由多种构建组成）
        info.moduleFace = New List(Of Face)
        Dim downFace As Face = Nothing
        ' Faces are sorted by their normal at the mid-parameter point. A planar face pointing
        ' straight down (Z within 1e-5 of -1) becomes the bottom face, and one pointing straight
        ' up is dropped. Every other face, curved ones included, goes into moduleFace. If several
        ' faces point down, the last one seen wins.
        For Each face1 As Face In solid.Faces
            If TypeOf face1 Is PlanarFace Then
                Dim zs As XYZ = face1.ComputeNormal(New UV(0.5, 0.5))
                If Math.Abs(zs.Z + 1) <= 0.00001 Then
                    downFace = face1
                ElseIf Math.Abs(zs.Z - 1) <= 0.00001 Then
                Else
                    info.moduleFace.Add(face1)
                End If
            Else
                info.moduleFace.Add(face1)
            End If
        Next
        ' Without a bottom face, areaType and areaObj stay unset, so both volume methods reach
        ' their Case Else, set the undetermined-outline message and return 0.
        If downFace Is Nothing Then
            Return info
        End If
        ' Only the first edge loop of the bottom face is classified; any further loops are not
        ' looked at here.
        Dim facePtLoops = CType(downFace.GetEdgesAsCurveLoops, List(Of CurveLoop))
        If facePtLoops IsNot Nothing Then
            Dim faceLoop = facePtLoops(0)
            Dim faceLoopPlane = faceLoop.GetPlane
            If faceLoop IsNot Nothing Then
                ' A rectangle test on the loop's own plane gives 矩形. Otherwise the loop is 圆弧 only
                ' when not one edge is a Line, so a section mixing arcs and straight edges, such
                ' as a rounded rectangle, becomes 其他.
                If faceLoop.IsRectangular(faceLoopPlane) Then
                    info.areaType = "矩形"  '矩形
                Else
                    Dim isArc As Boolean = True
                    For Each curve In faceLoop
                        If TypeOf curve Is Line Then
                            isArc = False
                        End If
                    Next
                    If isArc Then
                        info.areaType = "圆弧" '圆弧
                    Else
                        info.areaType = "其他"  '其他-作为矩形处理
                    End If
                End If
            End If
        End If
        ' The area object used for every later area value is built from the bottom face, whichever
        ' class the loop received.
        Dim areaObj = CalcTransform.TransformFaceToAreaGraphy1(downFace)
        info.areaObj = areaObj
        Return info
    End Function

    ''' <summary>
    ''' 计算砌体柱的体积(新)
    ''' </summary>
    ''' <param name="poleInfo">竖柱信息</param>
    ''' <param name="isSubSpecialCpt">是否扣除特殊构件</param>
    Private Function calcPoleVol(poleInfo As PoleCalcInfo, poleInterElem As PoleVolInterElem, isSubSpecialCpt As Boolean, ByRef formula As String, ByRef col3DCheckId As Collection, countItem As String) As Double
        ' Section values and height are in millimetres, so each product is divided by 1000 three
        ' times to return cubic metres, and the same figures, scaled to metres, go into formula.
        ' With isSubSpecialCpt the gross volume loses the fourteen volumes from GetPoleSubVol.
        ' Without it, the height loses the average slab thickness and the volume loses the
        ' embedded wall volume.
        Dim result As Double = 0
        If isSubSpecialCpt Then
            Select Case poleInfo.areaType
                Case "矩形"
                    Dim outerRingArea As Double = 0
                    Dim outerRingPerimeter As Double = 0
                    ' CalcArea fills the two ByRef values, which are then used as the two side
                    ' lengths in millimetres. For example, 400 and 600 with height 3000 give
                    ' 400*600*3000/1e9 = 0.72 m³.
                    CalcArea(poleInfo.areaObj, outerRingArea, outerRingPerimeter, 0)
                    '计算矩形，无论是方形还是长方形都是长*宽
                    formula = "矩形的面积(" & CTDbl(outerRingArea / 1000) & "m*" & CTDbl(outerRingPerimeter / 1000) & "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    result = outerRingArea * outerRingPerimeter * poleInfo.height / 1000 / 1000 / 1000
                Case "圆弧"
                    ' A radius is recovered from the section area as sqrt(A/π), then r² is
                    ' multiplied by 3.14 and the height. An area of 125,664 mm² gives r ≈ 200 mm
                    ' and, at 3000 mm high, 200*200*3.14*3000/1e9 ≈ 0.377 m³.
                    Dim outerArcRadius As Double = Math.Abs(Math.Sqrt(poleInfo.areaObj.CalcArea / Math.PI))
                    formula = "圆的面积(ⅱ*(" & CTDbl(outerArcRadius / 1000) & "m)^2)*高度(" & CTDbl(outerArcRadius / 1000) & _
                        "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    result = outerArcRadius * outerArcRadius * 3.14 * poleInfo.height / 1000 / 1000 / 1000
                Case "其他"
                    Dim area As Double = poleInfo.areaObj.CalcArea'方法返回是轮廓线外面积。如果是矩形还使用轮廓线内面积
                    formula = "不规则面积(" & CTDbl(area / 1000 / 1000) & _
                        "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    ' Irregular sections use the area object's area in mm² directly, so 200,000
                    ' mm² at 3000 mm gives 0.6 m³.
                    result = area * poleInfo.height / 1000 / 1000 / 1000
                Case Else
                    formula = "无法确定面积轮廓线"
                    Return 0
            End Select
            ' GetPoleSubVol takes the solid, the intersecting elements and col3DCheckId, and
            ' returns fourteen separate deduction volumes in mm³. Each one is reported in the
            ' formula, and their sum, scaled to m³, comes off the gross volume.
            Dim interXGVol As PoleVolInfo = GetPoleSubVol(poleInfo.solid, poleInterElem, col3DCheckId, countItem)
            formula &= "-消火栓/消防处理箱/灭火器内处/风口等孔洞体积(" & CTDbl(interXGVol.InterXGVol / 1000 / 1000 / 1000) & _
                "m³)-木砖/木榫/坎体积/七里墙内体积(" & CTDbl(interXGVol.InterMTJVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土挑梁/圈梁/过梁/梁垫体积(" & CTDbl(interXGVol.InterDLJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土板/隔热层/找平层体积(" & CTDbl(interXGVol.InterZDVol / 1000 / 1000 / 1000) & "m³)" & _
                "-女儿墙内结构层/锁边内体积(" & CTDbl(interXGVol.InterJSJVol / 1000 / 1000 / 1000) & "m³)" & _
                "-卷材防水层/屋顶门斗迎水面保护层体积(" & CTDbl(interXGVol.InterJCLVol / 1000 / 1000 / 1000) & "m³)" & _
                "-屋顶保温/屋顶门斗内散水找坡体积(" & CTDbl(interXGVol.InterTXJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-砖檐及砖檐勒脚挑出砖体体积(" & CTDbl(interXGVol.InterSBJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土基础/素混凝土宽度体积(" & CTDbl(interXGVol.InterZMVol / 1000 / 1000 / 1000) & "m³)" & _
                "-过人洞/通风口/壁龛/空调机孔/灯槽体积(" & CTDbl(interXGVol.InterTWallVol / 1000 / 1000 / 1000) & "m³)" & _
                "-暖气槽/明沟左右散水找坡/窗井内的墩体积(" & CTDbl(interXGVol.InterGirderVol / 1000 / 1000 / 1000) & "m³)" & _
                "-右散水/防水反泛水/散水下面素土夯实体积(" & CTDbl(interXGVol.InterBoardVol / 1000 / 1000 / 1000) & "m³)" & _
                "-消火栓/消防处理箱/灭火器内装饰体积(" & CTDbl(interXGVol.InterMCDVol / 1000 / 1000 / 1000) & "m³)" & _
                "-过人洞/通风口/壁龛/空调机孔/灯槽内装饰体积(" & CTDbl(interXGVol.InterQLVol / 1000 / 1000 / 1000)
            result -= (interXGVol.InterXGVol + interXGVol.InterMTJVol + interXGVol.InterDLJCVol + interXGVol.InterZDVol + interXGVol.InterJSJVol + interXGVol.InterJCLVol + _
                       interXGVol.InterTXJCVol + interXGVol.InterSBJCVol + interXGVol.InterZMVol + interXGVol.InterTWallVol + interXGVol.InterGirderVol + _
                       interXGVol.InterBoardVol + interXGVol.InterMCDVol + interXGVol.InterQLVol) / 1000 / 1000 / 1000
        Else
            ' GetPoleWallVolume runs first with the condition off and a 0 length. It supplies
            ' wallInter and receives the collection cgVol, which starts as Nothing and is then
            ' passed on to GetPoleBoardAverPly to get the slab thickness taken off the height.
            Dim wallInter As Double = 0
            Dim cgVol As Collection = Nothing
            Dim detail3DCheckId As Double = 0
            GetPoleWallVolume(poleInfo, poleInterElem.colInterPole, Nothing, False, 0, cgVol, wallInter, detail3DCheckId, col3DCheckId)
            Dim detail3DCheckBoardId As Double = 0
            Dim boardAverPly As Double = GetPoleBoardAverPly(poleInfo, poleInterElem.colInterBoard, Nothing, cgVol, False, PubModule.CGCondition, 0, detail3DCheckBoardId, 0)
            Select Case poleInfo.areaType
                Case "矩形" '区域内是直线
                    '计算矩形，无论是方形还是长方形都是长*宽
                    Dim outerRingArea As Double = 0
                    Dim outerRingPerimeter As Double = 0
                    CalcArea(poleInfo.areaObj, outerRingArea, outerRingPerimeter, 0)
                    formula = "矩形的面积(" & CTDbl(outerRingArea / 1000) & "m*" & CTDbl(outerRingPerimeter / 1000) & "m)*(高度(" & CTDbl(poleInfo.height / 1000) & _
                        "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)"
                    ' The average slab thickness comes off the height before multiplying. For
                    ' example, 400 by 600 mm, 3000 mm high with 120 mm of slab, gives
                    ' 400*600*2880/1e9 = 0.6912 m³ before wallInter is subtracted.
                    result = outerRingArea * outerRingPerimeter * (poleInfo.height - boardAverPly) / 1000 / 1000 / 1000
                Case "圆弧" '区域内是圆弧
                    Dim outerArcRadius As Double = Math.Abs(Math.Sqrt(poleInfo.areaObj.CalcArea / Math.PI))
                    formula = "圆的面积(ⅱ*(" & CTDbl(outerArcRadius / 1000) & "m)^2)*高度(" & CTDbl(outerArcRadius / 1000) & "m)*(高度(" & CTDbl(poleInfo.height / 1000) & _
                        "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)"
                    result = outerArcRadius * outerArcRadius * 3.14 * (poleInfo.height - boardAverPly) / 1000 / 1000 / 1000
                Case "其他"
                    Dim area As Double = poleInfo.areaObj.CalcArea
                    '方法返回是扣除墙构件横截面积
                    formula = "不规则面积(" & CTDbl(area / 1000 / 1000) & _
                        "m²)*(高度(" & CTDbl(poleInfo.height / 1000) & _
                        "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)"
                    result = area * (poleInfo.height - boardAverPly) / 1000 / 1000 / 1000
                Case Else
                    formula = "无法确定面积轮廓线"
                    Return 0
            End Select
            formula &= "-扣除墙内构件体积(" & CTDbl(wallInter / 1000 / 1000 / 1000)
            ' wallInter is in mm³, so 50,000,000 mm³ removes 0.05 m³, leaving 0.6412 m³ in the
            ' example above.
            result -= wallInter / 1000 / 1000 / 1000
        End If
        Return result
    End Function

    ''' <summary>
    ''' 计算砌体柱的体积
    ''' </summary>
    ''' <param name="poleInfo">竖柱信息</param>
    ''' <param name="isSubSpecialCpt">是否扣除特殊构件</param>
    Private Function calcPoleCGVol(poleInfo As PoleCalcInfo, poleInterElem As PoleVolInterElem, cgVolMethod As CptLib.CalcMethod, isSubSpecialCpt As Boolean, ByRef formula As String, ByRef col3DCheckId As Collection, countItem As String) As Double
        ' Same calculation as calcPoleVol, except that outside the special-deduction branch a
        ' further length, cgVol, comes off the height, and the condition flag reaches both
        ' helpers.
        Dim result As Double = 0
        Dim cgVol As Double
        Dim isSubCondition As Boolean
        ' Mode FullElByCadCalc turns the extra deduction off: cgVol is 0 and the helpers get
        ' False. Any other mode uses PubModule.CGCondition as the length and passes True.
        If cgVolMethod.mode = "FullElByCadCalc" Then
            cgVol = 0
            isSubCondition = False
        Else
            cgVol = PubModule.CGCondition
            isSubCondition = True
        End If
        If isSubSpecialCpt Then
            Select Case poleInfo.areaType
                Case "矩形"
                    Dim outerRingArea As Double = 0
                    Dim outerRingPerimeter As Double = 0
                    CalcArea(poleInfo.areaObj, outerRingArea, outerRingPerimeter, 0)
                    '计算矩形，无论是方形还是长方形都是长*宽
                    formula = "矩形的面积(" & CTDbl(outerRingArea / 1000) & "m*" & CTDbl(outerRingPerimeter / 1000) & "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    result = outerRingArea * outerRingPerimeter * poleInfo.height / 1000 / 1000 / 1000
                Case "圆弧"
                    Dim outerArcRadius As Double = Math.Abs(Math.Sqrt(poleInfo.areaObj.CalcArea / Math.PI))
                    formula = "圆的面积(ⅱ*(" & CTDbl(outerArcRadius / 1000) & "m)^2)*高度(" & CTDbl(outerArcRadius / 1000) & _
                        "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    result = outerArcRadius * outerArcRadius * 3.14 * poleInfo.height / 1000 / 1000 / 1000
                Case "其他"
                    Dim area As Double = poleInfo.areaObj.CalcArea'方法返回是轮廓线外面积。如果是矩形还使用轮廓线内面积
                    formula = "不规则面积(" & CTDbl(area / 1000 / 1000) & _
                        "m)*高度(" & CTDbl(poleInfo.height / 1000) & "m)"
                    result = area * poleInfo.height / 1000 / 1000 / 1000
                Case Else
                    formula = "无法确定面积轮廓线"
                    Return 0
            End Select
            ' This special-deduction branch matches calcPoleVol's exactly; cgVol and
            ' isSubCondition have no effect on it.
            Dim interXGVol As PoleVolInfo = GetPoleSubVol(poleInfo.solid, poleInterElem, col3DCheckId, countItem)
            formula &= "-消火栓/消防处理箱/灭火器内处/风口等孔洞体积(" & CTDbl(interXGVol.InterXGVol / 1000 / 1000 / 1000) & _
                "m³)-木砖/木榫/坎体积/七里墙内体积(" & CTDbl(interXGVol.InterMTJVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土挑梁/圈梁/过梁/梁垫体积(" & CTDbl(interXGVol.InterDLJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土板/隔热层/找平层体积(" & CTDbl(interXGVol.InterZDVol / 1000 / 1000 / 1000) & "m³)" & _
                "-女儿墙内结构层/锁边内体积(" & CTDbl(interXGVol.InterJSJVol / 1000 / 1000 / 1000) & "m³)" & _
                "-卷材防水层/屋顶门斗迎水面保护层体积(" & CTDbl(interXGVol.InterJCLVol / 1000 / 1000 / 1000) & "m³)" & _
                "-屋顶保温/屋顶门斗内散水找坡体积(" & CTDbl(interXGVol.InterTXJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-砖檐及砖檐勒脚挑出砖体体积(" & CTDbl(interXGVol.InterSBJCVol / 1000 / 1000 / 1000) & "m³)" & _
                "-钢筋混凝土基础/素混凝土宽度体积(" & CTDbl(interXGVol.InterZMVol / 1000 / 1000 / 1000) & "m³)" & _
                "-过人洞/通风口/壁龛/空调机孔/灯槽体积(" & CTDbl(interXGVol.InterTWallVol / 1000 / 1000 / 1000) & "m³)" & _
                "-暖气槽/明沟左右散水找坡/窗井内的墩体积(" & CTDbl(interXGVol.InterGirderVol / 1000 / 1000 / 1000) & "m³)" & _
                "-右散水/防水反泛水/散水下面素土夯实体积(" & CTDbl(interXGVol.InterBoardVol / 1000 / 1000 / 1000) & "m³)" & _
                "-消火栓/消防处理箱/灭火器内装饰体积(" & CTDbl(interXGVol.InterMCDVol / 1000 / 1000 / 1000) & "m³)" & _
                "-过人洞/通风口/壁龛/空调机孔/灯槽内装饰体积(" & CTDbl(interXGVol.InterQLVol / 1000 / 1000 / 1000)
            result -= (interXGVol.InterXGVol + interXGVol.InterMTJVol + interXGVol.InterDLJCVol + interXGVol.InterZDVol + interXGVol.InterJSJVol + interXGVol.InterJCLVol + _
                       interXGVol.InterTXJCVol + interXGVol.InterSBJCVol + interXGVol.InterZMVol + interXGVol.InterTWallVol + interXGVol.InterGirderVol + _
                       interXGVol.InterBoardVol + interXGVol.InterMCDVol + interXGVol.InterQLVol) / 1000 / 1000 / 1000
        Else
            Dim wallInter As Double = 0
            Dim cgVol3 As Collection = Nothing
            Dim detail3DCheckId As Double = 0
            ' Here the mode-dependent flag and length reach both GetPoleWallVolume and
            ' GetPoleBoardAverPly, whereas calcPoleVol passes False and 0 to the wall call.
            GetPoleWallVolume(poleInfo, poleInterElem.colInterPole, Nothing, isSubCondition, cgVol, cgVol3, wallInter, detail3DCheckId, col3DCheckId)
            Dim detail3DCheckBoardId As Double = 0
            Dim boardAverPly As Double = GetPoleBoardAverPly(poleInfo, poleInterElem.colInterBoard, Nothing, cgVol3, isSubCondition, cgVol, 0, detail3DCheckBoardId, 0)
            Select Case poleInfo.areaType
                Case "矩形" '区域内是直线
                    '计算矩形，无论是方形还是长方形都是长*宽
                    Dim outerRingArea As Double = 0
                    Dim outerRingPerimeter As Double = 0
                    CalcArea(poleInfo.areaObj, outerRingArea, outerRingPerimeter, 0)
                    formula = "矩形的面积(" & CTDbl(outerRingArea / 1000) & "m*" & CTDbl(outerRingPerimeter / 1000) & _
                        "m)*(高度(" & CTDbl(poleInfo.height / 1000) & "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)-CG体积(" & CTDbl(cgVol / 1000) & "m)"
                    ' Height loses both the slab thickness and cgVol. With 400 by 600 mm, 3000 mm
                    ' height, 120 mm slab and cgVol 0, the result is 0.6912 m³ before wallInter
                    ' comes off.
                    result = outerRingArea * outerRingPerimeter * (poleInfo.height - boardAverPly - cgVol) / 1000 / 1000 / 1000
                Case "圆弧" '区域内是圆弧
                    Dim outerArcRadius As Double = Math.Abs(Math.Sqrt(poleInfo.areaObj.CalcArea / Math.PI))
                    formula = "圆的面积(ⅱ*(" & CTDbl(outerArcRadius / 1000) & "m)^2)*高度(" & CTDbl(outerArcRadius / 1000) & "m)*(高度(" & CTDbl(poleInfo.height / 1000) & _
                        "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)-CG体积(" & CTDbl(cgVol / 1000) & "m)"
                    result = outerArcRadius * outerArcRadius * 3.14 * (poleInfo.height - boardAverPly - cgVol) / 1000 / 1000 / 1000
                Case "其他"
                    Dim area As Double = poleInfo.areaObj.CalcArea
                    '方法返回是扣除墙构件横截面积
                    formula = "不规则面积(" & CTDbl(area / 1000 / 1000) & _
                        "m²)*(高度(" & CTDbl(poleInfo.height / 1000) & _
                        "m)-扣除板厚(" & CTDbl(boardAverPly / 1000) & "m)-CG体积(" & CTDbl(cgVol / 1000) & "m)"
                    result = area * (poleInfo.height - boardAverPly - cgVol) / 1000 / 1000 / 1000
                Case Else
                    formula = "无法确定面积轮廓线"
                    Return 0
            End Select
            formula &= "-扣除墙内构件体积(" & CTDbl(wallInter / 1000 / 1000 / 1000)
            ' As in calcPoleVol, the embedded wall volume is the last deduction and nothing clamps
            ' the total, so the returned value goes negative when deductions exceed the gross
            ' volume.
            result -= wallInter / 1000 / 1000 / 1000
        End If
        Return result
    End Function
#End Region

End Class
