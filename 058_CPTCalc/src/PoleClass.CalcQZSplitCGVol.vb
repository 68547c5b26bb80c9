' Works out the rendered volume of a pole's zone above a height threshold by splitting that zone
' into horizontal bands of fixed height and writing a formula and a total into a CalcResult. It
' adds one private method to the partial PoleClass and relies on class state set elsewhere
' (CurGraphy, strAreaType, curEle, zcDownHeight, upheight, downHeight, isGenericModel and the
' threshold fields). Each band's volume comes either from slicing the Revit solid and measuring
' what intersects it, or from the plan outline with wall and board deductions. Every deduction
' found is gathered in one collection that is passed to the deduction check at the end.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CADLib.EleInfo
Imports CADLib.EntryClass
Imports CptLib
Imports CPTCalc.AddArea
Imports RevitLib.RevitVersionClass
Imports beldara
Partial Public Class PoleClass
    Inherits BaseGraphy
#Region"字段"
    '区域类型
#End Region

#Region"计算轴区域抹灰分层求体积"

    ''' <summary>
    ''' Lengths are in millimetres: heights become Revit's internal feet through /304.8, lengths
    ''' become metres through /1000, and volumes become cubic metres through /1000/1000/1000.
    ''' calcResult is ByRef, so its formula, result, remark and characteristic are written in place.
    ''' </summary>
    Private Sub CalcQZSplitCGVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal zcHeight As Double,
                                 ByVal isSubSpecialCpt As Boolean, ByVal isDedXG As Boolean, ByVal poleInterElem As PoleVolInterElem,
                                 ByVal CGVolMethod As CalcMethod, CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal uscurXGAreaObj As GraphicsBlock,
                                 ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' In reference mode nothing is computed, and the deduction check at the end is skipped as
        ' well.
        If CGVolMethod.mode = Mode_Reference Then Exit Sub

        ' This runs before the thresholds CGCondition and ZJCCondition are compared below, for the
        ' current zcHeight.
        GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)

        ' One collection is shared by every band, so deductions gathered in each pass reach the
        ' single check at the end.
        Dim ColDedc As New Collection '柱子扣减集合
        Dim upCount As Integer = 0
        Dim areaCurArea As Double = 0
        ' When the height does not exceed the threshold, no band is computed, but the deduction
        ' check still runs.
        If zcHeight > CGCondition Then
            ' upCount changes only through GetAddfloor. If ZJCCondition is not positive, upCount
            ' stays 0, the loop never runs and the formula and result are left untouched.
            If ZJCCondition > 0 Then
                calcResult.remark += GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, upCount) + "; "
                calcResult.characteristic = characteristic & "加楼层：" & upCount & ";"
            End If
            For ij = 1 To upCount
                ' Bands start at the threshold above zcDownHeight and step by ZJCCondition, and
                ' the last band ends at upheight. Example: zcDownHeight 0, CGCondition 3600,
                ' ZJCCondition 1200, upCount 3 and upheight 6500 give 3600–4800, 4800–6000 and
                ' 6000–6500.
                Dim downh As Double = zcDownHeight + CGCondition + (ij - 1) * ZJCCondition
                Dim upH As Double = If(ij = upCount, upheight, zcDownHeight + CGCondition + ij * ZJCCondition)
                ' Assigning to an Integer rounds the band height to whole millimetres.
                Dim curHeight As Integer = upH - downh
                Dim curComment As String
                Dim curVol As Double
                If isSubSpecialCpt OrElse isGenericModel Then
                    ' CutWithHalfSpace keeps the part of the solid on the side the plane normal
                    ' points to. A downward normal at upH keeps what lies below the band top.
                    Dim curPlane As Plane = NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, upH / 304.8))
                    Dim newSolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, curPlane)
                    Dim downPlane As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, downh / 304.8))
                    ' The upward normal at downh then keeps what lies above the band bottom,
                    ' leaving only this band's slice.
                    newSolid = BooleanOperationsUtils.CutWithHalfSpace(newSolid, downPlane)
                    ' The slice is measured against the pole's intersecting members. Any
                    ' deductions found are added to ColDedc.
                    Dim curInterElem As PoleVolInfo = GetPoleSubVol(newSolid, isDedXG, poleInterElem, ColDedc, countItem)
                    Select Case strAreaType
                        Case AreaType_Square
                            Dim maxWidth As Double = 0
                            Dim maxHeight As Double = 0
                            CalcArea(CurGraphy, maxWidth, maxHeight, 0)
                            curComment = "面积：" & CTDbl(maxWidth / 1000) & "*" & CTDbl(maxHeight / 1000) & "*" & CTDbl(curHeight / 1000) & "; "
                            ' Gross volume is the bounding width times depth from CalcArea times
                            ' the band height. Example: 600 × 600 × 1200 mm gives 0.432 m³.
                            curVol = maxWidth * maxHeight * curHeight / 1000 / 1000 / 1000
                        Case AreaType_Circle
                            ' The radius is derived back from the outline area as sqrt(A/π), and
                            ' the volume then uses 3.14 for π.
                            Dim tempRadis As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                            curComment = "半径=" & CTDbl(tempRadis / 1000) & ";半径=" & CTDbl(tempRadis / 1000) & ";高度=" & CTDbl(curHeight / 1000) & "; "
                            curVol = tempRadis * tempRadis * 3.14 * curHeight / 1000 / 1000 / 1000
                        Case AreaType_Area
                            Dim maxArea As Double = CurGraphy.CalcArea()
                            curComment = "面积：" & CTDbl(maxArea / 1000 / 1000) & "*" & CTDbl(curHeight / 1000) & "; "
                            curVol = maxArea * curHeight / 1000 / 1000 / 1000
                        Case Else
                            curComment = "未获取到区域类型，无法计算体积; "
                            curVol = 0
                    End Select
                    ' The text lists each intersected volume in cubic metres, without minus signs,
                    ' after the gross expression.
                    curComment &= "预缩墙混凝土柱子：" & CTDbl(curInterElem.InterYZZVol / 1000 / 1000 / 1000) _
                            & "柱帽：" & CTDbl(curInterElem.InterYZLVol / 1000 / 1000 / 1000) _
                            & "墙帽：" & CTDbl(curInterElem.InterYZQVol / 1000 / 1000 / 1000) _
                            & "内圆：" & CTDbl(curInterElem.InterYZNEQVol / 1000 / 1000 / 1000) _
                            & "按边：" & CTDbl(curInterElem.InterYZBVol / 1000 / 1000 / 1000) _
                            & "腰头按边：" & CTDbl(curInterElem.InterYZYTBVol / 1000 / 1000 / 1000) _
                            & "宽头按边：" & CTDbl(curInterElem.InterYZKTBVol / 1000 / 1000 / 1000) _
                            & "龙头：" & CTDbl(curInterElem.InterYZLTVol / 1000 / 1000 / 1000) _
                            & "圈梁：" & CTDbl(curInterElem.InterXGVol / 1000 / 1000 / 1000) _
                            & "马头墙：" & CTDbl(curInterElem.InterMTJVol / 1000 / 1000 / 1000) _
                            & "导梁接插：" & CTDbl(curInterElem.InterDLJCVol / 1000 / 1000 / 1000) _
                            & "支墩；" & CTDbl(curInterElem.InterZDVol / 1000 / 1000 / 1000) _
                            & "节省筋：" & CTDbl(curInterElem.InterJSJVol / 1000 / 1000 / 1000) _
                            & "加筋肋：" & CTDbl(curInterElem.InterJCLVol / 1000 / 1000 / 1000) _
                            & "铁锚接插：" & CTDbl(curInterElem.InterTXJCVol / 1000 / 1000 / 1000) _
                            & "上薄接插：" & CTDbl(curInterElem.InterSBJCVol / 1000 / 1000 / 1000) _
                            & "桩帽：" & CTDbl(curInterElem.InterZMVol / 1000 / 1000 / 1000) _
                            & "柱：" & CTDbl(curInterElem.InterPoleVol / 1000 / 1000 / 1000) _
                            & "T形墙：" & CTDbl(curInterElem.InterTWallVol / 1000 / 1000 / 1000) _
                            & "梁：" & CTDbl(curInterElem.InterGirderVol / 1000 / 1000 / 1000) _
                            & "人防墙梁：" & CTDbl(curInterElem.InterRFQGirderVol / 1000 / 1000 / 1000) _
                            & "腰梁：" & CTDbl(curInterElem.InterBoardVol / 1000 / 1000 / 1000) _
                            & "闷头板：" & CTDbl(curInterElem.InterMCDVol / 1000 / 1000 / 1000) _
                            & "清理口：" & CTDbl(curInterElem.InterQLVol / 1000 / 1000 / 1000)

                    ' Every volume listed in the text above is subtracted here, so a new member
                    ' type must be added to both places.
                    curVol -= (curInterElem.InterYZZVol + curInterElem.InterYZLVol + curInterElem.InterYZQVol _
                            + curInterElem.InterYZNEQVol + curInterElem.InterYZBVol + curInterElem.InterYZYTBVol _
                            + curInterElem.InterYZKTBVol + curInterElem.InterYZLTVol + curInterElem.InterMTJVol _
                            + curInterElem.InterDLJCVol + curInterElem.InterZDVol + curInterElem.InterJSJVol _
                            + curInterElem.InterJCLVol + curInterElem.InterTXJCVol + curInterElem.InterSBJCVol _
                            + curInterElem.InterZMVol + curInterElem.InterPoleVol + curInterElem.InterTWallVol _
                            + curInterElem.InterGirderVol + curInterElem.InterXGVol _
                            + curInterElem.InterBoardVol _
                            + curInterElem.InterMCDVol _
                            + curInterElem.InterRFQGirderVol _
                            + curInterElem.InterQLVol) / 1000 / 1000 / 1000
                Else
                    Dim listSubObj As New List(Of OverObjClass)
                    ' The area object is passed as an overlap object for the wall and board
                    ' queries. Its area is subtracted from the plan area below. If it is Nothing,
                    ' areaCurArea stays 0.
                    If uscurXGAreaObj IsNot Nothing Then
                        Dim tempObj As New OverObjClass With {.obj = uscurXGAreaObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                        listSubObj.Add(tempObj)
                        areaCurArea = uscurXGAreaObj.CalcArea
                    End If
                    Dim interYZZVol As Double = 0
                    Dim interYZLVol As Double = 0
                    Dim interYZQVol As Double = 0
                    Dim interMTJVol As Double = 0 '马头墙扣减体积
                    Dim interGirderVol As Double = 0 '铁锚圈梁扣减体积
                    Dim interYZNEQVol As Double = 0
                    ' The five wall and cap volumes it produces are used as point deductions in
                    ' the formulas below. The same ColDedc collects their deductions.
                    GetPoleWallVolume(curEle, CurGraphy, upH, downh,
                                      poleInterElem.colInterYZZ, poleInterElem.colInterYZL, poleInterElem.colInterYZQ, Nothing, Nothing, listSubObj, interYZZVol, interYZLVol, interYZQVol, 0, 0, ColDedc, interMTJVol,
                                      poleInterElem.colInterYZB, interYZNEQVol)
                    Dim coldedcCYHCBoardVol As Double = 0
                    ' The returned value is used as a thickness, not a volume. It is subtracted
                    ' from the band height and shown divided by 1000 only once.
                    Dim interBoardVol As Double = GetPoleBoardAverPly(curEle, CurGraphy, upH, downh, poleInterElem.colInterBoard, Nothing, Nothing, listSubObj, coldedcCYHCBoardVol, 0, 0, 0, ColDedc)
                    Select Case strAreaType
                        Case AreaType_Square
                            Dim maxWidth As Double = 0
                            Dim maxHeight As Double = 0
                            CalcArea(CurGraphy, maxWidth, maxHeight, 0)
                            curComment = "面积：" & CTDbl(maxWidth / 1000) & "*" & CTDbl(maxHeight / 1000) & "圈梁：" & CTDbl(areaCurArea / 1000 / 1000) & "=" & CTDbl(curHeight / 1000) _
                                    & "-扣减板平均厚度：" & CTDbl(interBoardVol / 1000) _
                                    & "-扣减预缩墙混凝土柱子体积：" & CTDbl(interYZZVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩带墙帽混泥土柱帽体积：" & CTDbl(interYZLVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩墙墙帽混凝土墙帽体积：" & CTDbl(interYZQVol / 1000 / 1000 / 1000) _
                                    & "-扣减内圆体积：" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) _
                                    & "-扣减马头墙体积：" & CTDbl(interMTJVol / 1000 / 1000 / 1000) _
                                    & "-扣减铁锚圈梁体积：" & CTDbl(interGirderVol / 1000 / 1000 / 1000)
                            ' Net volume is (plan area − area object) × (band height − board
                            ' thickness) − the other deductions. Example: 600 × 600, no area
                            ' object, a 1200 band, a 120 board and no other deductions give 360000
                            ' × 1080 = 0.3888 m³.
                            curVol = ((maxWidth * maxHeight - areaCurArea) * (curHeight - interBoardVol) - interYZZVol - interYZLVol - interMTJVol - interYZQVol - interGirderVol - interYZNEQVol) / 1000 / 1000 / 1000
                        Case AreaType_Circle
                            Dim tempRadis As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                            curComment = "半径=" & CTDbl(tempRadis / 1000) & ";半径=" & CTDbl(tempRadis / 1000) & "-抹灰面积：" & CTDbl(areaCurArea / 1000 / 1000) & "=" & CTDbl(curHeight / 1000) _
                                    & "-扣减板平均厚度：" & CTDbl(interBoardVol / 1000) _
                                    & "-扣减预缩墙混凝土柱子体积：" & CTDbl(interYZZVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩带墙帽混泥土柱帽体积：" & CTDbl(interYZLVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩墙墙帽混凝土墙帽体积：" & CTDbl(interYZQVol / 1000 / 1000 / 1000) _
                                    & "-扣减内圆体积：" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) _
                                    & "-扣减马头墙体积：" & CTDbl(interMTJVol / 1000 / 1000 / 1000) _
                                    & "-扣减铁锚圈梁体积：" & CTDbl(interGirderVol / 1000 / 1000 / 1000)
                            ' The circle uses the same net formula, with the plan area taken as
                            ' radius² × 3.14.
                            curVol = ((tempRadis * tempRadis * 3.14 - areaCurArea) * (curHeight - interBoardVol) - interYZZVol - interYZLVol - interMTJVol - interYZQVol - interGirderVol - interYZNEQVol) / 1000 / 1000 / 1000
                        Case AreaType_Area
                            Dim maxArea As Double = CurGraphy.CalcArea()
                            curComment = "面积：" & CTDbl(maxArea / 1000 / 1000) & "圈梁：" & CTDbl(areaCurArea / 1000 / 1000) & "=" & CTDbl(curHeight / 1000) _
                                    & "-扣减板平均厚度：" & CTDbl(interBoardVol / 1000) _
                                    & "-扣减预缩墙混凝土柱子体积：" & CTDbl(interYZZVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩带墙帽混泥土柱帽体积：" & CTDbl(interYZLVol / 1000 / 1000 / 1000) _
                                    & "-扣减预缩墙墙帽混凝土墙帽体积：" & CTDbl(interYZQVol / 1000 / 1000 / 1000) _
                                    & "-扣减内圆体积：" & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) _
                                    & "-扣减马头墙体积：" & CTDbl(interMTJVol / 1000 / 1000 / 1000) _
                                    & "-扣减铁锚圈梁体积：" & CTDbl(interGirderVol / 1000 / 1000 / 1000)
                            ' The free-form outline uses its exact area from CalcArea in the same
                            ' net formula.
                            curVol = ((maxArea - areaCurArea) * (curHeight - interBoardVol) - interYZZVol - interYZLVol - interMTJVol - interYZQVol - interGirderVol - interYZNEQVol) / 1000 / 1000 / 1000
                        Case Else
                            curComment = "未获取到区域类型，无法计算体积; "
                            curVol = 0
                    End Select
                End If
                ' Each band is weighted by its index. With band volumes v1, v2 and v3 the total is
                ' v1 + 2·v2 + 3·v3, and the text shows the multiplier.
                curComment = "(" & curComment & ")*" & ij
                curVol = curVol * ij
                ' The first band overwrites any earlier formula and result, and later bands are
                ' appended with a comma and summed.
                If ij = 1 Then
                    calcResult.formula = curComment
                    calcResult.result = curVol
                Else
                    calcResult.formula += "," & curComment
                    calcResult.result += curVol
                End If
            Next
        End If
        ' This runs whenever the method has not exited in reference mode, even when no band was
        ' computed, using the deductions ColDedc gathered from all bands.
        GetDedectionsCheckContent(curEle, ColDedc, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region

End Class
