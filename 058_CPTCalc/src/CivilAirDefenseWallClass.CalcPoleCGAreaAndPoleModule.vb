' Computes the contact area of a column's form surface and returns it together with a readable
' formula string. calcPoleCGArea first derives a gross area from the column's plan outline
' (rectangle perimeter, circle circumference or polyline length) times its height. When
' isSubSpecialCpt is set, it replaces that figure with the sum of per-category contact areas from
' GetPoleSubArea, optionally measured only on the part of the solid above a height cut. Otherwise
' it calls GetPoleModuleOverWallPoleArea and then GetPoleModuleOverGirderAndBoardArea, which share
' wallLineParam, and nets their areas against the gross figure. GetPoleMoudle supplies the side
' faces for the solid-based path.
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports RevitCXConversionLib
Imports CPTCalc.RevitEleExtractModule
Imports GraphicsMathLib
Imports CommonLib
Imports Operating
Imports CadLib
Imports RevitConvert
Imports CptLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

#Region "面积计算"

    '计算柱面积
    '----------------------------------------
    '输入：柱信息
    '返回：柱面积(m2)
    '矩形柱、圆柱、多边形柱分别计算，其他类型返回0
    '----------------------------------------
    Private Function calcPoleCGArea(poleInfo As PoleCalcInfo, poleInterElem As PoleAreaInterElem, isSubSpecialCpt As Boolean, mbGirderCondition As Double, usCGCondition As Double, usisUltra As Boolean, colGirderAndJCL As Collection, colLJCParam As Collection, holeSolid As Solid, wallSideFace As Face, ByRef formula As String, ByRef col3DCheckId As Collection, calcItem As String) As Double
        Dim totaArea As Double = 0
        ' areaType picks how the outline is measured; every branch divides the product by 1000
        ' twice, so a millimetre length times a millimetre height comes out in square metres.
        Select Case poleInfo.areaType
            Case cstrRectanglePole
                Dim poleLenghth As Double = 0, polewide As Double = 0, poleArea As Double = 0
                CalcArea(poleInfo.areaObj, poleLenghth, polewide, poleArea)
                formula = ld00119TranPublicModule.m_strLengthKey + CTDbl(poleLenghth / 1000) + ld00119TranPublicModule.m_strWidthKey + CTDbl(polewide / 1000) _
                        + ld00119TranPublicModule.m_strHeight + CTDbl(poleInfo.height / 1000) _
                        + ld00119TranPublicModule.m_strDimension + CTDbl(usCGCondition / 1000) + "mm"
                ' Perimeter times height, for example length 400 and width 600 at height 3000 give
                ' (400 + 600) * 2 * 3000 / 1000 / 1000 = 6.0.
                totaArea = (poleLenghth + polewide) * 2 * poleInfo.height / 1000 / 1000

            Case cstrRoundPole
                ' The radius is recovered from the outline's area as sqrt(A / PI), so only the
                ' enclosed area of the round outline matters, not its drawn shape.
                Dim radius As Double = Abs(Sqrt(poleInfo.areaObj.CalcArea / PI))
                formula = ld00119TranPublicModule.m_strDiameterKey + CTDbl(radius * 2 / 1000) _
                    + ld00119TranPublicModule.m_strHeight + CTDbl(poleInfo.height / 1000) _
                    + ld00119TranPublicModule.m_strDimension + CTDbl(usCGCondition / 1000) + "mm"
                ' Circumference uses 3.14 here, for example radius 200 and height 3000 give 200 *
                ' 3.14 * 2 * 3000 / 1000 / 1000 = 3.768.
                totaArea = radius * 3.14 * 2 * poleInfo.height / 1000 / 1000

            Case cstrPolyPole
                ' For a polygon the outline's total length stands in for the perimeter.
                Dim length As Double = poleInfo.areaObj.CalcLen
                formula = ld00119TranPublicModule.m_strLengthKey + CTDbl(length / 1000) _
                    + ld00119TranPublicModule.m_strHeight + CTDbl(poleInfo.height / 1000) _
                    + ld00119TranPublicModule.m_strDimension + CTDbl(usCGCondition / 1000) + "mm"
                totaArea = length * poleInfo.height / 1000 / 1000
            Case Else
                ' Unrecognised outlines report the non-standard-surface text as the formula and
                ' contribute zero, skipping every deduction below.
                formula = frmReportForm.m_strNonStdSurface
                Return 0
        End Select
        ' In this path the gross area computed above is only used for the formula prefix; the
        ' returned total is rebuilt from the solid's faces.
        If isSubSpecialCpt Then
            Dim solid As Solid = poleInfo.solid
            Dim vec As List(Of Face) = poleInfo.moduleFace
            If usisUltra Then
                ' The cut height is in millimetres and divided by 304.8 to get feet, the unit of
                ' Revit's internal coordinates; the plane's normal points up, so CutWithHalfSpace
                ' keeps the part of the solid above downHeight plus CGCondition.
                Dim pl As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (poleInfo.downHeight + PubModule.CGCondition) / 304.8))
                solid = BooleanOperationsUtils.CutWithHalfSpace(poleInfo.solid, pl)
                ' The stored moduleFace list belongs to the uncut solid, so the side faces are
                ' taken again from the cut one.
                vec = GetPoleMoudle(solid)
            End If

            Dim poleModuleInfo As PoleModuleInfo = GetPoleSubArea(solid, vec, poleInterElem, holeSolid, wallSideFace, col3DCheckId, calcItem)
            formula += ld00119TranPublicModule.m_strPoleMT + CTDbl(poleModuleInfo.InterMTJModule) _
                    + ld00119TranPublicModule.m_strPoleDL + CTDbl(poleModuleInfo.InterDLJCModule) _
                    + ld00119TranPublicModule.m_strPoleZD + CTDbl(poleModuleInfo.InterZDModule) _
                    + ld00119TranPublicModule.m_strPoleJS + CTDbl(poleModuleInfo.InterJSJModule) _
                    + ld00119TranPublicModule.m_strPoleJCL + CTDbl(poleModuleInfo.InterJCLModule) _
                    + ld00119TranPublicModule.m_strPoleTX + CTDbl(poleModuleInfo.InterTXJCModule) _
                    + ld00119TranPublicModule.m_strPoleSB + CTDbl(poleModuleInfo.InterSBJCModule) _
                    + ld00119TranPublicModule.m_strPoleZM + CTDbl(poleModuleInfo.InterZMModule) _
                    + ld00119TranPublicModule.m_strPole + CTDbl(poleModuleInfo.InterPoleModule) _
                    + frmReportForm.m_strTWallAreaKey + CTDbl(poleModuleInfo.InterTWallModule) _
                    + ld00119TranPublicModule.m_strGirder + CTDbl(poleModuleInfo.InterGirderModule) _
                    + ld00119TranPublicModule.m_strBoardModule + CTDbl(poleModuleInfo.InterBoardModule) _
                    + ld00119TranPublicModule.m_strStairsLandingKey + CTDbl(poleModuleInfo.InterStairsLandingModule) _
                    + EWDrawConversionLib.STBMCXConversionClass.m_strMCD + CTDbl(poleModuleInfo.InterMCDModule) _
                    + EWDrawConversionLib.STBMCXConversionClass.m_strLJY + CTDbl(poleModuleInfo.InterLJYModule)
                ' This assignment overwrites the geometric area, so the result is the sum of the
                ' fifteen category areas alone.
                totaArea = poleModuleInfo.InterMTJModule + poleModuleInfo.InterDLJCModule + poleModuleInfo.InterZDModule _
                            + poleModuleInfo.InterJSJModule + poleModuleInfo.InterJCLModule + poleModuleInfo.InterTXJCModule _
                            + poleModuleInfo.InterSBJCModule + poleModuleInfo.InterZMModule _
                            + poleModuleInfo.InterPoleModule + poleModuleInfo.InterTWallModule + poleModuleInfo.InterGirderModule _
                            + poleModuleInfo.InterBoardModule + poleModuleInfo.InterStairsLandingModule + poleModuleInfo.InterMCDModule + poleModuleInfo.InterLJYModule
            Else

                ' wallLineParam starts empty and is filled by the wall call, then handed to the
                ' girder and board call, so the two calls must keep this order.
                Dim wallLineParam As Collection = Nothing
                Dim remainArea As Double = 0
                ' Returns the deductible area, and through the ByRef remainArea returns the area
                ' added back for the listed template types.
                Dim moduleArea As Double = GetPoleModuleOverWallPoleArea(poleInfo, poleInterElem.colInterTWall,
                                                               poleInterElem.colInterPole, Nothing, False, False,
                                                               Nothing, usisUltra, PubModule.CGCondition,
                                                               wallLineParam, remainArea, col3DCheckId)

                Dim moduleGirderBoardAndStairLandingArea As Double = 0, moduleStairArea As Double = 0, moduleBtdArea As Double = 0,
                    moduleMCDArea As Double = 0, moduleLjyArea As Double = 0

                GetPoleModuleOverGirderAndBoardArea(poleInfo, mbGirderCondition, poleInterElem.colInterBoard, colGirderAndJCL, poleInterElem.colInterRFQGirder,
                                                    poleInterElem.colInterStairsLanding, False, False, usisUltra, PubModule.CGCondition, wallLineParam,
                                                     colLJCParam, Nothing,
                                                    moduleGirderBoardAndStairLandingArea, moduleStairArea, moduleBtdArea,
                                                    moduleMCDArea, moduleLjyArea, col3DCheckId)
                formula = formula + ld00119TranPublicModule.m_strPoleOverWallArea + CTDbl(remainArea / 1000 / 1000) + ld00119TranPublicModule.m_strEqualKey _
                    + CTDbl(moduleArea / 1000 / 1000) + ld00119TranPublicModule.m_strGirderOfWall + CTDbl(moduleStairArea / 1000 / 1000) _
                    + EWDrawConversionLib.STBMCXConversionClass.m_strMCD + CTDbl(moduleMCDArea / 1000 / 1000) + frmReportForm.m_strTStairs + CTDbl(moduleGirderBoardAndStairLandingArea / 1000 / 1000) _
                    + EWDrawConversionLib.STBMCXConversionClass.m_strLJY + CTDbl(moduleBtdArea / 1000 / 1000) + ld00119TranPublicModule.m_strStairsLandingKey + CTDbl(moduleLjyArea / 1000 / 1000)
                ' remainArea is added and every deduction subtracted, each converted from the raw
                ' product by dividing by 1000 twice.
                totaArea += remainArea / 1000 / 1000 - moduleArea / 1000 / 1000 - moduleStairArea / 1000 / 1000 - moduleMCDArea / 1000 / 1000 - moduleGirderBoardAndStairLandingArea / 1000 / 1000 - moduleBtdArea / 1000 / 1000 - moduleLjyArea / 1000 / 1000
            End If

        Return totaArea
    End Function

    '获取柱的侧面，去掉水平的平面（顶面、底面）
    '实体为空时返回空
    Private Function GetPoleMoudle(ByVal solid As Solid) As List(Of Face)
        ' A null solid yields Nothing, which the caller passes on unchanged as the face list.
        If solid Is Nothing Then Return Nothing
        Dim vec As New List(Of Face)
        '平面只保留非水平的面，非平面全部保留
        For Each face As Face In solid.Faces
            If TypeOf (face) Is PlanarFace Then
                Dim planar As PlanarFace = TryCast(face, PlanarFace)
                ' A planar face has one normal everywhere, so sampling it at the middle of the UV
                ' range is enough.
                Dim norm As XYZ = planar.ComputeNormal(New UV(0.5, 0.5))
                ' Normals within 0.00001 of straight up or straight down mark top and bottom
                ' faces, which are dropped.
                If Abs(norm.Z + 1) > 0.00001 AndAlso Abs(norm.Z - 1) > 0.00001 Then
                    vec.Add(face)
                End If
            Else
                vec.Add(face)
            End If
        Next
        Return vec
    End Function

    '计算柱扣除专胶墙面积
    '不考虑柱扣除专胶板面积等其他情况
    '-------------------------------------------------------------------------------------------
    Private Function GetPoleModuleOverWallPoleArea(ByVal poleInfo As PoleCalcInfo, ByVal colCrossWall As Collection,
                                         ByVal colCrossPole As Collection, ByVal colCrossQFG As Collection,
                                         ByVal isQWall As Boolean, ByVal isCalcEdgeOverlay As Boolean, ByVal wallGirderBoardLineParam As Collection, isUltra As Boolean, ultraCondition As Double,
                                         ByRef wallLineParam As Collection, ByRef PoleArea As Double,
                                         ByRef col3DCheckId As Collection) As Double
        ' This early exit happens before PoleArea is reset and before wallLineParam is created, so
        ' both keep whatever the caller passed in.
        If (colCrossWall Is Nothing OrElse colCrossWall.Count() = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count() = 0) Then Return 0
        Dim moduleArea As Double = 0
        PoleArea = 0
        ' CInt rounds the heights to whole numbers before the overlap test.
        Dim wallMinHeight As Integer = CInt(poleInfo.upHeight)
        Dim wallMaxHeight As Integer = CInt(poleInfo.downHeight)
        ' In the ultra case only the part above downHeight plus ultraCondition counts, for example
        ' downHeight 0, ultraCondition 3600 and upHeight 4500 give the range 3600 to 4500, while
        ' upHeight 3000 returns 0.
        If isUltra Then
            If wallMinHeight <= wallMaxHeight + ultraCondition Then
                Return 0
            Else
                wallMaxHeight = CInt(wallMaxHeight + ultraCondition)
            End If
        End If

        ' The collection is created here so the later girder and board calculation receives the
        ' same instance.
        If wallLineParam Is Nothing Then wallLineParam = New Collection
        '存放只计算长宽木工模板参数
        Dim col As New Collection
        col.Add("铁构模板", "铁构模板")
        col.Add("钢管排模板", "钢管排模板")

        '存放只计算长度的木工模板参数
        Dim lenCol As New Collection
        lenCol.Add("木工模板", "木工模板")
        lenCol.Add("凹圆槽模板", "凹圆槽模板")

        Dim layerCol As New Collection
        layerCol.Add("木构墙板", "木构墙板")
        layerCol.Add("PP板墙板", "PP板墙板")
        layerCol.Add("彩色钢板墙板", "彩色钢板墙板")
        layerCol.Add("鹰架模板", "鹰架模板")
        layerCol.Add("彩色钢板墙搁栅", "彩色钢板墙搁栅")
        layerCol.Add("钢管排搁栅", "钢管排搁栅")
        layerCol.Add("钢铁搭架", "钢铁搭架")
        layerCol.Add("钢铁平台", "钢铁平台")
        layerCol.Add("不锈钢花纹板墙板", "不锈钢花纹板墙板")
        layerCol.Add("塑钢窗墙板", "塑钢窗墙板")

        '处理柱子影线,得到各处的柱子面积，可以不是完整的一根柱子，
        '直接计算的是柱的宽度，对于长度需要计算多段线两个相邻点的距离，和多段线方向
        If poleInfo.areaObj Is Nothing Then Return (0)
        ' The outline is split into separate line objects so that each edge is matched against
        ' walls and columns on its own.
        Dim lineCollection As Collection = TransAreaobjToLineObj(poleInfo.areaObj)

        If lineCollection Is Nothing OrElse lineCollection.Count = 0 Then Return (0)
        For Each areaObj As GraphicsBlock In lineCollection
            ' The fixed argument 1 and isCalcEdgeOverlay are passed through as given; the result
            ' is a set of level lines for this edge that also extends wallLineParam.
            Dim lineClv As Collection = GetLevelLineGraphyWithWallPole(poleInfo, 1, areaObj, wallGirderBoardLineParam, colCrossWall, colCrossPole, isCalcEdgeOverlay, wallLineParam)
            Dim sortLevelClvCol As Collection = OrderLineGraphysByElevation(lineClv)
            If sortLevelClvCol Is Nothing Then Continue For
            For Each levellineClv As Collection In sortLevelClvCol
                If levellineClv.Count = 0 Then Continue For
                ' Each level line is flattened into four consecutive entries (graphic, upheight,
                ' downheight, element id), the layout that the clv loop below reads with a stride
                ' of 4.
                Dim newLineClv As New Collection
                For Each objPolyline As LevelLineGraphy In levellineClv
                    newLineClv.Add(objPolyline.lineGraphy)
                    newLineClv.Add(objPolyline.upheight)
                    newLineClv.Add(objPolyline.downheight)
                    newLineClv.Add(objPolyline.elem.Id.IntegerValue)
                Next
                Dim clv As Collection = Nothing
                GetOrderObjParamWithoutRepeat(areaObj, col, lenCol, layerCol, newLineClv, clv)
                If clv Is Nothing OrElse clv.Count <= 0 Then Continue For
                ' clv uses the same four-entry layout, so i is the graphic, i + 1 and i + 2 are
                ' the heights, and i + 3 is the element id.
                For i As Integer = 1 To clv.Count Step 4
                    ' An id of 0 has no element to look up, so the entry is skipped.
                    If clv.Item(i + 3) = 0 Then Continue For

                    ' The element's type name decides which total, if any, the length feeds; names
                    ' outside the branches below add nothing but are still recorded.
                    Dim type As String = ElevationLib.MemoryProperDataClass. _
                                                        GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(CInt(clv.Item(i + 3)))), PubModule.m_doc, "TypeId")
                    Dim isCross As Integer = 0
                    ' The contribution is the line length times the integer isCross that IsCross
                    ' sets, for example a length of 600 with isCross 3000 adds 1800000, which
                    ' calcPoleCGArea divides by 1000 twice to 1.8.
                    If BaseGraphy.IsCross(wallMinHeight, wallMaxHeight, CInt(clv.Item(i + 1)), CInt(clv.Item(i + 2)), isCross) Then
                        Dim length As Double = 0

                        If type = "铁构模板" OrElse type = "钢管排模板" Then
                            length = (CType(clv.Item(i), GraphicsBlock).CalcLen() * isCross)
                            PoleArea += length

                        ElseIf type = "木工模板" OrElse type = "凹圆槽模板" Then
                            ' When isQWall is set these two types are skipped entirely, including
                            ' the id record below.
                            If isQWall Then
                                Continue For
                            End If
                            length = (CType(clv.Item(i), GraphicsBlock).CalcLen() * isCross)
                            moduleArea += length
                        ElseIf type = "木构墙板" OrElse type = "PP板墙板" Then
                            length = (CType(clv.Item(i), GraphicsBlock).CalcLen() * isCross)
                            moduleArea += length
                        End If
                        ' col3DCheckId must already exist; keying by the id text keeps each
                        ' element once and avoids the exception a duplicate key would raise.
                        If Not col3DCheckId.Contains(clv.Item(i + 3).ToString) Then
                            col3DCheckId.Add(clv.Item(i + 3), clv.Item(i + 3).ToString)
                        End If
                    End If
                Next
            Next
        Next
        ' Only the deductible total is returned; the added-back total leaves through PoleArea.
        Return moduleArea
    End Function

#End Region
End Class
