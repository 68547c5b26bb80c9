' Builds girder parameter records (griderParam1) for the current slab element curEle against one
' girder and adds a record to the caller's list only when enough girder length and a non-negative
' height remain. Each overload finds a second calculation line on the far wall side and sums
' column lengths along both lines. It then reads sub-deductions from CalcGriderSubParam and
' measures the slab-to-girder height, using a vertical probe line when isslopeTp is set. The
' shared fields curEle, m_doc, m_app, isslopeTp, CurGraphy and colFloor carry the context between
' calls. GetTPOverGirderWidth measures how far a shape reaches into a girder area, parallel to the
' girder's calculation line.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CADLib
Imports CADLib.AcadFunc
Imports CADLib.ConstDefine
Imports CADLib.ConstStrDefine
Imports CADLib.DataFormat
Imports CADLib.Expression
Imports CADLib.FormatConversion
Imports CADLib.XmlFunction

Imports CommonLib.CADTools

Imports ComponentLib.ClassFactory
Imports ComponentLib.CommonModel
Imports ComponentLib.CompFunc
Imports ComponentLib.ComponentConstDefine
Imports ComponentLib.ComponentStrDefine
Imports ComponentLib.GeometryClass
Imports ComponentLib.ModelInfoClass
Imports ComponentLib.PointCls
Imports ComponentLib.RevitFunc
Imports ComponentLib.TagClass

Imports ElevationLib.MemoryProperDataClass

Imports FormatConversionLib.PubFunc

