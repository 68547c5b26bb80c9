' Measures how much of one girder's plan line runs over crossing girders, adding that length to
' one of two ByRef running totals and turning pieces it does not credit into an overlap volume.
' GetCrossGirderLength takes the girder's height range, then handles each crossing girder whose
' heights meet it. For those, it intersects the girder's line and area outline with the crossing
' girder's area and treats each overlapping line piece on its own. Which total a piece feeds
' depends on comparing the two girders' GetGriderHeight values and on where their endpoints fall.
' IsHaveBiggerGirder supports this by searching the shared colGirder collection for a third main
' girder meeting the crossing girder inside this girder's area; crossing girders that contribute
' are recorded once by id in col3DCheckId.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

    ''' <summary>
    ''' bigger, relater and crossGirderVol are running totals owned by the caller and never reset
    ''' here, so repeated calls keep adding to them. relater takes pieces whose girders share the
    ''' same GetGriderHeight value, bigger takes pieces where the current girder's value is lower,
    ''' and crossGirderVol takes the volume of pieces that are not credited as length.
    ''' </summary>
    Private Sub GetCrossGirderLength(ByVal girderElem As Element, ByVal curGirderLineGraphy As CadLib.GraphicsBlock, _
ByVal curGirderAreaGraphy As CadLib.GraphicsBlock, ByVal colCrossGirder As Collection, ByVal Poleobjs() As CadLib.GraphicsBlock, _
ByRef bigger As Double, ByRef relater As Double, ByVal objParam As Collection, ByRef girderParam As Collection, ByRef crossGirderVol As Double, _
ByRef col3DCheckId As Collection)
        '有相交才添加，求重叠长度，并把相交梁的参数添加到相交梁参数集合中
        If girderParam Is Nothing Then girderParam = New Collection
        ' girderParam has already been created at this point, so a caller receives an empty
        ' collection rather than Nothing even when there are no crossing girders.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim height As Integer = 0
        Dim subjectBottom As Integer = 0
        ' Fills subjectBottom and height for the current girder; IsCross and the shared vertical
        ' band used for volume pair them with the crossing girder's own bottom and height.
        GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, subjectBottom, height)

        Dim sP As CadLib.PointDouble, eP As CadLib.PointDouble
        sP = New CadLib.PointDouble
        eP = New CadLib.PointDouble
        ' sP and eP are the current girder's line endpoints; they are later tested against the
        ' crossing girder's area to decide how the two girders meet.
        curGirderLineGraphy.GetBegEndPoint(sP, eP)
        '为了长跨会不计算周边空心板面积，要求出梁下标高
        Dim belowElevation As Double = 0.0
        Dim alength As Double = 0.0
        ' Only the first output, belowElevation, is used afterwards; comparing it with the
        ' crossing girder's matching value picks which of three cases handles each piece.
        GetGriderHeight(m_doc, girderElem, belowElevation, alength, m_app)

        For Each elem As Element In colCrossGirder
            Dim subjectHeight As Integer = 0
            Dim curbottom As Integer = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, elem, curbottom, subjectHeight)
            Dim colen As Double = 0

            ' A crossing girder is taken either when IsCross finds that its height range meets
            ' this girder's, which also fills colen with the shared height later used for volume,
            ' or when this girder's bottom is at or below the crossing girder's height.
            If IsCross(height, subjectBottom, subjectHeight, curbottom, colen) = True OrElse subjectBottom <= subjectHeight Then
                Dim comGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, elem)
                ' Crossing elements that have no line graphic are skipped entirely.
                If comGraphy Is Nothing Then Continue For
                Dim IsParallel2 As Boolean = False
                ' When the two lines are parallel, nothing more is done for this crossing girder,
                ' because all the overlap work below lies inside the Else branch.
                If LayerObjectClass.IsParallelObj(curGirderLineGraphy, comGraphy) = True Then
                    IsParallel2 = True
                Else
                    '当经过建筑构件的直梁需要延伸时，高满低不满不计算
                    Dim sP1 As CadLib.PointDouble, eP1 As CadLib.PointDouble
                    sP1 = New CadLib.PointDouble
                    eP1 = New CadLib.PointDouble
                    ' sP1 and eP1 are the crossing girder's endpoints; they are tested against the
                    ' current girder's area and are also handed on to IsHaveBiggerGirder.
                    comGraphy.GetBegEndPoint(sP1, eP1)

                    Dim IsParallelFlag As Boolean = True
                    ' The heights count as level when they differ by less than 5 units; for
                    ' example 3000 against 3003 keeps the flag True, while 3000 against 3010
                    ' clears it and blocks crediting length.
                    If Math.Abs(height - subjectHeight) >= 5 Then IsParallelFlag = False

                    Dim girderAreaCover As CadLib.GraphicsBlock = Nothing
                    ' The crossing girder's own area outline serves as the overlap target and as
                    ' the default area given to AddGirderParam.
                    girderAreaCover = ConstructGirderAreaObj(elem)
                    '梁区域覆盖边界线
                    Dim overLine() As CadLib.GraphicsBlock = Nothing
                    '边界重叠区域
                    Dim overArea() As CadLib.GraphicsBlock = Nothing
                    ' overLine receives the pieces of the current girder's line that fall in the
                    ' crossing area, and overArea receives the regions where the two areas
                    ' overlap; the crossing girder is dropped if either result is missing.
                    GetOverObj1Graphy(CadObj, curGirderLineGraphy, girderAreaCover, overLine)
                    GetOverGraphy(CadObj, curGirderAreaGraphy, girderAreaCover, overArea)
                    If overLine Is Nothing OrElse overArea Is Nothing Then Continue For
                    '添加
                    Dim colGirderOver As New Collection
                    ' Each line piece is paired with the first overlap region it lies on. A piece
                    ' that matches no region is still added, with its overArea left as Nothing.
                    For Each ele As CadLib.GraphicsBlock In overLine
                        Dim overInfo As GirderOverClass = New GirderOverClass
                        overInfo.overLine = ele
                        For Each oArea As CadLib.GraphicsBlock In overArea
                            If IsLineOverAreaGraphy(ele, oArea) = True Then
                                overInfo.overArea = oArea
                                '查询梁区域对应的上侧面线段
                                For Each comp As CadLib.GraphicsBlock In CType(oArea, CadLib.UnionBlock).data
                                    If LayerObjectClass.IsParallelObj(comp, curGirderLineGraphy) = True AndAlso _
                                    IsOnObjPath(curGirderAreaGraphy, comp) = True Then
                                        If overInfo.overSideLine Is Nothing Then
                                            ReDim overInfo.overSideLine(0)
                                        Else
                                            ReDim Preserve overInfo.overSideLine(overInfo.overSideLine.Length)
                                        End If
                                        overInfo.overSideLine(overInfo.overSideLine.Length - 1) = comp
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                        colGirderOver.Add(overInfo)
                    Next
                    If colGirderOver.Count = 0 Then Continue For
                    For Each overItem As GirderOverClass In colGirderOver
                        Dim curGirderOverLine As CadLib.GraphicsBlock = overItem.overLine
                        Dim curGirderOverArea As CadLib.GraphicsBlock = overItem.overArea
                        Dim curGirderOverLineSide() As CadLib.GraphicsBlock = overItem.overSideLine

                        Dim pIndex As Integer = 0
                        Dim hasoverpole As Boolean = False
                        Dim overLen As Double = 0

                        If Poleobjs Is Nothing = False Then
                            For pIndex = 0 To Poleobjs.Length - 1
                                ' Any pole overlapping the region sets hasoverpole, which stops
                                ' length from being credited and sends the piece down the volume
                                ' path instead.
                                If IsOverGraphy(Poleobjs(pIndex), curGirderOverArea) = True Then
                                    hasoverpole = True
                                    Exit For
                                End If
                            Next
                        End If

                        Dim thisLen As Double = curGirderOverLine.CalcLen()
                        Dim thisps As CadLib.PointDouble = New CadLib.PointDouble
                        Dim thispe As CadLib.PointDouble = New CadLib.PointDouble
                        curGirderOverLine.GetBegEndPoint(thisps, thispe)

                        Dim upHeight As Integer = 0
                        Dim downheight As Integer = 0
                        ' upHeight receives the crossing girder's counterpart of belowElevation,
                        ' and the three cases below compare the two values.
                        GetGriderHeight(m_doc, elem, upHeight, downheight, m_app)

                        Dim relatedColumn As New Collection
                        ' IsHaveBiggerGirder reads this collection by 1-based position: element,
                        ' start point, end point, height, bottom, upHeight, area. Reordering these
                        ' Add calls would make it read the wrong values.
                        relatedColumn.Add(elem)
                        relatedColumn.Add(sP1)
                        relatedColumn.Add(eP1)
                        relatedColumn.Add(subjectHeight)
                        relatedColumn.Add(curbottom)
                        relatedColumn.Add(upHeight)
                        relatedColumn.Add(girderAreaCover)

                        Dim bigElem As Element = Nothing
                        Dim IsEqual As Boolean = False
                        Dim haspass As Boolean = False
                        Dim paramAreaCover As CadLib.GraphicsBlock = girderAreaCover
                        ' The cases work as follows. A difference under 1 unit counts as the same
                        ' level and credits relater. When belowElevation is larger, the piece is
                        ' skipped. When it is smaller, the piece credits bigger. For example,
                        ' 2400.4 against 2400 is the same level, 2450 against 2400 is skipped, and
                        ' 2350 against 2400 goes to bigger.
                        If Math.Abs(belowElevation - upHeight) < 1 Then
                            '如果包含比当前梁更大的相交梁直接Continue For
                            If IsHaveBiggerGirder(relatedColumn, curGirderAreaGraphy, girderElem, bigElem, IsEqual, 0) = True Then
                                Continue For
                            End If
                            '包含关系不计入长度；梁下存在柱则不计入长度；
                            If (LayerObjectClass.IsVisible(girderAreaCover, sP) = True OrElse LayerObjectClass.IsVisible(girderAreaCover, eP) = True) _
                            AndAlso IsOnObjPath(girderAreaCover, sP) = False AndAlso IsOnObjPath(girderAreaCover, eP) = False Then

                                If (LayerObjectClass.IsVisible(curGirderAreaGraphy, sP1) = True OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, eP1) = True) _
                                AndAlso IsOnObjPath(curGirderAreaGraphy, sP1) = False AndAlso IsOnObjPath(curGirderAreaGraphy, eP1) = False Then

                                    '当前主梁绘制在相交梁上面,需要考虑延伸
                                    If IsBigger(girderElem, elem, False) Then
                                        ' Every credit follows the same rule: it needs
                                        ' IsParallelFlag and no pole. If both hold, thisLen is
                                        ' added; if not, haspass routes the piece to the volume
                                        ' calculation.
                                        If (IsParallelFlag = True And hasoverpole = False) Then
                                            relater = relater + thisLen
                                            ' The crossing girder's id is recorded only for pieces
                                            ' longer than 1 unit. The Contains check is needed
                                            ' because Collection.Add throws when a key already
                                            ' exists.
                                            If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            haspass = True
                                        End If
                                    ElseIf IsParallel2 = True AndAlso elem.Id.IntegerValue < girderElem.Id.IntegerValue Then
                                        '同层应该判断两个构件的Id号，前面标高相同算上高度后会把大的过滤掉，小的会添加到梁下角度计算中
                                        If (IsParallelFlag = True And hasoverpole = False) Then
                                            relater = relater + thisLen
                                            If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            haspass = True
                                        End If
                                    End If
                                Else
                                    ' When the crossing girder's endpoints fail the reverse test,
                                    ' the piece is credited without consulting IsBigger.
                                    If (IsParallelFlag = True And hasoverpole = False) Then
                                        relater = relater + thisLen
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                End If
                            ElseIf (IsOnObjPath(girderAreaCover, sP) = True OrElse IsOnObjPath(girderAreaCover, eP) = True) _
                            AndAlso (IsOnObjPath(curGirderAreaGraphy, sP1) = True OrElse IsOnObjPath(curGirderAreaGraphy, eP1) = True) Then
                                If IsBigger(girderElem, elem, False) Then
                                    If (IsParallelFlag = True And hasoverpole = False) Then
                                        relater = relater + thisLen
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                ElseIf IsParallel2 = True AndAlso elem.Id.IntegerValue < girderElem.Id.IntegerValue Then
                                    If (IsParallelFlag = True And hasoverpole = False) Then
                                        relater = relater + thisLen
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                End If
                            ElseIf IsOnObjPath(girderAreaCover, sP) = True OrElse IsOnObjPath(girderAreaCover, eP) = True Then
                                ' In this third test, the current endpoint lies on the crossing
                                ' outline and neither crossing endpoint passes IsVisible. One
                                ' crossing endpoint on the current outline requires IsBigger; if
                                ' neither is on it, the piece is credited directly.
                                If LayerObjectClass.IsVisible(curGirderAreaGraphy, sP1) = False AndAlso LayerObjectClass.IsVisible(curGirderAreaGraphy, eP1) = False Then
                                    If IsOnObjPath(curGirderAreaGraphy, sP1) = True OrElse IsOnObjPath(curGirderAreaGraphy, eP1) = True Then
                                        If IsBigger(girderElem, elem, False) Then
                                            If (IsParallelFlag = True And hasoverpole = False) Then
                                                relater = relater + thisLen
                                                If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                                    col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                                End If
                                            Else
                                                haspass = True
                                            End If
                                        End If
                                    Else
                                        If (IsParallelFlag = True And hasoverpole = False) Then
                                            relater = relater + thisLen
                                            If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            haspass = True
                                        End If
                                    End If
                                End If
                            ElseIf LayerObjectClass.IsVisible(curGirderAreaGraphy, sP1) = False AndAlso LayerObjectClass.IsVisible(curGirderAreaGraphy, eP1) = False _
                            AndAlso IsOnObjPath(curGirderAreaGraphy, sP1) = False AndAlso IsOnObjPath(curGirderAreaGraphy, eP1) = False Then
                                ' The fourth test covers crossing endpoints that pass neither test
                                ' for the current area. A piece that matches none of the four
                                ' tests is neither credited nor sent to volume, but it still
                                ' reaches AddGirderParam.
                                If IsBigger(girderElem, elem, False) Then
                                    If (IsParallelFlag = True And hasoverpole = False) Then
                                        relater = relater + thisLen
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                ElseIf IsParallel2 = True AndAlso elem.Id.IntegerValue < girderElem.Id.IntegerValue Then
                                    If (IsParallelFlag = True And hasoverpole = False) Then
                                        relater = relater + thisLen
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                End If
                            End If

                        ElseIf belowElevation > upHeight Then
                            ' Continue For moves on to the next overlap piece, so this piece also
                            ' skips AddGirderParam.
                            Continue For
                        Else
                            Dim thiscount As Double = 1
                            ' thiscount comes back as 1 plus the number of same-level main girders
                            ' meeting at the endpoint inside this girder's area.
                            Dim IsExist As Boolean = IsHaveBiggerGirder(relatedColumn, curGirderAreaGraphy, girderElem, bigElem, IsEqual, thiscount)
                            '如果比当前梁大则使用梁上的柱延伸出的梁轮廓
                            If IsExist = True Then
                                If IsEqual = True Then
                                    '长跨计算周边时同层长度按完全重叠
                                    If (IsParallelFlag = True OrElse Math.Abs(belowElevation - colen) < PRECISION) And hasoverpole = False Then
                                        ' The piece length is shared among the same-level girders
                                        ' that meet there; for example, thisLen 600 with thiscount
                                        ' 3 adds 200.
                                        bigger = bigger + thisLen / thiscount
                                        If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                        End If
                                    Else
                                        haspass = True
                                    End If
                                Else
                                    ' When a girder with a strictly higher value exists, the piece
                                    ' counts only if that girder is this crossing girder;
                                    ' otherwise it is skipped along with AddGirderParam.
                                    If elem.Id <> bigElem.Id Then
                                        Continue For
                                    Else
                                        If (IsParallelFlag = True OrElse Math.Abs(belowElevation - colen) < PRECISION) And hasoverpole = False Then
                                            bigger = bigger + thisLen
                                            If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                            End If
                                        Else
                                            haspass = True
                                        End If
                                    End If
                                End If
                            Else
                                ' With no other girder meeting at the endpoint, the full piece
                                ' length goes to bigger.
                                If (IsParallelFlag = True OrElse Math.Abs(belowElevation - colen) < PRECISION) And hasoverpole = False Then
                                    bigger = bigger + thisLen
                                    If thisLen > 1 AndAlso col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                    End If
                                Else
                                    haspass = True
                                End If
                            End If

                            ' Only in this third case does the area passed to AddGirderParam
                            ' become the extended outline built from colGirder and the poles.
                            paramAreaCover = ConstructExtensionGirderAreaObj(elem, comGraphy, Me.colGirder, Poleobjs)
                        End If

                        ' A piece that is not credited as length adds volume instead: its overlap
                        ' region area times colen, less the projections of overlapping upper
                        ' objects.
                        If haspass = True Then
                            Dim overAreaSize As Double = 0
                            If curGirderOverArea Is Nothing = False Then
                                overAreaSize = curGirderOverArea.CalcArea
                            End If
                            Dim girderOverSideLenSize As Double = 0

                            If curGirderOverLineSide Is Nothing = False AndAlso curGirderOverLineSide.Length > 0 Then
                                For Each lineobj As CadLib.GraphicsBlock In curGirderOverLineSide
                                    girderOverSideLenSize = girderOverSideLenSize + lineobj.CalcLen
                                Next
                            End If
                            '如果存在与其他梁下重叠的情况，那么重叠长度为当前梁下面与边界重叠长度-相交梁其他相交梁的梁下边长
                            girderOverSideLenSize = girderOverSideLenSize - overLen

                            If girderOverSideLenSize < 0 Then
                                girderOverSideLenSize = 0
                            End If
                            ' For example, a region of area 120000 with colen 500 adds 60,000,000
                            ' before any deductions.
                            crossGirderVol = crossGirderVol + overAreaSize * colen

                            '获取上面柱，墙在对应的上层柱墙投影面积
                            Dim objsOverareaCol As Collection = OrderAreaGraphysByElevation1(objParam)

                            If objsOverareaCol Is Nothing = False AndAlso objsOverareaCol.Count > 0 Then
                                Dim Cs As New OverObjClass
                                Cs.obj = curGirderOverArea
                                ' Cs spans the height band the two girders share; for example, a
                                ' girder spanning 2400 to 3000 and a crossing girder spanning 2500
                                ' to 2900 give a band of 2500 to 2900.
                                Cs.upHeight = Math.Min(height, subjectHeight)
                                Cs.downHeight = Math.Max(subjectBottom, curbottom)
                                Cs.id = elem.Id.IntegerValue
                                For Each colW As Collection In objsOverareaCol
                                    Dim overObjs As Collection = Nothing
                                    GetOverObjWithoutRepeat(Cs, colW, overObjs)
                                    If overObjs Is Nothing = False AndAlso overObjs.Count > 0 Then
                                        For Each ob As OverObjClass In overObjs
                                            ' Objects with id 0 or a DBNull id are not deducted.
                                            If IsDBNull(ob.id) = False AndAlso ob.id <> 0 Then
                                                Dim overh As Integer = 0
                                                ' IsCross fills overh with the object's height
                                                ' overlap with the band, and that object's area
                                                ' times overh is removed from the volume.
                                                If IsCross(Cs.upHeight, Cs.downHeight, ob.upHeight, ob.downHeight, overh) = True Then
                                                    crossGirderVol = crossGirderVol - ob.obj.CalcArea * overh
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                            ' Deductions larger than what has been accumulated leave the total at
                            ' zero rather than negative.
                            If crossGirderVol < 0 Then crossGirderVol = 0
                            ' On this path the id is recorded regardless of piece length, unlike
                            ' the credited paths, which need more than 1 unit.
                            If col3DCheckId.Contains(elem.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                            End If
                        End If

                        ' Every piece that is not skipped reaches this call, whether it was
                        ' credited, turned into volume, or neither.
                        AddGirderParam(elem, paramAreaCover, CInt(subjectHeight), CInt(curbottom), girderParam, objParam, Poleobjs)
                    Next
                End If
            End If
        Next

    End Sub

    '获取比当前梁大的梁
    Public Function IsHaveBiggerGirder(ByVal crossGirderParam As Collection, ByVal curAreaGraphy As CadLib.GraphicsBlock, ByVal curGirder As Element, ByRef bigger As Element, ByRef IsEqual As Boolean, ByRef count As Double) As Boolean
        ' Searches colGirder for a main girder, other than the current and crossing girders, that
        ' starts or ends at the crossing girder's endpoint inside curAreaGraphy. It returns True,
        ' setting bigger, when that girder's GetGriderHeight value is strictly above upHeight, and
        ' counts equal-valued matches. bigger and IsEqual are never cleared here, so callers reset
        ' them; count is left untouched on the early False returns.
        If crossGirderParam Is Nothing OrElse crossGirderParam.Count = 0 Then Return False
        '获取梁集合
        Dim g2 As Element = crossGirderParam(1)
        Dim ps As CadLib.PointDouble = crossGirderParam(2)
        Dim pe As CadLib.PointDouble = crossGirderParam(3)
        Dim Begheight As Integer = crossGirderParam(4)
        Dim Endheight As Integer = crossGirderParam(5)
        Dim upHeight As Integer = crossGirderParam(6)
        Dim girderGraphy2 As CadLib.GraphicsBlock = crossGirderParam(7)
        ' At least two girders are needed in colGirder, since the current girder is excluded from
        ' the search.
        If colGirder Is Nothing OrElse colGirder.Count = 0 OrElse colGirder.Count = 1 Then Return False
        count = 1
        Dim q As New Judgement
        For Each curG As Element In colGirder
            If curG.Id = curGirder.Id OrElse curG.Id = g2.Id Then Continue For
            '过滤板下主梁
            If q.IsMainGirder(m_doc, curG) = False Then Continue For
            Dim subjectHeight As Integer = 0
            Dim subjrctBottom As Integer = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, curG, subjrctBottom, subjectHeight)
            ' The candidate's height range must meet the crossing girder's; the literal 0 discards
            ' the overlap output.
            If IsCross(Begheight, Endheight, subjectHeight, subjrctBottom, 0) = False Then Continue For
            Dim subjectbelowHeight As Integer = 0
            Dim subjectLenth As Integer = 0
            GetGriderHeight(m_doc, curG, subjectbelowHeight, subjectLenth, m_app)
            ' Candidates whose value is below upHeight are dropped, which leaves only equal or
            ' higher ones.
            If subjectbelowHeight < upHeight Then Continue For
            '判断是否关联楼板
            Dim curGirderAreaGraphy As CadLib.GraphicsBlock = ConstructGirderAreaObj(curG)
            ' The candidate's area must overlap the crossing girder's area.
            If IsOverGraphy(curGirderAreaGraphy, girderGraphy2) = False Then Continue For
            Dim girderCompGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curG)
            If girderCompGraphy Is Nothing Then Continue For
            Dim sP As New CadLib.PointDouble
            Dim eP As New CadLib.PointDouble
            girderCompGraphy.GetBegEndPoint(sP, eP)
            '判断四点是否与 ntersectPoint相等
            If LayerObjectClass.IsVisible(curAreaGraphy, ps) Then
                If ComponentMath.IsSamePoint(sP, ps) = True OrElse ComponentMath.IsSamePoint(eP, ps) = True Then
                    ' A strictly higher candidate ends the search at once. An equal one increments
                    ' count and sets IsEqual; for example, two equal matches give count 3 with
                    ' IsEqual True.
                    If subjectbelowHeight > upHeight Then bigger = curG : Return True
                    count = count + 1
                    IsEqual = True
                End If
            ElseIf LayerObjectClass.IsVisible(curAreaGraphy, pe) Then
                If ComponentMath.IsSamePoint(sP, pe) = True OrElse ComponentMath.IsSamePoint(eP, pe) = True Then
                    If subjectbelowHeight > upHeight Then bigger = curG : Return True
                    count = count + 1
                    IsEqual = True
                End If
            End If
        Next
        ' Reaching here means no strictly higher girder was found, although count and IsEqual may
        ' still report equal-level matches.
        Return False
    End Function
End Class
