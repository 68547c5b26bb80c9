' Computes volume results for the element held in curEle and writes them into shared fields and a
' CalcResult. Calc works out the element's elevations, support heights, slant, section, angle and
' angle-based remark texts, then dispatches on the component class to a class-specific routine.
' CalcGZZMYCSplitCGVol takes the part of the element above a height limit and splits it into extra
' layers of fixed thickness. It measures each layer's net volume after deducting intersecting
' components and sums the layers, each weighted by its index, into the result and a readable
' formula. The remark helpers turn a ";"-separated list of angle bounds from the floor parameters
' into range text for the element's angle. Calc must reset the collections and set strAreaType and
' ang before the helpers that read them run.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CadFunc
Imports Autodesk.Revit.DB.Area
Imports CadLib.CommandClass
Imports Graphics2DLib
Imports DBProcessCls
Imports CadLib.Equation
Imports GraphicsMathLib
Imports CadLib.MathClass
Imports CptLib.CalcClass

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "Function"

    '        得到高度条件和附加层厚度
    Private Sub CalcGZZMYCSplitCGVol(ByVal elem As Autodesk.Revit.DB.Element, ByVal cursolid As Autodesk.Revit.DB.Solid, ByVal poleAreaGraphy As CadLib.GraphicsBlock,
                     ByVal colGZZMYCParam As Microsoft.VisualBasic.Collection, ByVal zcHeight As Double, ByVal isSubSpecialCpt As Boolean, ByVal isDedXG As Boolean, ByVal isHave As Boolean, ByVal poleInterElem As PoleVolInterElem,
                     ByVal CGVolMethod As CptLib.CalcMethod, ByVal CGAddFloorMethod As CptLib.CalcMethod, ByVal CGSplitMethod As CptLib.CalcMethod, ByVal isReal As Boolean,
                     ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' With the "分层量" mode this method returns at once, leaving calcResult untouched and also
        ' skipping the deduction check at the end.
        If CGVolMethod.mode = "分层量" Then
            Exit Sub
        End If
        ' CGCondition (the height limit) and ZJCCondition (the extra-layer thickness) are chosen
        ' for this zcHeight from JLCGConditions and JLZJCConditions; everything below reads them.
        Call BaseGraphy.GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        '不同强度构件的界限，计算出高度界限和附加层厚度
        Dim colStr As New Collection
        ' addNum stays 0 unless the GetAddfloor call changes it. So when zcHeight does not exceed
        ' CGCondition, or ZJCCondition is not positive, no layer runs and formula and result keep
        ' their incoming values.
        Dim addNum As Integer = 0
        If zcHeight > CGCondition Then
            If ZJCCondition > 0 Then
                ' The GetAddfloor text is appended to any existing remark with a trailing "，". The
                ' characteristic is rebuilt from the characteristic argument, not from the
                ' previous calcResult value.
                calcResult.remark = calcResult.remark & GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloorMethod.mode, addNum) & "，"
                calcResult.characteristic = characteristic & "附加" & addNum & "层"
            End If
            For i As Integer = 1 To addNum
                ' Layer i is ZJCCondition millimetres thick and the first starts at zcDownHeight +
                ' CGCondition; the last layer always runs up to upheight. Example: zcDownHeight 0,
                ' CGCondition 3600, ZJCCondition 1000 and addNum 3 give 3600–4600, 4600–5600 and
                ' 5600–upheight.
                Dim downheight0 = zcDownHeight + CGCondition + (i - 1) * ZJCCondition
                Dim upheight0 = If(i = addNum, upheight, zcDownHeight + CGCondition + i * ZJCCondition)
                Dim allVol As Double = 0, interZdVol As Double = 0, interMtjVol As Double = 0, interDlJcVol As Double = 0
                Dim interJcLVol As Double = 0, interJsjVol As Double = 0, interTxJcVol As Double = 0
                Dim interSbJcVol As Double = 0, interZmVol As Double = 0, interCgBMPVol As Double = 0, interYZBVol As Double = 0, interPoleVol As Double = 0
                Dim interGirderVol As Double = 0, interBoardVol As Double = 0, allBoardVol As Double = 0, interTWallVol As Double = 0, interMCDVol As Double = 0, interQLVol As Double = 0
                Dim interYZZVol As Double = 0.0, interYZQVol As Double = 0.0, interYZLVol As Double = 0.0
                ' A layer is measured either by slicing the real solid or by summing stored plan
                ' areas over clipped height ranges. In the solid branch interYZQVol, interYZBVol
                ' and interCgBMPVol stay 0.
                If isReal OrElse isSubSpecialCpt Then
                    ' Revit geometry is in feet, so the millimetre heights are divided by 304.8.
                    ' CutWithHalfSpace keeps the side the plane normal points to: the downward
                    ' normal at upheight0 keeps what lies below, and the upward normal at
                    ' downheight0 then keeps what lies above, leaving just this layer.
                    Dim cuttingPlane1 As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, upheight0 / 304.8))
                    Dim interSolid As Autodesk.Revit.DB.Solid = Autodesk.Revit.DB.BooleanOperationsUtils.CutWithHalfSpace(cursolid, cuttingPlane1)
                    Dim cuttingPlane2 As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, downheight0 / 304.8))
                    interSolid = Autodesk.Revit.DB.BooleanOperationsUtils.CutWithHalfSpace(interSolid, cuttingPlane2)
                    Dim poleSubVol = GetPoleSubVol(interSolid, isDedXG, poleInterElem, colStr, countItem)
                    ' Multiplying by 304.8 three times turns cubic feet back into cubic
                    ' millimetres; a cut that yields no solid counts as 0.
                    allVol = If(interSolid Is Nothing, 0, interSolid.Volume * 304.8 * 304.8 * 304.8)
                    interZmVol = poleSubVol.InterZMVol : interZdVol = poleSubVol.InterZDVol : interTxJcVol = poleSubVol.InterTXJCVol : interMtjVol = poleSubVol.InterMTJVol
                    interDlJcVol = poleSubVol.InterDLJCVol : interJsjVol = poleSubVol.InterJSJVol : interSbJcVol = poleSubVol.InterSBJCVol
                    interJcLVol = poleSubVol.InterJCLVol : interPoleVol = poleSubVol.InterPoleVol : interGirderVol = poleSubVol.InterGirderVol : interBoardVol = poleSubVol.InterBoardVol : interTWallVol = poleSubVol.InterTWallVol : interMCDVol = poleSubVol.InterMCDVol : interQLVol = poleSubVol.InterQLVol
                    interYZZVol = poleSubVol.InterYZZVol : interYZLVol = poleSubVol.InterYZLVol
                Else
                    Dim listOverObj As List(Of CptLib.OverObjClass) = Nothing
                    ' Both calls receive this layer's bounds and the element's intersecting
                    ' collections and hand back deduction volumes through the local variables.
                    ' They share listOverObj, and colStr is the same collection for every layer
                    ' and for the final deduction check.
                    Call GetGZZMYCWallVolume(curEle, colGZZMYCParam, upheight0, downheight0, poleInterElem.colInterYZZ, poleInterElem.colInterYZL, poleInterElem.colInterYZQ, poleInterElem.colInterTWall, listOverObj,
                                             interYZZVol, interYZLVol, interYZQVol, interTWallVol, colStr, interYZBVol, poleInterElem.colInterYZB, interCgBMPVol)
                    Call GetPoleBoardAver(curEle, poleAreaGraphy, isHave, colGZZMYCParam, upheight0, downheight0, poleInterElem.colInterBoard,
                                          poleInterElem.colInterGirder, poleInterElem.listInterRFQGirder, colPole, poleInterElem.colInterMCD, poleInterElem.colInterQL, listOverObj, interBoardVol, interGirderVol, allBoardVol, interMCDVol, interPoleVol, interQLVol, colStr)
                    '遍历所需计算的立柱
                    For Each cgParam As LevelAreaGraphy In colGZZMYCParam
                        ' Each stored range is clipped to the layer and ranges wholly outside it
                        ' are skipped. Example: a range 3000–5000 against the layer 4600–5600 adds
                        ' CalcArea × 400.
                        Dim tmpupheight As Double = cgParam.upheight
                        Dim tmpdownheight As Double = cgParam.downheight
                        If tmpupheight < downheight0 OrElse tmpdownheight > upheight0 Then
                            Continue For
                        End If
                        If tmpdownheight < downheight0 Then tmpdownheight = downheight0
                        If tmpupheight > upheight0 Then tmpupheight = upheight0
                        allVol += cgParam.areaGraphy.CalcArea * (tmpupheight - tmpdownheight)
                    Next
                End If


                ' Every volume is shown in m³ (mm³ divided by 1000 three times). The terms follow
                ' the subtraction in LBV below, so the two expressions must be edited together.
                Dim LBP As String = "剪力墙总体积'" & CTDbl(allVol / 1000 / 1000 / 1000) &
                    "'-边玉柱体积'" & CTDbl(interYZZVol / 1000 / 1000 / 1000) &
                    "'-边玉梁体体积'" & CTDbl(interYZLVol / 1000 / 1000 / 1000) &
                    "'-异形体积'" & CTDbl(interYZQVol / 1000 / 1000 / 1000) &
                    "'-边玉球体积'" & CTDbl(interCgBMPVol / 1000 / 1000 / 1000) &
                    "'-边玉板体积'" & CTDbl(interYZBVol / 1000 / 1000 / 1000) &
                    "'-柱中至柱下体积'" & CTDbl(interZdVol / 1000 / 1000 / 1000) &
                    "'-连梁体积'" & CTDbl(interMtjVol / 1000 / 1000 / 1000) &
                    "'-独立基础体积'" & CTDbl(interDlJcVol / 1000 / 1000 / 1000) &
                    "'-条形基础体积'" & CTDbl(interTxJcVol / 1000 / 1000 / 1000) &
                    "'-基础梁体积'" & CTDbl(interJcLVol / 1000 / 1000 / 1000) &
                    "'-集水井体积'" & CTDbl(interJsjVol / 1000 / 1000 / 1000) &
                    "'-设备基础体积'" & CTDbl(interSbJcVol / 1000 / 1000 / 1000) &
                    "'-柱帽体积'" & CTDbl(interZmVol / 1000 / 1000 / 1000) &
                    "'-T形墙体积'" & CTDbl(interTWallVol / 1000 / 1000 / 1000) &
                    "'-梁体积'" & CTDbl(interGirderVol / 1000 / 1000 / 1000) &
                    "'-板总体积'" & CTDbl(allBoardVol / 1000 / 1000 / 1000) &
                    "'-顶板加边体积'" & CTDbl(interBoardVol / 1000 / 1000 / 1000) &
                    "'-综合管廊体积'" & CTDbl(interMCDVol / 1000 / 1000 / 1000) &
                    "'-匹配体积'" & CTDbl(interPoleVol / 1000 / 1000 / 1000) &
                    "'-圈梁体积'" & CTDbl(interQLVol / 1000 / 1000 / 1000)
                ' Net layer volume in m³: the total minus each deduction. allBoardVol and
                ' interBoardVol are both subtracted.
                Dim LBV As Double = (allVol - interYZZVol - interYZLVol - interYZBVol - interYZQVol - interCgBMPVol - interZmVol - interZdVol - interTWallVol - interGirderVol - allBoardVol - interBoardVol - interMCDVol - interPoleVol - interQLVol - interMtjVol - interDlJcVol - interTxJcVol - interJcLVol - interJsjVol - interSbJcVol) / 1000 / 1000 / 1000

                LBP = "(" & LBP & "',分-" & i
                ' Each layer's net volume is weighted by its index, so higher layers count more. A
                ' net 0.5 m³ in layer 2 adds 1.0 to the result.
                LBV *= i
                ' The first layer replaces any formula and result calcResult carried in; each
                ' later layer adds a new line and adds to the sum.
                If i = 1 Then
                    calcResult.formula = LBP
                    calcResult.result = LBV
                Else
                    calcResult.formula += vbCrLf & LBP
                    calcResult.result += LBV
                End If
            Next
        End If
        ' Runs once after all layers, using the colStr entries gathered across them.
        Call GetDedectionsCheckContent(curEle, colStr, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Order matters here: the collections are reset before intersecting elements are gathered,
    ''' strAreaType is set before the slanted section is read, and ang is set before the remark
    ''' texts are built.
    ''' </summary>
    Public Overrides Sub Calc()
        ' Stops before any field is reset when ClassifyError reports a problem for this element
        ' and class.
        If ClassifyError(curEle, curValue.cptClass) = True Then Exit Sub
        Call SetPosValue(True)
        isGenericModel = False      '非常规模型
        '20171106 采用新的计算方法计算材料 针对所有构件，增加内部成员属性，收集相交的其他构件
        Call InitIntersectComponent()
        '20181020 新增当前立柱下的所有子立柱集合
        Call GetAllPoleInterElems(curEle.Document, curEle)
        ' Fills upheight and downHeight; their difference is the vertical height, which a slanted
        ' element later replaces.
        Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, curEle, upheight, downHeight) '获取柱的上下位置
        height = upheight - downHeight
        '柱帽的高程不同处理
        If curValue.cptClass <> "圈梁" Then
            ' For "圈梁" none of the zc heights are assigned here, so zcHeight and zcHeightQD are
            ' computed from whatever the fields already hold.
            If curValue.cptClass = "支墩" Then
                ' "支墩" measures from the pole-hat support point, and other classes from the column
                ' support point. The QD variants give a separate upper elevation that is used only
                ' for zcHeightQD.
                zcDownHeight = Elevation.GetPoleHatSupportingPointElevation(PubModule.m_doc, curEle, listProjectLevel, colPole, colFloor)
                zcUpHeight = GetZcPoleHatUpHeight(curEle, listProjectLevel)
                zcUpHeightQD = GetZcPoleHatUpHeightQD(curEle, listProjectLevel)
            Else
                zcDownHeight = Elevation.GetColumnSupportingPointElevation(PubModule.m_doc, PubModule.m_app, curEle, listProjectLevel, colFloor, colMtj)
                zcUpHeight = GetZcPoleUpHeight(curEle, colFloor, listProjectLevel)
                zcUpHeightQD = GetZcPoleUpHeightQD(curEle, colFloor, listProjectLevel)
            End If
        End If
        ' zcHeight and zcHeightQD share the same lower elevation, zcDownHeight, and differ only in
        ' their upper elevation.
        zcHeight = zcUpHeight - zcDownHeight
        zcHeightQD = zcUpHeightQD - zcDownHeight
        ' Must be set before GetSlantedPoleSectionParam, which branches on strAreaType.
        strAreaType = PoleBase.GetElemAreaType(PubModule.m_doc, curEle)
        ' Slanted is assigned only for FamilyInstance elements; any other element keeps the
        ' earlier value of the field.
        If TypeOf curEle Is Autodesk.Revit.DB.FamilyInstance Then
            Slanted = CType(curEle, Autodesk.Revit.DB.FamilyInstance).IsSlantedColumn
        End If
        If Slanted Then
            ' For a slanted element the height is the location curve length in millimetres,
            ' rounded to a whole number by CInt, instead of the vertical difference.
            height = CInt((CType(curEle.Location, Autodesk.Revit.DB.LocationCurve)).Curve.Length * 304.8)
            Call GetSlantedPoleSectionParam(curEle, SlantedPoleWidth, SlantedPoleHeight, SlantedPoleRadius, SlantedPolePerimeter, SlantedPoleArea)
            TopFlat = IsTopFlat(curEle, CurGraphy)
        End If
        ' The three remark calls below read ang and return an empty string when it is 0 or
        ' negative.
        ang = GetPoleAngle(curEle)
        ' Any Rule other than "清单增加" reads the calcCondition filter; "清单增加" reads calcConditionQD.
        templeteRemark = GetPoleTempleteRemark("依附增加")
        templeteRemarkQD = GetPoleTempleteRemark("清单增加")
        volRemark = GetPoleVolumeRemark()
        isPoleAmountByHeight = IsMajorComponentMouldAmountByBraceHeight(curEle.Document, curEle)
        ' Component classes not listed here get no calculation from this method.
        Select Case curValue.cptClass
            Case "框架柱"
                Call CalcKJZ()
            Case "构造柱"
                Call CalcGZZ()
            Case "带式条形墩"
                Call CalcQZ()
            Case "支墩"
                Call CalcZM()
            Case "砖柱"
                Call CalcQTZ()
            Case "圈梁"
                Call CalcYZZ()
        End Select
    End Sub

    ''' <summary>
    ''' Each Calc run starts with new empty collections, so components gathered for an earlier
    ''' element are not carried over. colRFQPole and colRFQGirder are typed lists rather than
    ''' Collections.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colYZZ = New Collection
        colYZQ = New Collection
        colYZNEQ = New Collection
        colYZB = New Collection
        colYZYTB = New Collection
        colYZKTB = New Collection
        colYZLT = New Collection
        colPole = New Collection
        colPole1 = New Collection
        colPole2 = New Collection
        colKQPole1 = New Collection
        colKQPole2 = New Collection
        colKPole1 = New Collection
        colKPole2 = New Collection
        colQPole1 = New Collection
        colQPole2 = New Collection
        colFloor = New Collection
        colWall = New Collection
        colTwall = New Collection
        colQwall = New Collection
        colGirder = New Collection
        colLB = New Collection
        colDLJC = New Collection
        colMtj = New Collection
        colJCL = New Collection
        colQFGCT = New Collection
        colStairsLanding = New Collection
        colMCD = New Collection
        colLJY = New Collection
        colQl = New Collection
        colZM = New Collection '柱帽
        colZM1 = New Collection
        colZM2 = New Collection
        colXG = New Collection
        colZD = New Collection
        colKQPole = New Collection '框剪柱
        colQTPole = New Collection '砖柱
        colGl = New Collection
        colYD = New Collection
        colRFQPole = New List(Of PoleInfo)   '均分量 柱上方梁支撑点集合
        colRFQGirder = New List(Of GirderInfo)   '均分量 梁支座集合

        colJsj = New Collection
        colTxjc = New Collection
        colSbjc = New Collection '设备基础
        colKPole = New Collection '框架柱
        colQPole = New Collection
        colGPole = New Collection '构造柱
        colYZL = New Collection
    End Sub


    '计算斜柱的截面参数
    Private Sub GetSlantedPoleSectionParam(ByVal elem As Autodesk.Revit.DB.Element, ByRef poleWidth As Double, ByRef poleHeight As Double, ByRef poleRadius As Double, ByRef polePerimeter As Double, ByRef poleArea As Double)
        ' The profile comes from the element's type (GetTypeId), not from the placed instance. If
        ' there is no profile or no graphy, every ByRef output keeps its incoming value.
        Dim colBottomEdge As Collection = RevitGeometryLib.GeometryGraphy.GetBottomEdgeFromInstance(PubModule.m_doc, PubModule.m_app, PubModule.m_doc.GetElement(elem.GetTypeId))  '轮廓
        If colBottomEdge Is Nothing OrElse colBottomEdge.Count = 0 Then Exit Sub
        Dim graphy As CadLib.GraphicsBlock = Nothing
        Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(colBottomEdge, graphy)
        If graphy Is Nothing Then Exit Sub
        ' Only the outputs for the matching section type are written. "1" hands poleHeight and
        ' poleWidth to CalcArea, "2" derives only the radius from the area, and "3" writes
        ' perimeter and area. Any other value writes nothing.
        Select Case strAreaType '截面尺寸类型：长方形1、圆柱2、异形柱3
            Case "1"
                Call CalcArea(graphy, poleHeight, poleWidth, 0)
            Case "2"
                poleRadius = ElevationLib.MemoryProperDataClass.GetPoleRadius(curEle, graphy.CalcArea)
            Case "3"
                polePerimeter = graphy.CalcLen
                poleArea = graphy.CalcArea
        End Select
    End Sub

    ''' <summary>
    ''' Builds range text for ang from the "材积过滤" condition in calcCondition. It returns "" when
    ''' that condition is absent or empty, when ang is 0 or less, or when ang lies outside every
    ''' range.
    ''' </summary>
    Private Function GetPoleVolumeRemark() As String
        GetPoleVolumeRemark = ""
        Dim rule As String = ""
        '20180816 增加角度过滤
        If ang <= 0.0R Then
            Exit Function
        End If
        Dim strID As String = String.Empty
        Dim coefID() As String = Nothing
        ' Bounds are ";"-separated and read as ascending; the last one is the maximum, and any
        ' angle above it gives "".
        If floorParam.calcCondition.Contains("材积过滤") Then
            If CType(floorParam.calcCondition.Item("材积过滤"), CalcCondition).value.Length > 0 Then
                strID = CType(floorParam.calcCondition.Item("材积过滤"), CalcCondition).value
                If strID.Length > 0 Then coefID = strID.Split(";")
            End If
        End If
        If coefID IsNot Nothing AndAlso coefID.Length > 0 Then
            If ang > coefID(coefID.GetUpperBound(0)) Then
                '大于最大角度，排除
                Exit Function
            End If
            ' Example: "30" with ang 20 gives "角度小于等于30". "15;30" with ang 20 gives "15<角度<=30",
            ' and with ang 10 it gives "".
            If coefID.Length = 1 Then '小于最大
                If ang <= CDbl(coefID(0)) Then
                    rule &= "角度小于等于" & coefID(0)
                Else
                    Exit Function
                End If
            ElseIf coefID.Length = 2 Then
                If ang > CDbl(coefID(0)) AndAlso ang <= CDbl(coefID(1)) Then
                    rule &= coefID(0) & "<角度<=" & coefID(1)
                Else
                    Exit Function
                End If
            Else
                ' With three or more bounds, only neighbouring bounds are paired,
                ' and the first match wins. Example: "10;20;30" with ang 25 gives "20<角度<=30".
                ' Angles at or below the first bound leave the remark empty.
                For i As Integer = 0 To coefID.Length - 2
                    Dim coef1 As String = coefID(i)
                    Dim coef2 As String = coefID(i + 1)
                    If ang > CDbl(coef1) AndAlso ang <= CDbl(coef2) Then

                        rule &= coef1 & "<角度<=" & coef2
                        Exit For
                    End If
                Next
            End If
        End If
        GetPoleVolumeRemark = rule
    End Function
    ''' <summary>
    ''' Produces the same kind of range text as GetPoleVolumeRemark, but from the "模板过滤" condition.
    ''' With Rule "清单增加" only calcConditionQD is read and the function returns from that branch,
    ''' never falling back to calcCondition even when calcConditionQD has no filter.
    ''' </summary>
    Private Function GetPoleTempleteRemark(ByVal Rule As String) As String
        GetPoleTempleteRemark = ""
        Dim ruleText As String = ""
        '20180816 增加角度过滤
        If ang <= 0.0R Then
            Exit Function
        End If
        Dim strID As String = String.Empty
        Dim coefID() As String = Nothing
        If Rule = "清单增加" Then  '立柱如果是清单增加模板显示清单模板
            If floorParam.calcConditionQD.Contains("模板过滤") Then
                If CType(floorParam.calcConditionQD.Item("模板过滤"), CalcCondition).value.Length > 0 Then
                    strID = CType(floorParam.calcConditionQD.Item("模板过滤"), CalcCondition).value
                    If strID.Length > 0 Then coefID = strID.Split(";")
                End If
            End If
            ' With no bounds in calcConditionQD the result is "".
            If coefID IsNot Nothing AndAlso coefID.Length > 0 Then
                If ang > CDbl(coefID(coefID.GetUpperBound(0))) Then
                    '大于最大角度，排除
                    Exit Function
                End If
                If coefID.Length = 1 Then '小于最大
                    If ang <= CDbl(coefID(0)) Then
                        ruleText &= "角度小于等于" & coefID(0)
                    Else
                        Exit Function
                    End If
                ElseIf coefID.Length = 2 Then
                    If ang > CDbl(coefID(0)) AndAlso ang <= CDbl(coefID(1)) Then
                        ruleText &= coefID(0) & "<角度<=" & coefID(1)
                    Else
                        Exit Function
                    End If
                Else
                    ' With three or more bounds, each value is parsed to Double before it is
                    ' joined into the text, so "10.0" prints as "10". The first neighbouring pair
                    ' that contains ang wins. Example: "10;20;30" with ang 15 gives "10<角度<=20";
                    ' an angle at or below 10 gives "".
                    Dim coef1 As Double
                    Dim coef2 As Double
                    Dim flgFind As Boolean = False
                    For i As Integer = 0 To coefID.Length - 2
                        coef1 = CDbl(coefID(i))
                        coef2 = CDbl(coefID(i + 1))
                        If ang > coef1 AndAlso ang <= coef2 Then

                            ruleText = coef1 & "<角度<=" & coef2
                            flgFind = True
                            Exit For
                        End If
                        If flgFind Then Exit For
                    Next

                    If ang > CDbl(coefID(coefID.Count - 1)) Then
                        ruleText = "角度>" + coefID(coefID.Count - 1)
                    End If
                    Return ruleText
                End If
            Else
                Exit Function
            End If
            Return ruleText
        End If

        ' Reached only for Rule values other than "清单增加"; the bound handling below matches the
        ' calcConditionQD branch.
        If floorParam.calcCondition.Contains("模板过滤") Then
            If CType(floorParam.calcCondition.Item("模板过滤"), CalcCondition).value.Length > 0 Then
                strID = CType(floorParam.calcCondition.Item("模板过滤"), CalcCondition).value
                If strID.Length > 0 Then coefID = strID.Split(";")
            End If
        End If

        If coefID IsNot Nothing AndAlso coefID.Length > 0 Then
            If ang > CDbl(coefID(coefID.GetUpperBound(0))) Then
                '大于最大角度，排除
                Exit Function
            End If
            If coefID.Length = 1 Then '小于最大
                If ang <= CDbl(coefID(0)) Then
                    ruleText &= "角度小于等于" & coefID(0)
                Else
                    Exit Function
                End If
            ElseIf coefID.Length = 2 Then
                If ang > CDbl(coefID(0)) AndAlso ang <= CDbl(coefID(1)) Then
                    ruleText &= coefID(0) & "<角度<=" & coefID(1)
                Else
                    Exit Function
                End If
            Else
                ' As in the calcConditionQD branch, bounds are parsed to Double and the first
                ' neighbouring pair containing ang sets the text. For example, "5;15;45" with ang
                ' 30 gives "15<角度<=45".
                Dim coef1 As Double
                Dim coef2 As Double

                Dim flgFind As Boolean = False
                For i As Integer = 0 To coefID.Length - 2
                    coef1 = CDbl(coefID(i))
                    coef2 = CDbl(coefID(i + 1))
                    If ang > coef1 AndAlso ang <= coef2 Then

                        ruleText = coef1 & "<角度<=" & coef2
                        flgFind = True
                        Exit For
                    End If
                    If flgFind Then Exit For
                Next

                If ang > CDbl(coefID(coefID.Count - 1)) Then
                    ruleText = "角度>" + coefID(coefID.Count - 1)
                End If
                Return ruleText
            End If

            Return ruleText
        End If
        GetPoleTempleteRemark = ruleText
    End Function

#End Region

End Class