Imports GraphicsMathLib.ClassFactory
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Gives up to one griderParam1 for girderElem and leaves listGriderParam unchanged when the
    ''' length or height filter fails.
    ''' </summary>
    Private Sub GetGriderParam(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderElem As Element, calcAreaObj As GraphicsBlock, griderCalcObj As GraphicsBlock, oriGirderGraphy As GraphicsBlock, ByRef listGriderParam As List(Of griderParam1), ByRef sngLineCol As Collection, Optional sngSide As Boolean = False)
        ' The record is filled only inside the final filter, so a rejected girder leaves no trace
        ' in the list.
        Dim grider2 As griderParam1 = New griderParam1
        Dim arrPoleObj() As GraphicsBlock = Nothing
        '计算梁所在墙面的另一侧界面
        Dim colWallSideObj = GetWallSideObj(girderElem, False)
        ' griderCalcObj serves as the bottom line; the top line exists only when GetWallSideObj
        ' returns exactly two side lines.
        Dim griderCalcObjB As GraphicsBlock = griderCalcObj
        Dim griderCalcObjT As GraphicsBlock = Nothing
        If colWallSideObj IsNot Nothing AndAlso colWallSideObj.Count = 2 Then
            ' maxDist starts at 0, so a side line at distance 0 is never chosen; if both lie at 0,
            ' groundSideObj stays Nothing and only the bottom line is measured.
            Dim maxDist As Double = 0.0
            Dim groundSideObj As GraphicsBlock = Nothing
            For Each subObj As GraphicsBlock In colWallSideObj
                Dim dist As Double = Abs(GetTwoObjDist(griderCalcObj, subObj))
                If dist > maxDist Then
                    groundSideObj = subObj
                    maxDist = dist
                End If
            Next
            If groundSideObj IsNot Nothing Then
                Dim posi1 As PointDouble = New PointDouble
                Dim posi2 As PointDouble
                groundSideObj.GetBegEndPoint(posi1, posi2)
                griderCalcObjT = GetMoveObj(griderCalcObj, maxDist, posi1)
            End If
        End If

        '计算梁的有效相交长度
        Dim griderEffectiveLen As Double = 0.0
        Dim boardBottomPoleArea As Double = 0.0
        ' The second line is passed as Nothing, so griderEffectiveLen and boardBottomPoleArea come
        ' from the bottom line alone; they are stored as poleArea and BottompoleArea below.
        CalcModulePoleArea(curEle, girderElem, griderCalcObjB, Nothing, True, False, colCrossPole, griderEffectiveLen, boardBottomPoleArea)
        Dim girderPoleLen As Integer = 0 '梁中柱子的长度
        If griderCalcObjB IsNot Nothing Then
            ' The same arrPoleObj goes to both CalcPoleLen calls and then to CalcGriderSubParam,
            ' so the column pieces found here reach the sub-parameter step.
            girderPoleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObjB, calcAreaObj, arrPoleObj)
        End If
        If griderCalcObjT IsNot Nothing Then
            girderPoleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObjT, calcAreaObj, arrPoleObj)
        End If
        '计算梁的宽度
        Dim ply As Double = GetGirderAverBoardPly(calcAreaObj, girderElem, True, colFloor, Nothing)
        grider2.poleArea = griderEffectiveLen
        grider2.BottompoleArea = boardBottomPoleArea

        Dim name As String = girderElem.Name.ToString
        name = ReplaceName(name)

        Dim boardAbsGirder As Double = 0    '梁腰高
        Dim top As Double = 0   '梁顶高
        ' Only top from this call reaches the record, as Ply and as the DArea factor; both
        ' branches below overwrite boardAbsGirder.
        GetGriderHeight(m_doc, girderElem, boardAbsGirder, top, Nothing)

        Dim len As Integer = 0  '梁长
        len = griderCalcObj.CalcLen '梁的中心线长

        Dim crossGriderArea As Double = 0   '穿过钢梁的面积
        Dim crossGriderRelater As Double = 0  '穿过梁，并增加了相关输出内容
        Dim relater As Integer = 0
        Dim girderParam2 As Integer = 0
        ' Fills relater, girderParam2, crossGriderRelater and crossGriderArea, which the filter,
        ' DArea and crossArea use.
        Call CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem, ply, relater, girderParam2, crossGriderRelater, crossGriderArea, arrPoleObj)


        ' xs selects the height branch, with a 0.00001 tolerance around 1.
        Dim xs As Double = GetGirderXS(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)

        '计算板厚 二测加一分一楼面才取板厚，其他的坐标直接计算取板厚
        If Abs(xs - 1) < 0.00001 Then
            ' In the flat case the height is board top minus 2 minus girder top; for example 3000
            ' and 2400 give 598.
            Dim girderAbsENd As Double = 0
            Dim girderAbsTop As Double = 0
            '钢梁顶的楼层的绝对标高
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderAbsTop, girderAbsENd)
            Dim boardAbsTop As Double = 0
            Dim boardAbsBottom As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsTop, boardAbsBottom)
            boardAbsGirder = boardAbsTop - 2 - girderAbsTop
            ply = 0
            '斜板洞只处理小于梁腰高的情况，不大于梁腰高略放过（不取最低高），现场施工人员会现场处理的
            If isslopeTp Then
                ' For a sloped slab the flat height is replaced by the slab bottom face's height
                ' above the girder's calculation-line midpoint.
                Dim botFace As Face = GetHostObjectBottomFace(curEle)
                Dim begpoint As PointDouble = Nothing
                Dim endpoint As PointDouble = Nothing
                griderCalcObj.GetBegEndPoint(begpoint, endpoint)
                ' Graphics coordinates are in millimetres and Revit works in feet, so the midpoint
                ' is divided by 304.8; for example ends at X 0 and 3048 give x = 5.
                Dim x As Double = (begpoint.X + endpoint.X) / 2 / 304.8
                Dim y As Double = (begpoint.Y + endpoint.Y) / 2 / 304.8
                Dim evalZ As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z
                ' The probe runs 40 feet above and below the face's parametric centre, so the
                ' vertical line crosses the bottom face at (x, y) if the face covers that point.
                Dim xyz0 As XYZ = New XYZ(x, y, evalZ + 40.0)
                Dim xyzZ As XYZ = New XYZ(x, y, evalZ - 40.0)
                Dim pcLine As Line = CreateLine(xyz0, xyzZ)
                Dim sectArr As IntersectionResultArray = Nothing
                botFace.Intersect(pcLine, sectArr)
                If sectArr IsNot Nothing AndAlso sectArr.Size > 0 Then
                    ' The hit Z goes back to millimetres before the girder top is subtracted; a
                    ' hit at 10 ft with girder top 2400 gives 3048 − 2400 + 2 = 650. With no hit,
                    ' the flat value stays.
                    boardAbsGirder = sectArr.Item(0).XYZPoint.Z * 304.8 - girderAbsTop + 2
                End If
            End If
        Else
            Dim girderAbsENd As Double = 0
            Dim girderAbsTop As Double = 0
            '钢梁顶的楼层的绝对标高
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderAbsTop, girderAbsENd)
            Dim boardAbsTop As Double = 0
            Dim boardAbsBottom As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsTop, boardAbsBottom)
            boardAbsGirder = boardAbsTop - 2 - girderAbsTop
            ply = 0
            '斜板洞只处理小于梁腰高的情况，不大于梁腰高略放过（不取最低高），现场施工人员会现场处理的
            If isslopeTp Then
                Dim botFace As Face = GetHostObjectBottomFace(curEle)
                ' In this branch the girder's own bottom plane gives the lower reference instead
                ' of the floor-based girder top.
                Dim girderBotFace As PlanarFace = GetBottomFace(girderElem, True)
                Dim begpoint As PointDouble = Nothing
                Dim endpoint As PointDouble = Nothing
                griderCalcObj.GetBegEndPoint(begpoint, endpoint)
                Dim x As Double = (begpoint.X + endpoint.X) / 2 / 304.8
                Dim y As Double = (begpoint.Y + endpoint.Y) / 2 / 304.8
                Dim evalZ As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z
                ' Solves the plane equation of the girder bottom face for z at (x, y); a
                ' horizontal face (normal 0, 0, ±1) gives Origin.Z.
                Dim girderBotZ As Double = girderBotFace.Origin.Z - (girderBotFace.FaceNormal.X * (x - girderBotFace.Origin.X) + girderBotFace.FaceNormal.Y * (y - girderBotFace.Origin.Y)) / girderBotFace.FaceNormal.Z

                Dim xyz0 As XYZ = New XYZ(x, y, evalZ + 40.0)
                Dim xyzZ As XYZ = New XYZ(x, y, evalZ - 40.0)
                Dim pcLine As Line = CreateLine(xyz0, xyzZ)
                Dim sectArr As IntersectionResultArray = Nothing
                botFace.Intersect(pcLine, sectArr)
                If sectArr IsNot Nothing AndAlso sectArr.Size > 0 Then
                    ' Both Z values are in feet, so their difference is converted once; 10 ft and
                    ' 8 ft give 609.6 + 2 = 611.6.
                    boardAbsGirder = (sectArr.Item(0).XYZPoint.Z - girderBotZ) * 304.8 + 2
                End If
            End If
        End If

        ' Example: len 5000, column length 400, relater 300 and girderParam2 0 leave 4300, so the
        ' girder passes if boardAbsGirder is at least 0.
        If len - girderPoleLen - relater - girderParam2 >= 10 Then
            If boardAbsGirder >= 0 Then
                grider2.len = len
                grider2.poleLen = girderPoleLen
                grider2.bigger = 0
                grider2.relater = relater   '梁搭接长度
                grider2.height = boardAbsGirder   '梁高
                grider2.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0.0, grider2.girderArea)
                ' relater is not subtracted here while crossGriderRelater is; len 5000, columns
                ' 400, girderParam2 0, crossGriderRelater 100 and top 600 give 4500 × 600 =
                ' 2,700,000. CLng rounds to the nearest whole number.
                Dim Area As Long = CLng((len - girderPoleLen - girderParam2 - crossGriderRelater) * top)
                grider2.ruleRelater = crossGriderRelater
                grider2.Ply = top
                grider2.DArea = Area
                grider2.griderxs = xs
                grider2.boardPly = ply
                grider2.name = name
                grider2.crossArea = crossGriderArea
                grider2.griderCalcObj = griderCalcObj
                Dim lineStr As String
                ' The text layout depends on which deductions are non-zero; each length is divided
                ' by 1000 to show metres, so 5000 and 400 appear as 5 and 0.4.
                If girderPoleLen > 0 And girderParam2 > 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderPoleLen / 1000.0) & "*" & CTDbl(girderParam2 / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen > 0 And girderParam2 = 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderPoleLen / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen = 0 And girderParam2 > 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderParam2 / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen = 0 And girderParam2 = 0 Then
                    lineStr = CTDbl(len / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                End If
                ' The girder is identified by the integer value of its ElementId.
                grider2.id = girderElem.Id.IntegerValue
                listGriderParam.Add(grider2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the overload above, with these differences: it takes the side-line graphics,
    ''' passes griderCalcObjT to CalcModulePoleArea as well, and records upHeight and downHeight.
    ''' </summary>
    Private Sub GetGriderParam(colCrossPole As Collection, colCrossGirder As Collection, boardElem As Element, girderSideLineGraphys() As GraphicsBlock,
girderElem As Element, calcAreaObj As GraphicsBlock, griderCalcObj As GraphicsBlock, oriGirderGraphy As GraphicsBlock, ByRef listGriderParam As List(Of griderParam1), ByRef sngLineCol As Collection, Optional sngSide As Boolean = False)
        ' The record is filled only if the closing filter passes; upHeight and downHeight are set
        ' in both height branches before that.
        Dim grider2 As griderParam1 = New griderParam1
        Dim arrPoleObj() As GraphicsBlock = Nothing
        '计算梁所在墙面的另一侧界面
        Dim colWallSideObj = GetWallSideObj(girderElem, False)
        ' The top line is chosen exactly as in the other overload: the side line farther from
        ' griderCalcObj, when there are exactly two.
        Dim griderCalcObjB As GraphicsBlock = griderCalcObj
        Dim griderCalcObjT As GraphicsBlock = Nothing
        If colWallSideObj IsNot Nothing AndAlso colWallSideObj.Count = 2 Then
            Dim maxDist As Double = 0.0
            Dim groundSideObj As GraphicsBlock = Nothing
            For Each subObj As GraphicsBlock In colWallSideObj
                Dim dist As Double = Abs(GetTwoObjDist(griderCalcObj, subObj))
                If dist > maxDist Then
                    groundSideObj = subObj
                    maxDist = dist
                End If
            Next
            If groundSideObj IsNot Nothing Then
                Dim posi1 As PointDouble = New PointDouble
                Dim posi2 As PointDouble
                groundSideObj.GetBegEndPoint(posi1, posi2)
                griderCalcObjT = GetMoveObj(griderCalcObj, maxDist, posi1)
            End If
        End If

        '计算梁的有效相交长度
        Dim griderEffectiveLen As Double = 0.0
        Dim boardBottomPoleArea As Double = 0.0
        ' Both lines go to CalcModulePoleArea here, so the effective length and bottom column area
        ' can cover both wall faces.
        CalcModulePoleArea(curEle, girderElem, griderCalcObjB, griderCalcObjT, True, False, colCrossPole, griderEffectiveLen, boardBottomPoleArea)
        Dim girderPoleLen As Integer = 0 '梁中柱子的长度
        If griderCalcObjB IsNot Nothing Then
            girderPoleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObjB, calcAreaObj, arrPoleObj)
        End If
        If griderCalcObjT IsNot Nothing Then
            girderPoleLen += CalcPoleLen(colCrossPole, girderElem, griderCalcObjT, calcAreaObj, arrPoleObj)
        End If
        '计算梁的宽度
        Dim ply As Double = 0

        Dim name As String = girderElem.Name.ToString
        name = ReplaceName(name)

        Dim boardAbsGirder As Double = 0    '梁腰高
        Dim top As Double = 0   '梁顶高
        GetGriderHeight(m_doc, girderElem, boardAbsGirder, top, Nothing)

        Dim len As Integer = 0  '梁长
        len = griderCalcObj.CalcLen '梁的中心线长

        Dim crossGriderArea As Double = 0   '穿过钢梁的面积
        Dim crossGriderRelater As Double = 0  '穿过梁，并增加了相关输出内容
        Dim relater As Integer = 0
        Dim girderParam2 As Integer = 0
        ' This CalcGriderSubParam overload also gets the girder's side-line graphics.
        Call CalcGriderSubParam(colCrossGirder, griderCalcObj, girderElem, girderSideLineGraphys, CInt(ply), relater, girderParam2, crossGriderRelater, crossGriderArea, arrPoleObj)
        '钢梁腰筋中心线的破折线通过函数判断识别
        '要求把钢梁的钢筋中心线破折线和普通钢梁一起统计
        Dim xs As Double = GetGirderXS(ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)

        '计算板厚 二测加一分一楼面才取板厚，其他的坐标直接计算取板厚
        If Abs(xs - 1) < 0.00001 Then
            Dim girderAbsENd As Double = 0
            Dim girderAbsTop As Double = 0
            '钢梁顶的楼层的绝对标高
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderAbsTop, girderAbsENd)
            Dim boardAbsTop As Double = 0
            Dim boardAbsBottom As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsTop, boardAbsBottom)
            ' upHeight − downHeight equals boardAbsGirder here, since both use board top − 2 and
            ' the girder top.
            boardAbsGirder = boardAbsTop - 2 - girderAbsTop
            '钢梁腰高上绝对标高
            grider2.upHeight = boardAbsTop - 2
            grider2.downHeight = girderAbsTop
            ply = 0
            '斜板洞只处理小于梁腰高的情况，不大于梁腰高略放过（不取最低高），现场施工人员会现场处理的
            If isslopeTp Then
                Dim botFace As Face = GetHostObjectBottomFace(curEle)
                Dim begpoint As PointDouble = Nothing
                Dim endpoint As PointDouble = Nothing
                griderCalcObj.GetBegEndPoint(begpoint, endpoint)
                Dim x As Double = (begpoint.X + endpoint.X) / 2 / 304.8
                Dim y As Double = (begpoint.Y + endpoint.Y) / 2 / 304.8
                Dim evalZ As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z
                Dim xyz0 As XYZ = New XYZ(x, y, evalZ + 40.0)
                Dim xyzZ As XYZ = New XYZ(x, y, evalZ - 40.0)
                Dim pcLine As Line = CreateLine(xyz0, xyzZ)
                Dim sectArr As IntersectionResultArray = Nothing
                botFace.Intersect(pcLine, sectArr)
                If sectArr IsNot Nothing AndAlso sectArr.Size > 0 Then
                    ' Same conversion as the flat case: the hit Z in millimetres minus the girder
                    ' top, plus 2.
                    boardAbsGirder = sectArr.Item(0).XYZPoint.Z * 304.8 - girderAbsTop + 2

                End If
            End If
        Else
            Dim girderAbsENd As Double = 0
            Dim girderAbsTop As Double = 0
            '钢梁顶的楼层的绝对标高
            GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderAbsTop, girderAbsENd)
            Dim boardAbsTop As Double = 0
            Dim boardAbsBottom As Double = 0
            GetBoardAbsoluteUDHeight(m_doc, curEle, boardAbsTop, boardAbsBottom)
            boardAbsGirder = boardAbsTop - 2 - girderAbsTop
            '钢梁腰高上绝对标高
            grider2.upHeight = boardAbsTop - 2
            grider2.downHeight = girderAbsTop
            ply = 0
            '斜板洞只处理小于梁腰高的情况，不大于梁腰高略放过（不取最低高），现场施工人员会现场处理的
            If isslopeTp Then
                Dim botFace As Face = GetHostObjectBottomFace(curEle)
                ' Here the girder bottom plane sets the lower level, and upHeight and downHeight
                ' follow the slope result when the probe hits.
                Dim girderBotFace As PlanarFace = GetBottomFace(girderElem, True)
                Dim begpoint As PointDouble = Nothing
                Dim endpoint As PointDouble = Nothing
                griderCalcObj.GetBegEndPoint(begpoint, endpoint)
                Dim x As Double = (begpoint.X + endpoint.X) / 2 / 304.8
                Dim y As Double = (begpoint.Y + endpoint.Y) / 2 / 304.8
                Dim evalZ As Double = botFace.Evaluate(New UV(0.5, 0.5)).Z
                ' Plane of the girder bottom face solved for z at the midpoint, in feet.
                Dim girderBotZ As Double = girderBotFace.Origin.Z - (girderBotFace.FaceNormal.X * (x - girderBotFace.Origin.X) + girderBotFace.FaceNormal.Y * (y - girderBotFace.Origin.Y)) / girderBotFace.FaceNormal.Z

                Dim xyz0 As XYZ = New XYZ(x, y, evalZ + 40.0)
                Dim xyzZ As XYZ = New XYZ(x, y, evalZ - 40.0)
                Dim pcLine As Line = CreateLine(xyz0, xyzZ)
                Dim sectArr As IntersectionResultArray = Nothing
                botFace.Intersect(pcLine, sectArr)
                If sectArr IsNot Nothing AndAlso sectArr.Size > 0 Then
                    ' For a hit at 10 ft and a girder bottom at 8 ft, boardAbsGirder = 611.6,
                    ' upHeight = 3050 and downHeight = 2438.4; their difference again equals
                    ' boardAbsGirder.
                    boardAbsGirder = (sectArr.Item(0).XYZPoint.Z - girderBotZ) * 304.8 + 2
                    grider2.upHeight = sectArr.Item(0).XYZPoint.Z * 304.8 + 2
                    grider2.downHeight = girderBotZ * 304.8
                End If
            End If
        End If

        ' Beams with less than 10 left after columns, overlaps and girderParam2 are skipped.
        If len - girderPoleLen - relater - girderParam2 >= 10 Then
            If boardAbsGirder >= 0 Then
                grider2.len = len
                grider2.poleLen = girderPoleLen
                grider2.bigger = 0
                grider2.relater = relater   '梁搭接长度
                grider2.height = boardAbsGirder    '梁高
                grider2.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0.0, grider2.girderArea)
                ' Same DArea rule as the other overload: crossGriderRelater is subtracted but
                ' relater is not.
                Dim area As Long = CLng((len - girderPoleLen - girderParam2 - crossGriderRelater) * top)
                grider2.Ply = top
                ' Here poleArea and BottompoleArea are set only after the filter; rejected records
                ' are discarded either way.
                grider2.poleArea = griderEffectiveLen
                grider2.BottompoleArea = boardBottomPoleArea
                grider2.DArea = area
                grider2.griderxs = xs
                grider2.boardPly = ply
                grider2.name = name
                grider2.crossArea = crossGriderArea
                grider2.griderCalcObj = griderCalcObj
                Dim lineStr As String
                ' Same display rules as the other overload: the formula lists only the non-zero
                ' deductions, in metres.
                If girderPoleLen > 0 And girderParam2 > 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderPoleLen / 1000.0) & "*" & CTDbl(girderParam2 / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen > 0 And girderParam2 = 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderPoleLen / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen = 0 And girderParam2 > 0 Then
                    lineStr = str & CTDbl(len / 1000.0) & "*" & CTDbl(girderParam2 / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                ElseIf girderPoleLen = 0 And girderParam2 = 0 Then
                    lineStr = CTDbl(len / 1000.0) & UnitStr & CTDbl(top / 1000.0)
                End If
                grider2.id = girderElem.Id.IntegerValue
                listGriderParam.Add(grider2)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the distance between girderCalcLine and the first overlap piece parallel to it that
    ''' lies at least 10 away; returns 0 on any Nothing input, when no overlap is found or when no
    ''' piece qualifies.
    ''' </summary>
    Private Function GetTPOverGirderWidth(girderAreaGraphy As GraphicsBlock, TPGraphy As GraphicsBlock, girderCalcLine As GraphicsBlock) As Double
        '获取梁里面TP的宽度
        If girderAreaGraphy Is Nothing OrElse TPGraphy Is Nothing OrElse girderCalcLine Is Nothing Then Return 0.0
        Dim arrGraphy() As GraphicsBlock = Nothing
        ' GetOverObj1Graphy fills arrGraphy with the parts of TPGraphy and girderAreaGraphy that
        ' overlap, within CadObj.
        GetOverObj1Graphy(CadObj, TPGraphy, girderAreaGraphy, arrGraphy)

        If arrGraphy Is Nothing Then Return 0.0
        For Each subObj In arrGraphy
            If IsParallelObj(subObj, girderCalcLine) Then
                Dim dist As Double = GetTowObjDist(subObj, girderCalcLine)
                ' The 10 threshold skips pieces on or near the calculation line; with pieces at 3
                ' and 150 in that order, 150 is returned. The first match in array order wins, not
                ' the largest.
                If dist >= 10.0 Then
                    Return dist
                End If
            End If
        Next

        Return 0.0
    End Function

End Class
