' Measures how much of a decoration element's surface is covered by steps, rampways, YD pieces and
' stairs, using Revit geometry together with the 2D area routines of CptLib. Each method first
' splits the decoration solid against each group of crossing elements with GetInterAndDiffSolid or
' GetInterAndDiffSolidStair, and one complement collection is shared across the groups. A planar
' face is flattened into GraphicsWithHole pieces, and GetAreaGraphyParam attaches each group's
' footprint at its own priority. GetModuleOverObj then resolves the overlaps so that areas can be
' summed by priority, while non-planar faces fall back to solid intersections measured with
' GetNeedSubArea. Matched element ids are recorded once each in the QM3DCheckIdClass collections,
' and results leave through ByRef outputs or, for GetTJQOrQQDedStairArea, the return value.
Imports Autodesk.Revit.DB
Imports CPTCalc.CalcGeometry3D
Imports CPTCalc.CalcTransform
Imports CptLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


#Region "成员变量"

#End Region

#Region "根据体求出柱子,墙,梁等元素与装饰的交集"

    ''' <summary>
    ''' 计算柱,墙,梁等的装饰面积
    ''' </summary>
    ''' <param name="wqmDeco"></param>
    ''' <param name="face"></param>
    ''' <param name="decSolid"></param>
    ''' <param name="cutObj"></param>
    ''' <param name="colCrossStep"></param>
    ''' <param name="colCrossRampway"></param>
    ''' <param name="colCrossYD"></param>
    ''' <param name="stepArea"></param>
    ''' <param name="rampwayArea"></param>
    ''' <param name="ydArea"></param>
    ''' <remarks></remarks>
    Private Sub GetOtherCptArea(wqmDeco As Element, face As Face, decSolid As Solid, _
                                cutObj As CadLib.GraphicsBlock, colCrossStep As Collection, colCrossRampway As Collection, _
                                colCrossYD As Collection, ByRef stepArea As Double, _
                                ByRef rampwayArea As Double, ByRef ydArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' There is nothing to measure when all three crossing groups are empty or Nothing, so the
        ' ByRef outputs keep the caller's values.
        If (colCrossStep Is Nothing OrElse colCrossStep.Count = 0) AndAlso (colCrossRampway Is Nothing OrElse colCrossRampway.Count = 0) AndAlso (colCrossYD Is Nothing OrElse colCrossYD.Count = 0) Then
            Exit Sub
        End If

        ' Without the decoration solid no intersections can be formed, and this exit also leaves
        ' the outputs unchanged.
        If decSolid Is Nothing Then
            Exit Sub
        End If

        Dim colCrossOther As New Collection
        Dim extrSolid As Solid = decSolid
        ' The same Collection object is handed to all three GetInterAndDiffSolid calls and to the
        ' GetInterSolid fallback, so any entries one call leaves in it are seen by the later
        ' calls.
        Dim colSolid_Complement As New Collection

        '垫层的图形面积
        Dim colStepSolidInfo_Common As New List(Of SolidInfo)
        Dim colStepSolidInfo_Complement As New List(Of SolidInfo)
        Dim colDJAreaSolidInfo As New List(Of SolidInfo)

        ' For steps, the Common list is the part overlapping the decoration and the Complement
        ' list is the remainder; both are passed to GetAreaGraphyParam at priority 1 below.
        GetInterAndDiffSolid(extrSolid, colCrossStep, colStepSolidInfo_Common, colStepSolidInfo_Complement, colSolid_Complement, False)

        '找路沿装饰条的图形面积
        Dim colLYZSolidInfo_Common As New List(Of SolidInfo)
        Dim colLYZSolidInfo_Complement As New List(Of SolidInfo)
        Dim colLYZAreaSolidInfo As New List(Of SolidInfo)
        ' Rampway pieces, later tagged with priority 2.
        GetInterAndDiffSolid(extrSolid, colCrossRampway, colLYZSolidInfo_Common, colLYZSolidInfo_Complement, colSolid_Complement, False)

        Dim colYDSolidInfo_Common As New List(Of SolidInfo)
        Dim colYDSolidInfo_Complement As New List(Of SolidInfo)
        Dim colYDAreaSolidInfo As New List(Of SolidInfo)
        ' YD pieces, later tagged with priority 3 and summed in the final Else branch of the
        ' totals loop.
        GetInterAndDiffSolid(extrSolid, colCrossYD, colYDSolidInfo_Common, colYDSolidInfo_Complement, colSolid_Complement, False)

        Dim originFace0 As Line = Nothing
        Dim originFace1 As Line = Nothing
        Dim originFacePT0 As XYZ = Nothing
        Dim vectorFace0 As XYZ = Nothing
        Dim vectorFace1 As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        ' xRef and yRef stay 0, and xyzRef starts as "+X+Y" and is passed to
        ' GetRelativeCoordinate; all three are copied into nAxisInformation afterwards.
        Dim xyzRef As String = "+X+Y"
        Dim nAxisInformation As New MTJClass.AxisInformation

        ' isCpt guards the solid fallback, so the three GetInterSolid intersections are computed
        ' at most once.
        Dim isCpt = True

        Dim djArea As Double = 0 ' DecObj垫层部分面积
        Dim lyzArea As Double = 0 ' DecObj路沿装饰条面积
        Dim ydAreaCpt As Double = 0 ' DecObj雨珊装饰条面积

        Dim objFace As Face = face
        If objFace IsNot Nothing Then
            If TypeOf (objFace) Is PlanarFace Then '平面用面求相交计算，否则用体
                Dim nIsFurring As Boolean = False
                ' A planar face has a single normal, so sampling at UV (0.5, 0.5) is enough. A Z
                ' component within PRECISION of +1 or -1 marks a horizontal face; for example, a
                ' floor top with normal (0,0,1) gives |1-1| = 0.
                If Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    nIsFurring = True
                End If

                '通过面取坐标信息
                Dim isOK = GetRelativeCoordinate(objFace, originFace0, originFace1, originFacePT0, vectorFace0, vectorFace1, xyzRef)
                ' When no local frame can be built for the face, nothing is summed and the jump
                ' skips the result block, so the outputs keep their previous values.
                If isOK = False Then GoTo NextSolid

                '获取坐标轴信息
                nAxisInformation.axisX = originFace0
                ' The axis record must be complete before the non-horizontal
                ' TransformFaceToAreaGraphy overload and GetAreaGraphyParam read it, so that the
                ' face and the crossing footprints land in the same 2D system.
                nAxisInformation.axisY = originFace1
                nAxisInformation.originPt = originFacePT0
                nAxisInformation.vectorX = vectorFace0
                nAxisInformation.vectorY = vectorFace1
                nAxisInformation.yRef = yRef
                nAxisInformation.xRef = xRef
                nAxisInformation.xyzRef = xyzRef

                '转为GraphicsWithHole
                Dim arrGraphicsWithHoleCpt As GraphicsWithHole() = Nothing
                If nIsFurring Then
                    '如果面的法线Z为1或-1，则将面投影到XOY平面，不绕X-Y轴旋转为0
                    TransformFaceToAreaGraphy(objFace, arrGraphicsWithHoleCpt)
                Else
                    ' 非地面处理
                    TransformFaceToAreaGraphy(objFace, nAxisInformation, arrGraphicsWithHoleCpt)
                End If

                ' If the face yields no 2D pieces there is no area to measure, and the code takes
                ' the same jump as above.
                If arrGraphicsWithHoleCpt Is Nothing Then GoTo NextSolid

                ' Each GraphicsWithHole piece is resolved on its own, and its areas are added to
                ' the running totals.
                For Each GHPart In arrGraphicsWithHoleCpt
                    '根据自己定义的面获overObj取GraphicsWithHole
                    Dim lstBasicOverObjClass As List(Of BasicOverObjClass1) = Nothing

                    ' The three calls share lstBasicOverObjClass, which starts as Nothing and
                    ' collects each group's footprints tagged with priorities 1, 2 and 3. The
                    ' totals loop below switches on that tag.
                    GetAreaGraphyParam(GHPart, objFace, nIsFurring, colStepSolidInfo_Complement, colStepSolidInfo_Common, nAxisInformation, 1, lstBasicOverObjClass)
                    GetAreaGraphyParam(GHPart, objFace, nIsFurring, colLYZSolidInfo_Complement, colLYZSolidInfo_Common, nAxisInformation, 2, lstBasicOverObjClass)
                    GetAreaGraphyParam(GHPart, objFace, nIsFurring, colYDSolidInfo_Complement, colYDSolidInfo_Common, nAxisInformation, 3, lstBasicOverObjClass)

                    ' If none of the groups produced a footprint on this piece, the piece adds no
                    ' area.
                    If lstBasicOverObjClass IsNot Nothing AndAlso lstBasicOverObjClass.Count <> 0 Then
                        Dim basicOverObjClassPart As New BasicOverObjClass1
                        ' The face piece itself goes in at priority 0 as the base that
                        ' GetModuleOverObj divides among the tagged footprints.
                        basicOverObjClassPart.priority = 0
                        basicOverObjClassPart.obj = GHPart

                        Dim basicOverObjClasses As List(Of BasicOverObjClass) = Nothing
                        GetModuleOverObj(basicOverObjClassPart, lstBasicOverObjClass, basicOverObjClasses)

                        If basicOverObjClasses IsNot Nothing AndAlso basicOverObjClasses.Count <> 0 Then
                            ' Each resolved piece adds its CalcArea to the total for its priority;
                            ' for example, priority-1 pieces of 0.2 and 0.3 give a djArea of 0.5.
                            For Each overObj In basicOverObjClasses
                                If overObj.priority = 1 Then
                                    djArea = djArea + overObj.obj.CalcArea

                                    ' Collection.Add raises an error on a duplicate key, so the id
                                    ' string is checked first. An element that touches several
                                    ' pieces is therefore recorded once.
                                    If QM3DCheckIdClass.colStep.Contains(overObj.id.ToString) = False Then
                                        QM3DCheckIdClass.colStep.Add(overObj.id, overObj.id.ToString)
                                    End If
                                ElseIf overObj.priority = 2 Then
                                    lyzArea = lyzArea + overObj.obj.CalcArea

                                    If QM3DCheckIdClass.colRampway.Contains(overObj.id.ToString) = False Then
                                        QM3DCheckIdClass.colRampway.Add(overObj.id, overObj.id.ToString)
                                    End If
                                Else
                                    ' Every priority other than 1 or 2 lands here, and its id is
                                    ' recorded in colRampway, as for priority 2.
                                    ydAreaCpt = ydAreaCpt + overObj.obj.CalcArea

                                    If QM3DCheckIdClass.colRampway.Contains(overObj.id.ToString) = False Then
                                        QM3DCheckIdClass.colRampway.Add(overObj.id, overObj.id.ToString)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Else
                ' A non-planar face is measured from solid intersections instead of 2D outlines.
                If isCpt Then
                    '垫层的图形面积
                    colDJAreaSolidInfo = GetInterSolid(colCrossStep, extrSolid, colSolid_Complement, False)
                    '垫层结束

                    '找路沿装饰条的图形面积
                    colLYZAreaSolidInfo = GetInterSolid(colCrossRampway, extrSolid, colSolid_Complement, False)
                    '求面积结束

                    '雨珊
                    colYDAreaSolidInfo = GetInterSolid(colCrossYD, extrSolid, colSolid_Complement, False)

                    isCpt = False
                End If

                '计算面积(单位转为平方毫米)
                djArea = GetNeedSubArea(objFace, colDJAreaSolidInfo, False) * 1000 * 1000
                '计算面积(单位转为平方毫米)
                lyzArea = GetNeedSubArea(objFace, colLYZAreaSolidInfo, False) * 1000 * 1000
                '计算面积(单位转为平方毫米)
                ydAreaCpt = GetNeedSubArea(objFace, colYDAreaSolidInfo, False) * 1000 * 1000
            End If

            ' Results are published only when the step, rampway or rain-grate area is non-zero.
            ' Otherwise the caller's values are left as they were.
            If lyzArea <> 0 OrElse djArea <> 0 OrElse ydAreaCpt <> 0 Then
                ' Each call replaces the caller's three values as a set, so a zero total here
                ' still overwrites the matching output.
                stepArea = djArea
                rampwayArea = lyzArea
                ydArea = ydAreaCpt
                Exit Sub

            End If
        End If

' This is the target of the early jumps; reaching it leaves stepArea, rampwayArea and ydArea
' untouched.
NextSolid:
    End Sub

#End Region


#Region "计算砖墙(AC_LandFace)求出柱子,墙,梁等元素与装饰的交集"

    ''' <summary>
    ''' 砖墙减构件,考虑到存在遮挡情况(砖墙装饰实体做成拉伸的,通过锁定找装饰面),以面为主的方法
    ''' </summary>
    ''' <param name="wqmDeco"></param>
    ''' <param name="colCrossStep"></param>
    ''' <param name="colCrossRampway"></param>
    ''' <param name="colCrossYD"></param>
    ''' <param name="stepArea"></param>
    ''' <param name="rampwayArea"></param>
    ''' <param name="ydArea"></param>
    ''' <remarks></remarks>
    Private Sub GetQQArea(wqmDeco As Element, _
                               colCrossStep As Collection, colCrossRampway As Collection, colCrossYD As Collection, _
                               ByRef stepArea As Double, ByRef rampwayArea As Double, ByRef ydArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' The same empty-input guard as in GetOtherCptArea, and the outputs keep their values.
        If (colCrossStep Is Nothing OrElse colCrossStep.Count = 0) AndAlso (colCrossRampway Is Nothing OrElse colCrossRampway.Count = 0) AndAlso (colCrossYD Is Nothing OrElse colCrossYD.Count = 0) Then
            Exit Sub
        End If

        ' The decoration solid comes from the element itself through ExtraSolid rather than from a
        ' parameter; if there is none, the method returns with the outputs unchanged.
        Dim extrSolid As Solid = ExtraSolid(wqmDeco)
        If extrSolid Is Nothing Then Exit Sub

        '找到柚子装饰面的面的引用
        Dim lstFaceRef As List(Of Reference) = HostObjectUtils.GetSideFaces(wqmDeco, ShellLayerType.Exterior) '柚子墙面的引用
        ' Exterior side faces are listed first and interior ones after. Because the first face
        ' with any area wins, an exterior hit means the interior faces are never examined.
        lstFaceRef.AddRange(HostObjectUtils.GetSideFaces(wqmDeco, ShellLayerType.Interior))

        Dim colCrossOther As New Collection

        Dim extrSolidCpt As Solid = extrSolid
        ' The same complement collection is shared by the three GetInterAndDiffSolid calls and the
        ' GetInterSolid fallback, as in GetOtherCptArea.
        Dim colSolidCpt_Complement As New Collection
        '垫层的图形面积
        Dim nStepSolidInfo_CommonCpt As New List(Of SolidInfo) '体积为相交部分
        Dim nStepSolidInfo_ComplementCpt As New List(Of SolidInfo) '体积为相减剩下
        Dim nDJSolidInfo_CommonCpt As New List(Of SolidInfo) '面积为相交的投影部分

        ' Step pieces, later tagged with priority 1.
        GetInterAndDiffSolid(extrSolidCpt, colCrossStep, nStepSolidInfo_CommonCpt, nStepSolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        '找路沿装饰条的图形面积
        Dim nLYZSolidInfo_CommonCpt As New List(Of SolidInfo) '体积为相交部分
        Dim nLYZSolidInfo_ComplementCpt As New List(Of SolidInfo) '体积为相减剩下
        Dim nLYZAreaSolidInfo_CommonCpt As New List(Of SolidInfo) '面积为相交的投影部分

        ' Rampway pieces, later tagged with priority 2.
        GetInterAndDiffSolid(extrSolidCpt, colCrossRampway, nLYZSolidInfo_CommonCpt, nLYZSolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        '雨珊
        Dim nYDSolidInfo_CommonCpt As New List(Of SolidInfo)
        Dim nYDSolidInfo_ComplementCpt As New List(Of SolidInfo)
        Dim nYDAreaSolidInfo_CommonCpt As New List(Of SolidInfo) '面积为相交的投影部分
        ' YD pieces, later tagged with priority 3.
        GetInterAndDiffSolid(extrSolidCpt, colCrossYD, nYDSolidInfo_CommonCpt, nYDSolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        ' These frame variables are declared outside the face loop, so any value one face leaves
        ' in them carries into the next face's GetRelativeCoordinate call.
        Dim originFace0 As Line = Nothing
        Dim originFace1 As Line = Nothing
        Dim originFacePT0 As XYZ = Nothing
        Dim vectorFace0 As XYZ = Nothing
        Dim vectorFace1 As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = "+X+Y"
        Dim nAxisInformation As New MTJClass.AxisInformation

        ' This flag is set once for the whole loop, so the GetInterSolid results built for the
        ' first non-planar face are reused for every later non-planar face.
        Dim isCpt = True

        ' The per-face totals start again at 0 for each face. The first face with a non-zero step,
        ' rampway or rain-grate area sets the outputs and ends the method.
        For Each decPart As Reference In lstFaceRef
            Dim djAreaCptPt As Double = 0 ' DecObj垫层部分面积
            Dim lyzAreaCptPt As Double = 0 ' DecObj路沿装饰条面积
            Dim ydAreaCptPt As Double = 0 ' DecObj雨珊装饰条面积

            '通过引用查找到另一个面
            Dim objFace As Face = CType(wqmDeco.GetGeometryObjectFromReference(decPart), Face)

            If objFace IsNot Nothing Then

                If TypeOf (objFace) Is PlanarFace Then '平面用面求相交计算，否则用体
                    Dim nIsFurring As Boolean = False
                    ' The same horizontal-face test as in GetOtherCptArea, with the normal Z
                    ' within PRECISION of +1 or -1.
                    If Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        nIsFurring = True
                    End If

                    '通过面取坐标信息
                    Dim isOK = GetRelativeCoordinate(objFace, originFace0, originFace1, originFacePT0, vectorFace0, vectorFace1, xyzRef)
                    ' A face without a usable frame is skipped, and the next side face is tried.
                    If isOK = False Then Continue For

                    '获取坐标轴信息
                    nAxisInformation.axisX = originFace0
                    nAxisInformation.axisY = originFace1
                    nAxisInformation.originPt = originFacePT0
                    nAxisInformation.vectorX = vectorFace0
                    nAxisInformation.vectorY = vectorFace1
                    nAxisInformation.yRef = yRef
                    nAxisInformation.xRef = xRef
                    nAxisInformation.xyzRef = xyzRef

                    '转为GraphicsWithHole
                    Dim arrGraphicsWithHoleCpt As GraphicsWithHole() = Nothing
                    If nIsFurring Then
                        '如果面的法线Z为1或-1，则将面投影到XOY平面，不绕X-Y轴旋转为0
                        TransformFaceToAreaGraphy(objFace, arrGraphicsWithHoleCpt)
                    Else
                        ' 非地面处理
                        TransformFaceToAreaGraphy(objFace, nAxisInformation, arrGraphicsWithHoleCpt)
                    End If

                    ' A face that yields no 2D pieces is skipped as well.
                    If arrGraphicsWithHoleCpt Is Nothing Then Continue For

                    For Each GHPart In arrGraphicsWithHoleCpt
                        '根据自己定义的面获overObj取GraphicsWithHole
                        Dim lstBasicOverObjClass As List(Of BasicOverObjClass1) = Nothing

                        ' The three groups share one list and are tagged 1, 2 and 3; the totals
                        ' loop below depends on those numbers.
                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nStepSolidInfo_ComplementCpt, nStepSolidInfo_CommonCpt, nAxisInformation, 1, lstBasicOverObjClass)
                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nLYZSolidInfo_ComplementCpt, nLYZSolidInfo_CommonCpt, nAxisInformation, 2, lstBasicOverObjClass)
                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nYDSolidInfo_ComplementCpt, nYDSolidInfo_CommonCpt, nAxisInformation, 3, lstBasicOverObjClass)

                        ' Pieces with no footprint from any group add nothing.
                        If lstBasicOverObjClass IsNot Nothing AndAlso lstBasicOverObjClass.Count <> 0 Then
                            Dim basicOverObjClassPart As New BasicOverObjClass1
                            basicOverObjClassPart.priority = 0
                            basicOverObjClassPart.obj = GHPart

                            Dim basicOverObjClasses As List(Of BasicOverObjClass) = Nothing
                            ' GetModuleOverObj splits the priority-0 face piece against the tagged
                            ' footprints and returns the pieces whose areas are summed.
                            GetModuleOverObj(basicOverObjClassPart, lstBasicOverObjClass, basicOverObjClasses)

                            If basicOverObjClasses IsNot Nothing AndAlso basicOverObjClasses.Count <> 0 Then
                                For Each overObj In basicOverObjClasses
                                    If overObj.priority = 1 Then
                                        djAreaCptPt = djAreaCptPt + overObj.obj.CalcArea

                                        ' The key is checked before Add, because a duplicate key
                                        ' would raise an error and one element may touch many
                                        ' pieces.
                                        If QM3DCheckIdClass.colStep.Contains(overObj.id.ToString) = False Then
                                            QM3DCheckIdClass.colStep.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    ElseIf overObj.priority = 2 Then
                                        lyzAreaCptPt = lyzAreaCptPt + overObj.obj.CalcArea

                                        If QM3DCheckIdClass.colRampway.Contains(overObj.id.ToString) = False Then
                                            QM3DCheckIdClass.colRampway.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    Else
                                        ydAreaCptPt = ydAreaCptPt + overObj.obj.CalcArea

                                        ' As in GetOtherCptArea, priority-3 ids are recorded in
                                        ' colRampway.
                                        If QM3DCheckIdClass.colRampway.Contains(overObj.id.ToString) = False Then
                                            QM3DCheckIdClass.colRampway.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                Else
                    ' This runs only on the first non-planar face, whose solids then serve all
                    ' later non-planar faces.
                    If isCpt Then
                        '垫层的图形面积
                        nDJSolidInfo_CommonCpt = GetInterSolid(colCrossStep, extrSolidCpt, colSolidCpt_Complement, False)
                        '垫层结束

                        '找路沿装饰条的图形面积
                        nLYZAreaSolidInfo_CommonCpt = GetInterSolid(colCrossRampway, extrSolidCpt, colSolidCpt_Complement, False)

                        '雨珊
                        nYDAreaSolidInfo_CommonCpt = GetInterSolid(colCrossYD, extrSolidCpt, colSolidCpt_Complement, False)

                        isCpt = False
                    End If

                    '计算面积(单位转为平方毫米)
                    djAreaCptPt = GetNeedSubArea(objFace, nDJSolidInfo_CommonCpt, False) * 1000 * 1000

                    '计算面积(单位转为平方毫米)
                    lyzAreaCptPt = GetNeedSubArea(objFace, nLYZAreaSolidInfo_CommonCpt, False) * 1000 * 1000
                    '雨珊
                    '计算面积(单位转为平方毫米)
                    ydAreaCptPt = GetNeedSubArea(objFace, nYDAreaSolidInfo_CommonCpt, False) * 1000 * 1000
                End If

                ' The first face with any non-zero total sets all three outputs and ends the
                ' method. If no face qualifies, the outputs keep the caller's values.
                If lyzAreaCptPt <> 0 OrElse djAreaCptPt <> 0 OrElse ydAreaCptPt <> 0 Then
                    stepArea = djAreaCptPt
                    rampwayArea = lyzAreaCptPt
                    ydArea = ydAreaCptPt

                    Exit Sub
                End If
            End If

        Next
    End Sub

#End Region

#Region "楼梯求出楼梯底面积"
    ''' <summary>
    ''' Finds the stair-covered area on the first side face of nqmDeco that has any, with column and
    ''' beam footprints taking part in the overlap resolution, and records the matched stair ids in
    ''' colLT.
    ''' </summary>
    Private Sub GetStairsArea(nqmDeco As Element, cutObj As CadLib.GraphicsBlock, _
                                    colCrossStair As Collection, ByRef stairArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)
        ' With no stairs the method returns before touching stairArea. Otherwise stairArea is
        ' reset to 0 first, so every later exit without a hit reports 0.
        If colCrossStair Is Nothing OrElse colCrossStair.Count = 0 Then Exit Sub
        stairArea = 0

        ' If no solid can be built, the method exits, and stairArea has already been set to 0.
        Dim extrSolid As Solid = ExtraSolid(nqmDeco)
        If extrSolid Is Nothing Then Exit Sub

        '柚子后的, 找到柚子面的引用
        Dim lstFaceRef As List(Of Reference) = HostObjectUtils.GetSideFaces(nqmDeco, ShellLayerType.Exterior) '柚子墙面的引用
        ' Exterior faces are tried before interior ones, and the first face with stair area ends
        ' the search.
        lstFaceRef.AddRange(HostObjectUtils.GetSideFaces(nqmDeco, ShellLayerType.Interior))

        '柚子后的
        Dim extrSolidCpt As Solid = extrSolid
        Dim colSolidCpt_Complement As New Collection

        '柱子
        Dim nStepSolidInfo_CommonCpt As New List(Of SolidInfo) '面积为相交的投影部分
        Dim nStepSolidInfo_ComplementCpt As New List(Of SolidInfo) '体积为相减剩下

        ' colPole and colGirder are class-level collections, not parameters; their footprints
        ' enter at priorities 1 and 2.
        GetInterAndDiffSolid(extrSolidCpt, colPole, nStepSolidInfo_CommonCpt, nStepSolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        '梁
        Dim nGSolidInfo_CommonCpt As New List(Of SolidInfo) '体积为相交部分
        Dim nGSolidInfo_ComplementCpt As New List(Of SolidInfo) '体积为相减剩下

        GetInterAndDiffSolid(extrSolidCpt, colGirder, nGSolidInfo_CommonCpt, nGSolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        Dim nGrphySolidInfo_CommonCpt As New List(Of SolidInfo) '体积为相交的投影
        Dim nGrphySolidInfo_ComplementCpt As New List(Of SolidInfo)  '体积为相减剩下的投影
        ' Stairs are split with GetInterAndDiffSolidStair rather than GetInterAndDiffSolid, and
        ' they enter at priority 3.
        GetInterAndDiffSolidStair(extrSolidCpt, colCrossStair, nGrphySolidInfo_CommonCpt, nGrphySolidInfo_ComplementCpt, colSolidCpt_Complement, False)

        Dim originFace0 As Line = Nothing
        Dim originFace1 As Line = Nothing
        Dim originFacePT0 As XYZ = Nothing
        Dim vectorFace0 As XYZ = Nothing
        Dim vectorFace1 As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = "+X+Y"
        Dim nAxisInformation As New MTJClass.AxisInformation

        ' stairAreaPt starts at 0 for each face, so areas are never added across faces.
        For Each decPart As Reference In lstFaceRef
            Dim stairAreaPt As Double = 0 '楼梯底面积


            '通过引用查找到另一个面
            Dim objFace As Face = CType(nqmDeco.GetGeometryObjectFromReference(decPart), Face)

            If objFace IsNot Nothing Then
                ' Only planar faces are measured here. A non-planar face leaves stairAreaPt at 0,
                ' and the loop moves on to the next face.
                If TypeOf (objFace) Is PlanarFace Then '平面用面求相交计算，否则用体
                    Dim nIsFurring As Boolean = False
                    If Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(objFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                        nIsFurring = True
                    End If

                    '通过面取坐标信息
                    Dim isOK = GetRelativeCoordinate(objFace, originFace0, originFace1, originFacePT0, vectorFace0, vectorFace1, xyzRef)
                    ' A face without a usable frame is skipped.
                    If isOK = False Then Continue For

                    '获取坐标轴信息
                    nAxisInformation.axisX = originFace0
                    nAxisInformation.axisY = originFace1
                    nAxisInformation.originPt = originFacePT0
                    nAxisInformation.vectorX = vectorFace0
                    nAxisInformation.vectorY = vectorFace1
                    nAxisInformation.yRef = yRef
                    nAxisInformation.xRef = xRef
                    nAxisInformation.xyzRef = xyzRef

                    '转为GraphicsWithHole
                    Dim arrGraphicsWithHoleCpt As GraphicsWithHole() = Nothing
                    If nIsFurring Then
                        '如果面的法线Z为1或-1，则将面投影到XOY平面，不绕X-Y轴旋转为0
                        TransformFaceToAreaGraphy(objFace, arrGraphicsWithHoleCpt)
                    Else
                        ' 非地面处理
                        TransformFaceToAreaGraphy(objFace, nAxisInformation, arrGraphicsWithHoleCpt)
                    End If

                    If arrGraphicsWithHoleCpt Is Nothing Then Continue For

                    For Each GHPart In arrGraphicsWithHoleCpt
                        '根据自己定义的面获overObj取GraphicsWithHole
                        Dim lstBasicOverObjClass As List(Of BasicOverObjClass1) = Nothing

                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nStepSolidInfo_ComplementCpt, nStepSolidInfo_CommonCpt, nAxisInformation, 1, lstBasicOverObjClass)
                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nGSolidInfo_ComplementCpt, nGSolidInfo_CommonCpt, nAxisInformation, 2, lstBasicOverObjClass)
                        ' Column, beam and stair footprints all go into one list, so
                        ' GetModuleOverObj can weigh the stair pieces against the columns and
                        ' beams.
                        GetAreaGraphyParam(GHPart, objFace, nIsFurring, nGrphySolidInfo_ComplementCpt, nGrphySolidInfo_CommonCpt, nAxisInformation, 3, lstBasicOverObjClass)

                        If lstBasicOverObjClass IsNot Nothing AndAlso lstBasicOverObjClass.Count <> 0 Then
                            Dim basicOverObjClassPart As New BasicOverObjClass1
                            basicOverObjClassPart.priority = 0
                            basicOverObjClassPart.obj = GHPart

                            Dim basicOverObjClasses As List(Of BasicOverObjClass) = Nothing
                            GetModuleOverObj(basicOverObjClassPart, lstBasicOverObjClass, basicOverObjClasses)

                            If basicOverObjClasses IsNot Nothing AndAlso basicOverObjClasses.Count <> 0 Then
                                For Each overObj In basicOverObjClasses
                                    ' Column and beam pieces take part in the resolution but are
                                    ' not added; only pieces tagged 3 count as stair area.
                                    If overObj.priority = 3 Then
                                        stairAreaPt = stairAreaPt + overObj.obj.CalcArea

                                        ' The key is checked before Add to avoid a duplicate-key
                                        ' error when one stair touches several pieces.
                                        If QM3DCheckIdClass.colLT.Contains(overObj.id.ToString) = False Then
                                            QM3DCheckIdClass.colLT.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If

                ' The first face with non-zero stair area sets stairArea and ends the method.
                If stairAreaPt <> 0 Then
                    stairArea = stairAreaPt

                    Exit Sub
                End If
            End If
        Next
    End Sub
#End Region

#Region "天窗的TJQ/QQ减楼梯的面积"
    ''' <summary>
    ''' tjq的天窗灰色复合面图形面积,0表示没有交集,积分大于零才有值
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="decSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTJQOrQQDedStairArea(face As Face, decSolid As Solid, height As Double, colCrossStair As Collection)
        ' curEle is a class member, and its location must be a curve because the measured band is
        ' built from that curve. The result is 0 when there are no stairs or the height is 0. With
        ' no As clause, the function returns an Object.
        If TypeOf (curEle.Location) Is LocationCurve = False OrElse colCrossStair Is Nothing OrElse colCrossStair.Count = 0 OrElse height = 0 Then Return 0

        Dim colSolidCpt_ComplementCptPt As New Collection
        Dim nStepSolidInfo_Common As New List(Of SolidInfo)
        Dim nStepSolidInfo_Complement As New List(Of SolidInfo)

        ' The stairs are split against decSolid into overlapping and remaining parts, which
        ' GetAreaGraphyParam uses below.
        GetInterAndDiffSolidStair(decSolid, colCrossStair, nStepSolidInfo_Common, nStepSolidInfo_Complement, colSolidCpt_ComplementCptPt, False)

        Dim originFace0 As Line = Nothing
        Dim originFace1 As Line = Nothing
        Dim originFacePT0 As XYZ = Nothing
        Dim vectorFace0 As XYZ = Nothing
        Dim vectorFace1 As XYZ = Nothing
        Dim xRef As Double = 0
        Dim yRef As Double = 0
        Dim xyzRef As String = "+X+Y"
        Dim nAxisInformation As New MTJClass.AxisInformation

        Dim stepAreaCpt As Double = 0

        ' Only planar faces are measured; any other face falls through and returns 0.
        If TypeOf (face) Is PlanarFace Then
            ' nIsFurring is never set to True here, so GetAreaGraphyParam always treats the face
            ' as non-horizontal.
            Dim nIsFurring As Boolean = False

            '通过面取坐标信息
            Dim isOK = GetRelativeCoordinate(face, originFace0, originFace1, originFacePT0, vectorFace0, vectorFace1, xyzRef)
            If isOK = False Then Return 0

            '获取坐标轴信息
            '垂直方向平齐,暂取第一个的顶标高
            Dim crv As Curve = CType(curEle.Location, LocationCurve).Curve
            ' The height is divided by 304.8 to convert millimetres into Revit's internal feet;
            ' for example, a height of 3000 raises the curve by about 9.843 ft.
            Dim dirTranslte As Transform = Transform.CreateTranslation(New XYZ(0, 0, height / 304.8))
            Dim crvNew As Curve = crv.CreateTransformed(dirTranslte)
            Dim pt1 = crv.GetEndPoint(0)
            Dim pt2 = crv.GetEndPoint(1)
            ' Both vertical lines end at the raised start point's Z. For example, with the curve
            ' ends at Z 0 and 1 ft and a height of 3000 mm, both verticals stop near 9.843 ft.
            Dim highZ1 = crvNew.GetEndPoint(0).Z

            Dim lineVertical1 As Curve = Line.CreateBound(pt1, New XYZ(pt1.X, pt1.Y, highZ1))
            Dim lineVertical2 As Curve = Line.CreateBound(pt2, New XYZ(pt2.X, pt2.Y, highZ1))

            ' These four curves outline the vertical band swept by the location curve up to the
            ' given height. This band, not the face outline, is the shape that gets measured.
            Dim lstCurves As New CurveArray
            lstCurves.Append(crv)
            lstCurves.Append(lineVertical1)
            lstCurves.Append(crvNew)
            lstCurves.Append(lineVertical2)

            nAxisInformation.axisX = originFace0
            nAxisInformation.axisY = originFace1
            nAxisInformation.originPt = originFacePT0
            nAxisInformation.vectorX = vectorFace0
            nAxisInformation.vectorY = vectorFace1
            nAxisInformation.yRef = yRef
            nAxisInformation.xRef = xRef
            nAxisInformation.xyzRef = xyzRef

            Dim gh As New CptLib.GraphicsWithHole
            ' The band is mapped into the face frame returned by GetRelativeCoordinate, which is
            ' the same frame given to GetAreaGraphyParam, so the band and the stair footprints are
            ' compared in one 2D system.
            gh.areaObj = CalcGeometry3D.Transform3DTo2DGraphy(lstCurves, originFace0, originFace1, originFacePT0, vectorFace0, vectorFace1, xyzRef)

            If gh Is Nothing Then Return 0

            Dim lstBasicOverObjClass As List(Of BasicOverObjClass1) = Nothing
            ' The stair footprints are attached at priority 1 on top of the band, which serves as
            ' the priority-0 base below.
            GetAreaGraphyParam(gh, face, nIsFurring, nStepSolidInfo_Complement, nStepSolidInfo_Common, nAxisInformation, 1, lstBasicOverObjClass)

            If lstBasicOverObjClass Is Nothing OrElse lstBasicOverObjClass.Count = 0 Then Return 0

            Dim basicOverObjClassPart As New BasicOverObjClass1
            basicOverObjClassPart.priority = 0
            basicOverObjClassPart.obj = gh

            Dim basicOverObjClasses As List(Of BasicOverObjClass) = Nothing
            GetModuleOverObj(basicOverObjClassPart, lstBasicOverObjClass, basicOverObjClasses)

            ' If GetModuleOverObj returns nothing, the band shares no area with the stairs.
            If basicOverObjClasses Is Nothing OrElse basicOverObjClasses.Count = 0 Then
                Return 0
            Else
                ' The CalcArea of every resolved piece returned is added, whatever its priority.
                For Each overObj In basicOverObjClasses
                    stepAreaCpt = stepAreaCpt + overObj.obj.CalcArea
                Next
            End If
        End If

        ' This returns 0 for non-planar faces, since stepAreaCpt changes only inside the planar
        ' branch.
        Return stepAreaCpt
    End Function

#End Region

End Class
