' Computes how much of one cut segment's overlap with neighbouring walls is counted for the
' current wall (curEle) and returns that summed length. CalcSubLen1 keeps only colliding walls of
' certain classes and builds an area outline for the current wall and for each partner. It
' overlays CurGraphy with each partner outline, and from each overlap piece it removes the lengths
' already covered by pole and chimney/pillar outlines. A chain of tie-break rules then decides
' whether each piece counts; these rules use shared endpoints, parallelism, containment, wall
' type, top height, thickness, height and element Id. Counted pieces are reported through the
' ByRef collections, and chimney/pillar outlines are appended to wallObjs so that later partners
' subtract them. The method relies on instance state set beforehand: curEle, m_doc, m_app,
' upheight, downHeight, CadObj and CurGraphy.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports CADLib
Imports CADLib.CadCore
Imports CADLib.ModelSpace
Imports CADLib.ModelSpaceCompent
Imports CADLib.MathClass
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports ComponentLib.CenterLineClass
Imports ComponentLib.ComponentConvert
Imports ComponentLib.ComponentConvertHelp
Imports ComponentLib.ComponentCtlPoint
Imports ElevationLib
Imports BaseControlLib
Imports ElevationLib.ElevationClass
Imports ElevationLib.ElevationCommon
Imports ElevationLib.ElevationConvert
Imports ElevationLib.ElevationCtlPoint
Imports CptLib.WallAreaClass
Imports CptLib.OverObjClass
Imports CptLib.CptService
Imports ElevationLib.ElevationService
Imports CptLib
Imports ElevationLib.MemoryProperData
Imports RevitGeometryLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "计算墙的面积"

    ''' <summary>
    ''' 计算单墙体子轮廓的长度
    ''' </summary>
    Private Function CalcSubLen1(ByVal colCrossWall As Collection, ByVal cutObj As GraphicsBlock, ByVal zPly As Double, ByVal isUltra As Boolean,
                                 ByVal idQqOrDE As Boolean, ByVal Poleobjs() As GraphicsBlock,
                                 ByRef colWallAreaObj As Collection, ByRef wallObjs() As GraphicsBlock, ByRef col3DCheckId As Collection) As Integer
        ' Accumulated as Double, but the function returns Integer, so the final Return rounds it
        ' to the nearest whole number.
        Dim sumLen As Double = 0             '总长度
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If
        ' Created here so the Add calls near the end never hit Nothing; because it is ByRef, the
        ' caller receives the new collection.
        If colWallAreaObj Is Nothing Then
            colWallAreaObj = New Collection
        End If

        Dim perlen As Double = 0       '单段长度
        ' Copied from the instance's upheight and downHeight; only the top value is used later, to
        ' test whether each partner spans it.
        Dim upMaxHight As Integer = upheight
        Dim downMinHight As Integer = downHeight
        If isUltra = True Then    '大于CGCondition 建筑才使用下解
            ' With isUltra set, the wall must rise more than CGCondition above its bottom. For
            ' example, upheight 3000, downHeight 1000 and CGCondition 2000 give 3000 <= 3000, so
            ' the method returns 0.
            If upMaxHight <= downMinHight + CGCondition Then
                Return 0
            End If
            downMinHight = downMinHight + CGCondition
        End If

        Dim cutObjBegPoint As New PointDouble
        Dim cutObjEndPoint As New PointDouble
        ' The cut segment's endpoints are compared later against partner centerline endpoints and
        ' partner outlines.
        cutObj.GetBegEndPoint(cutObjBegPoint, cutObjEndPoint)
        '判断 是否是 qq墙  或 DE墙 按WALL 的 面积
        Dim tBeTwnPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
        Dim CurWallOBJ As GraphicsBlock = Nothing
        Dim sClassName As String = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, BWProperty.pubClassName)
        ' Walls of class ClassWallQ get an area built from the element itself; all others get a
        ' graphic built from the supplied zPly. CurWallOBJ is used for containment tests, not for
        ' the overlay.
        If sClassName = BWProperty.ClassWallQ Then
            CurWallOBJ = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            CurWallOBJ = BaseGraphy.GetWallGraphy(curEle, zPly)
        End If


        ' Height of the current wall; it is compared with each partner's height (curWallHeight) in
        ' the tie-breaks below.
        Dim cutObjHeightLen As Integer = GetWallHeight(m_doc, curEle)
        ' Used only for its IsSameTypeWall test inside the loop.
        Dim colWall As New Judgement
        ' Non-Wall elements in the collection are ignored silently.
        For Each objChkWall As Element In colCrossWall   '遍历碰撞到的墙
            If TypeOf objChkWall Is Wall Then
                Dim secondWallClassName As String = MemoryProperDataClass.GetComponentClassName(objChkWall, m_doc, BWProperty.pubClassName)
                ' A partner is kept only if it is a T-wall or Q-wall, or its class is ClassWallQ
                ' or ClassFaceChimney.
                If IsTWall(objChkWall) = False AndAlso IsQWall(objChkWall) = False AndAlso secondWallClassName <> BWProperty.ClassWallQ AndAlso secondWallClassName <> BWProperty.ClassFaceChimney Then Continue For
                ' A T-wall current element pairs only with T-wall partners.
                If IsTWall(curEle) = True Then
                    If IsTWall(objChkWall) = False Then Continue For
                Else
                    ' A current element of class ClassFaceChimney or ClassPillar never takes
                    ' length from a ClassWallQ partner.
                    If (sClassName = BWProperty.ClassFaceChimney OrElse sClassName = BWProperty.ClassPillar) AndAlso secondWallClassName = BWProperty.ClassWallQ Then Continue For
                End If
                '获取墙的顶部和底部高度
                Dim wallUpHeight As Integer = 0
                Dim walldownHeight As Integer = 0
                ' Absolute top and bottom of the partner; they are later stored on the
                ' OverObjClass record.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, objChkWall, wallUpHeight, walldownHeight)
                ' Partner thickness, chosen through idQqOrDE; it sizes the partner outline and
                ' drives the thickness tie-breaks.
                Dim secondPly As Double = GetWallPly(objChkWall, idQqOrDE)
                Dim wallHeight As Integer = 0  '计算墙的 高度  
                ' Only partners whose vertical span contains the current wall's top are processed;
                ' others contribute nothing. The range is inclusive at both ends.
                If upMaxHight <= wallUpHeight AndAlso upMaxHight >= walldownHeight Then
                    ' Despite its name, this is the partner's height, while cutObjHeightLen is the
                    ' current wall's height.
                    Dim curWallHeight As Integer = GetWallHeight(m_doc, objChkWall)
                    Dim isWallUpSame As Boolean = False
                    ' An equal top is what sends same-type pairs into the finer tie-breaks;
                    ' differing tops count the piece directly.
                    If upMaxHight = wallUpHeight Then
                        isWallUpSame = True
                    End If
                    Dim centerLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, objChkWall)
                    ' A partner without a centerline graphic is skipped, because its endpoints
                    ' drive the containment flags.
                    If centerLineObj Is Nothing Then Continue For
                    Dim centLinePoint As PointDouble
                    Dim centLinePoint1 As PointDouble
                    centerLineObj.GetBegEndPoint(centLinePoint, centLinePoint1)
                    Dim secondWallObj As GraphicsBlock = Nothing
                    ' For a Q-wall meeting a T-wall, the partner outline is the T-wall's midline,
                    ' extended to the current wall by GetExtendWallLocation and buffered by half
                    ' the partner thickness. If the extension fails, the partner is skipped.
                    If IsQWall(curEle) = True AndAlso IsTWall(objChkWall) = True Then
                        Dim curEleColl As New Collection
                        curEleColl.Add(curEle)
                        Dim extendwall As GraphicsBlock = BaseGraphy.GetWallMidlineObj(objChkWall)
                        extendwall = GetExtendWallLocation(extendwall, objChkWall, curEle)
                        If extendwall Is Nothing Then Continue For
                        Dim secondTBeTwnPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, objChkWall)
                        Dim AreaBuffObj As GraphicsBlock = BaseGraphy.GetAreaObj(extendwall, secondPly / 2)
                        secondWallObj = AreaBuffObj
                    ElseIf secondWallClassName = BWProperty.ClassWallQ Then
                        secondWallObj = BaseGraphy.ConstructWallAreaObj(objChkWall)
                    Else
                        secondWallObj = BaseGraphy.GetWallGraphy(objChkWall, secondPly)
                    End If
                    If secondWallObj Is Nothing Then Continue For
                    '获取交 集
                    Dim blocks() As GraphicsBlock = Nothing
                    ' The overlay uses CurGraphy, not CurWallOBJ. Each returned block is an
                    ' overlap piece whose length may be counted.
                    OverlayClass.GetOverObj1Graphy(CadObj, CurGraphy, secondWallObj, blocks)
                    If blocks Is Nothing Then Continue For
                    Dim isCurveContalinOtherPoint As Boolean = False
                    ' True when the cut segment shares an endpoint with the partner's centerline,
                    ' which is taken to mean the walls meet end to end.
                    If ComponentMath.IsSamePoint(cutObjBegPoint, centLinePoint) OrElse ComponentMath.IsSamePoint(cutObjBegPoint, centLinePoint1) OrElse
                        ComponentMath.IsSamePoint(cutObjEndPoint, centLinePoint) OrElse ComponentMath.IsSamePoint(cutObjEndPoint, centLinePoint1) Then
                        isCurveContalinOtherPoint = True
                    End If
                    ' Tie-break used only when two same-type walls also match in top, thickness
                    ' and height.
                    Dim compare As Boolean = IsBigger(curEle, objChkWall, False)  '判断是那个大
                    Dim isContainCurveObjPoint As Boolean = False
                    Dim isContainSecondObjPoint As Boolean = False
                    ' A partner centerline endpoint lying on CurWallOBJ's path sets both flags. If
                    ' neither endpoint does, one that passes IsVisible against CurWallOBJ sets
                    ' only isContainCurveObjPoint. So isContainSecondObjPoint implies
                    ' isContainCurveObjPoint.
                    If OverlayClass.IsOnObjPath(CurWallOBJ, centLinePoint) OrElse OverlayClass.IsOnObjPath(CurWallOBJ, centLinePoint1) Then
                        isContainSecondObjPoint = True
                        isContainCurveObjPoint = True
                    ElseIf LayerObjectClass.IsVisible(CurWallOBJ, centLinePoint) OrElse LayerObjectClass.IsVisible(CurWallOBJ, centLinePoint1) Then
                        isContainCurveObjPoint = True
                    End If
                    Dim isContainWallObj As Boolean = False
                    ' These mirror the flags above, tested the other way: cut segment endpoints
                    ' against the partner outline. isContainSecondObjFouPoint implies
                    ' isContainWallObj.
                    Dim isContainSecondObjFouPoint As Boolean = False
                    '包含四点
                    If OverlayClass.IsOnObjPath(secondWallObj, cutObjBegPoint) OrElse
                        OverlayClass.IsOnObjPath(secondWallObj, cutObjEndPoint) Then
                        isContainSecondObjFouPoint = True     '包含在内
                        isContainWallObj = True
                    ElseIf LayerObjectClass.IsVisible(secondWallObj, cutObjBegPoint) OrElse
                        LayerObjectClass.IsVisible(secondWallObj, cutObjEndPoint) Then
                        isContainWallObj = True     '含有点
                    End If
                    Dim isSameObj As Boolean = colWall.IsSameTypeWall(m_doc, objChkWall, curEle)    '判断是否是同类墙
                    ' isAllIn stays True unless a side line of the current wall fails
                    ' IsLineOverAreaGraphy against the partner outline; an empty array leaves it
                    ' True.
                    Dim cpLine() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
                    Dim isAllIn As Boolean = True
                    For i As Integer = 0 To cpLine.Length - 1
                        If OverlayClass.IsLineOverAreaGraphy(cpLine(i), secondWallObj) = False Then
                            isAllIn = False
                            Exit For
                        End If
                    Next
                    Dim cutObjwallLen As Double = 0
                    If wallHeight < cutObjHeightLen OrElse (isContainSecondObjPoint = False AndAlso isContainCurveObjPoint = True) Then
                        Dim overBlocks() As GraphicsBlock = Nothing
                        OverlayClass.GetOverGraphy(CadObj, CurWallOBJ, secondWallObj, overBlocks)
                        If overBlocks IsNot Nothing Then
                            For Each overBlock As GraphicsBlock In overBlocks
                                cutObjwallLen += overBlock.CalcArea
                            Next
                        End If
                    End If
                    '与墙有交集
                    For Each blockObj As GraphicsBlock In blocks
                        '1.获取多边形范围
                        Dim sudLen As Integer = 0
                        ' subCurveLen1 collects lengths of this piece already covered by poles and
                        ' by earlier chimney/pillar outlines; it accumulates across both arrays.
                        Dim subCurveLen1 As Double = 0
                        If Poleobjs IsNot Nothing Then
                            For sudLen = 0 To Poleobjs.Length - 1
                                ' A pole that fully contains the piece ends the scan early, and
                                ' the check after the loop drops the whole piece. Otherwise each
                                ' partial overlap found by LineArea adds the distance between the
                                ' two points it returns in buffObj.
                                If LayerObjectClass.IsFullContain(Poleobjs(sudLen), blockObj) = True Then
                                    Exit For
                                Else
                                    Dim buffObj As New Collection
                                    If ComponentMath.LineArea(blockObj, Poleobjs(sudLen), buffObj) <> 0 Then
                                        subCurveLen1 += MathClass.CalcDistance(buffObj(1), buffObj(2), buffObj(3), buffObj(4))

                                    End If
                                End If
                            Next
                            ' Reaching the end leaves sudLen equal to the array length, so a
                            ' smaller value means Exit For fired on full containment.
                            If sudLen < Poleobjs.Length Then
                                Continue For
                            End If
                        End If
                        ' Repeats the pole logic for wallObjs, which grows with chimney/pillar
                        ' outlines at the end of each partner's pass. Partners met later in this
                        ' loop therefore subtract them too.
                        If wallObjs IsNot Nothing Then
                            For sudLen = 0 To wallObjs.Length - 1
                                If LayerObjectClass.IsFullContain(wallObjs(sudLen), blockObj) = True Then
                                    Exit For
                                Else
                                    Dim buffObj As New Collection
                                    If ComponentMath.LineArea(blockObj, wallObjs(sudLen), buffObj) <> 0 Then
                                        subCurveLen1 += MathClass.CalcDistance(buffObj(1), buffObj(2), buffObj(3), buffObj(4))

                                    End If
                                End If
                            Next
                            If sudLen < wallObjs.Length Then
                                Continue For
                            End If
                        End If
                        perlen = blockObj.CalcLen
                        ' Pieces fully consumed by deductions are dropped. For example, CalcLen
                        ' 1250.6 minus 300.2 leaves 950.4, which CInt rounds to 950.
                        If perlen - subCurveLen1 <= 0 Then
                            Continue For
                        Else
                            perlen = CInt(perlen - subCurveLen1)
                        End If

                        ' Record of the partner outline, Id and vertical span; it is handed back
                        ' only if the piece is counted.
                        Dim tmpObj = New OverObjClass
                        tmpObj.obj = secondWallObj
                        tmpObj.id = objChkWall.Id.IntegerValue
                        tmpObj.upHeight = wallUpHeight
                        tmpObj.downHeight = walldownHeight
                        Dim isCopy As Boolean = False
                        ' Shared endpoint: pieces from partners of another type, or with a
                        ' different top, count. With equal tops, a piece counts only if the
                        ' partner is taller than the current wall.
                        If isCurveContalinOtherPoint = True Then
                            If isSameObj = True Then
                                If isWallUpSame = True Then
                                    If curWallHeight > cutObjHeightLen Then
                                        isCopy = True
                                    End If     '墙的高度大于洞的高度
                                Else
                                    isCopy = True
                                End If
                            Else
                                isCopy = True
                            End If
                        Else

                            '墙的轴线 和墙的偏移线 是平行的
                            If LayerObjectClass.IsParallelObj(cutObj, centerLineObj) = True Then

                                ' Cut segment parallel to the partner centerline, same type and
                                ' equal top: the thinner wall takes the piece. With equal
                                ' thickness, the shorter wall takes it. With equal height too, the
                                ' wall with the smaller element Id takes it.
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If tBeTwnPly < secondPly Then '判断墙 的偏移大小
                                            isCopy = True
                                        ElseIf Math.Abs(tBeTwnPly - secondPly) < 0.00001 Then '相等
                                            If cutObjHeightLen < curWallHeight Then '判断墙的高度
                                                isCopy = True
                                            ElseIf Math.Abs(cutObjHeightLen - curWallHeight) < 0.00001 Then  '墙高一样（高度相同，但是不知道是哪面墙）

                                                If curEle.Id.IntegerValue < objChkWall.Id.IntegerValue Then '墙ID小的墙
                                                    isCopy = True
                                                End If
                                            End If
                                        End If
                                    Else '墙顶不一样
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If
                            ElseIf isContainWallObj = False AndAlso isContainCurveObjPoint = False Then
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If tBeTwnPly < secondPly Then '判断墙 的偏移大小
                                            isCopy = True
                                        ElseIf Math.Abs(tBeTwnPly - secondPly) < 0.00001 Then '相等
                                            If cutObjHeightLen < curWallHeight Then '判断墙的高度
                                                isCopy = True
                                            ElseIf Math.Abs(cutObjHeightLen - curWallHeight) < 0.00001 Then
                                                ' Final tie-break for this containment case:
                                                ' IsBigger decides when thickness and height are
                                                ' equal.
                                                If compare = True Then
                                                    isCopy = True       '切出来的一段大于碰撞墙的一段 
                                                End If
                                            End If
                                        End If
                                    Else '墙顶不一样
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If

                            ElseIf isContainWallObj = True AndAlso isContainCurveObjPoint = False Then
                                ' Partner outline holds a cut endpoint but not vice versa: with
                                ' equal tops, the piece counts when the current wall is no taller
                                ' than the partner.
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If cutObjHeightLen <= curWallHeight Then   '切出来的一段高度小于碰撞到墙的一段高度
                                            isCopy = True
                                        End If
                                    Else '墙顶不一样
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If

                            ElseIf isContainCurveObjPoint = True AndAlso isContainWallObj = False Then
                                ' Same rule as the previous branch but strict, so equal heights do
                                ' not count here.
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If cutObjHeightLen < curWallHeight Then   '切出来的一段高度小于碰撞到墙的一段高度
                                            isCopy = True
                                        End If
                                    Else '墙顶不一样
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If
                            ElseIf isContainSecondObjFouPoint = False AndAlso isContainSecondObjPoint = True Then
                                ' Both-way containment where a centerline endpoint lies on the
                                ' current path but no cut endpoint lies on the partner path. If
                                ' neither lies on a path, no branch applies and the piece is not
                                ' counted.
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If cutObjHeightLen <= curWallHeight Then
                                            isCopy = True
                                        End If
                                    Else '墙顶不一样
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If
                            ElseIf isContainSecondObjFouPoint = True AndAlso isContainSecondObjPoint = True Then
                                ' Both endpoints lie on the other outline's path: same tie-break
                                ' chain as the first non-parallel case, ending with IsBigger.
                                If isSameObj = True Then
                                    If isWallUpSame = True Then
                                        If tBeTwnPly < secondPly Then '判断墙 的偏移大小
                                            isCopy = True
                                        ElseIf Math.Abs(tBeTwnPly - secondPly) < 0.00001 Then '相等
                                            If cutObjHeightLen < curWallHeight Then '判断墙的高度
                                                isCopy = True
                                            ElseIf Math.Abs(cutObjHeightLen - curWallHeight) < 0.00001 Then
                                                If compare = True Then
                                                    isCopy = True       '切出来的一段大于碰撞墙的一段 
                                                End If
                                            End If
                                        End If
                                    Else
                                        isCopy = True
                                    End If
                                Else
                                    isCopy = True
                                End If
                            End If
                        End If
                        ' Each path through these nested checks adds perlen to the sum.
                        If isCopy = True Then
                            If wallHeight < cutObjHeightLen Then
                                sumLen += perlen
                            Else
                                If isAllIn = True Then
                                    sumLen += perlen
                                Else
                                    If isContainSecondObjPoint = False AndAlso isContainCurveObjPoint = True Then
                                        sumLen += perlen
                                    Else
                                        sumLen += perlen
                                    End If
                                End If
                            End If
                            ' Partner Ids are keyed by their string form, so each partner is added
                            ' once no matter how many pieces it contributes.
                            If col3DCheckId.Contains(objChkWall.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(objChkWall.Id.IntegerValue, objChkWall.Id.IntegerValue.ToString(), Nothing, Nothing)
                            End If
                            ' One record is added per counted piece, so a partner can appear
                            ' several times.
                            colWallAreaObj.Add(tmpObj)
                        End If
                    Next
                    ' Chimney and pillar outlines are appended whether or not any piece counted.
                    ' Because wallObjs is ByRef, the caller receives the grown array.
                    If secondWallClassName = BWProperty.ClassFaceChimney OrElse secondWallClassName = BWProperty.ClassPillar Then
                        If wallObjs Is Nothing Then
                            wallObjs = New GraphicsBlock(0) {}
                        Else
                            ' ReDim Preserve to the old length adds one slot, which the next line
                            ' fills.
                            ReDim Preserve wallObjs(wallObjs.Length)
                        End If
                        wallObjs(wallObjs.Length - 1) = secondWallObj
                    End If

                End If

            End If
        Next

        ' Implicit Double-to-Integer conversion rounds to the nearest integer, with halves going
        ' to the even value.
        Return sumLen

    End Function
#End Region

End Class
