' Computes an average thickness for a pole's plan outline. It sums the area times thickness of
' each crossing element that overlaps the outline, then divides by the outline's area. Both
' overloads of GetPoleBoardAverPly follow the same path: GetLevelAreaGraphy gathers the
' overlapping outlines, OrderAreaGraphysByElevation groups them, GetOverObjWithoutRepeat strips
' repeated overlap within each group, and IsCross tests each piece against the pole's height
' range. Pieces are sorted by component class into separate ByRef volume totals. A second pass
' subtracts the LIANGZHU pieces found in the contained list. The overloads differ only in where
' the pole's top and bottom heights come from.
Imports 塔杆选择器
Imports CadLib
Imports ComponentLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports CptLib
Imports RevitGeometryLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports ReportCommonLib
Imports XmlClass
Imports RevitCXConversionLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取塔杆板的平均板厚
    ''' </summary>
    ''' <param name="pole"></param>
    ''' <param name="poleAreaGraphy"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleBoardAverPly(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal colCrossFloor As Collection,
                                         ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal twallParam As List(Of OverObjClass),
                                         ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef onlyGirderPly As Double,
                                         ByRef isHaveGirder As Boolean, ByRef col3DCheckId As Collection, ByVal colCrossQL As Collection, ByRef qlVol As Double, ByVal colCrossMCD As Collection, ByRef mcdVol As Double) As Double
        ' Returns 0 when none of the five crossing sets holds anything. In that case no ByRef
        ' output is touched, so boardVol, girderVol and the rest keep the values the caller passed
        ' in.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso (colCrossQL Is Nothing OrElse colCrossQL.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
            Return 0
        End If

        Dim averPly As Double = 0
        ' Only boardVol and girderVol are reset here. rfqGirderVol, qlVol, mcdVol, isHaveGirder
        ' and col3DCheckId are only ever added to, so they build on whatever the caller passed in.
        ' col3DCheckId must not be Nothing once any crossing piece is reached.
        boardVol = 0
        girderVol = 0


        Dim abUpHeight As Double = 0
        Dim abDownHeight As Double = 0
        ' Fills abUpHeight and abDownHeight with the pole's absolute top and bottom. Every IsCross
        ' test below compares pieces against this range.
        GetPoleAbsoluteUDHeight(m_doc, pole, abUpHeight, abDownHeight)

        '是不是超高的杆子
        If isUltra Then
            ' With the ultra option, only the part of the pole more than ultraCondition above its
            ' bottom counts. Example: top 5000, bottom 2000 and ultraCondition 3600 give 5000 <=
            ' 5600, so the result is 0. The early 0 comes after boardVol and girderVol were
            ' already zeroed.
            If abUpHeight <= abDownHeight + ultraCondition Then
                Return 0
            Else
                ' Continuing that example with ultraCondition 2000: 5000 > 4000, so the bottom
                ' moves up to 4000 and only pieces crossing 4000 to 5000 are counted.
                abDownHeight = abDownHeight + ultraCondition
            End If
        End If


        '特殊梁
        Dim colTeshuGirder As New Collection
        colTeshuGirder.Add(PUB_TYPE_SHUANGXIAOZAI, PUB_TYPE_SHUANGXIAOZAI)
        colTeshuGirder.Add(PUB_TYPE_SHUANGXIAOZAI_PLY, PUB_TYPE_SHUANGXIAOZAI_PLY)
        colTeshuGirder.Add(PUB_TYPE_JUNJIAO, PUB_TYPE_JUNJIAO)
        colTeshuGirder.Add(PUB_TYPE_JUNJIAO_PLY, PUB_TYPE_JUNJIAO_PLY)
        colTeshuGirder.Add(PUB_TYPE_DUANMIANTUIBIAN_THREE_L, PUB_TYPE_DUANMIANTUIBIAN_THREE_L)
        colTeshuGirder.Add(PUB_TYPE_DUANMIANTUIBIAN_FOUR_L, PUB_TYPE_DUANMIANTUIBIAN_FOUR_L)

        '普通梁
        Dim colNormalGirder As New Collection
        colNormalGirder.Add(PUB_TYPE_GANJIAN, PUB_TYPE_GANJIAN)
        colNormalGirder.Add(PUB_TYPE_CHIBAN, PUB_TYPE_CHIBAN)
        colNormalGirder.Add(PUB_TYPE_DUANMIANTUIBIAN, PUB_TYPE_DUANMIANTUIBIAN)
        colNormalGirder.Add(PUB_TYPE_WAIJIE_LIQIAO, PUB_TYPE_WAIJIE_LIQIAO)
        colNormalGirder.Add(PUB_TYPE_NEIJIE_LIQIAO, PUB_TYPE_NEIJIE_LIQIAO)


        '检查特殊梁
        Dim areaGraphyNoCrossTeshuGirder As List(Of OverObjClass) = Nothing
        ' This value is subtracted from the outline area in the divisor at the end. Nothing in
        ' this method changes it, so the divisor is the full outline area.
        Dim areaGraphyLeaveLevel2_3 As Double = 0
        Dim areaGraphyNoCrossTeshuGirderList As List(Of List(Of OverObjClass))
        '获取无相交信息
        Dim areaGraphyLeaveLevel2_3List As List(Of OverObjClass) = GetLevelAreaGraphy(pole, 1, poleAreaGraphy, twallParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, areaGraphyNoCrossTeshuGirder, colCrossQL, colCrossMCD)

        ' GetLevelAreaGraphy is called with level 1 and all five crossing sets, and its returned
        ' list is grouped by elevation here. areaGraphyNoCrossTeshuGirder, which is also passed to
        ' it, is grouped separately for the subtracting pass below.
        areaGraphyNoCrossTeshuGirderList = OrderAreaGraphysByElevation(areaGraphyLeaveLevel2_3List)
        If (Not areaGraphyNoCrossTeshuGirderList Is Nothing AndAlso areaGraphyNoCrossTeshuGirderList.Count > 0) Then
            ' The pole outline is wrapped with its (possibly clipped) heights and element id so
            ' GetOverObjWithoutRepeat can compare it with each group. The same wrapper is reused
            ' for every group.
            Dim poleAreaGraphyInfo As New OverObjClass
            poleAreaGraphyInfo.obj = poleAreaGraphy
            poleAreaGraphyInfo.upHeight = abUpHeight
            poleAreaGraphyInfo.downHeight = abDownHeight
            poleAreaGraphyInfo.id = pole.Id.IntegerValue
            For Each areaGraphyList In areaGraphyNoCrossTeshuGirderList
                If areaGraphyList.Count = 0 Then
                    Continue For
                End If
                Dim teshuGirderList As List(Of OverObjClass) = Nothing
                '挖去重叠部分  
                GetOverObjWithoutRepeat(poleAreaGraphyInfo, areaGraphyList, teshuGirderList)
                If teshuGirderList IsNot Nothing AndAlso teshuGirderList.Count > 0 Then
                    For Each girderInfo In teshuGirderList
                        ' Pieces with an id of 0 or DBNull have no element to look up and are
                        ' skipped.
                        If Not IsDBNull(girderInfo.id) AndAlso girderInfo.id <> 0 Then
                            Dim girderPly As Integer = 0
                            ' The piece's heights are compared with the pole's range. IsCross is
                            ' passed girderPly, whose value afterwards is the thickness multiplied
                            ' below. Pieces failing the test add to no total and are not recorded
                            ' in col3DCheckId.
                            If IsCross(abUpHeight, abDownHeight, girderInfo.upHeight, girderInfo.downHeight, girderPly) Then
                                Dim girderType As String = GetComponentClassName(m_doc.GetElement(New ElementId(girderInfo.id)), m_doc)

                                ' Branches are tested in order and the first match wins. LIANGZHU
                                ' goes to boardVol and the five normal girder classes go to
                                ' girderVol. Any remaining priority-3 piece goes to rfqGirderVol
                                ' before the MCD and QL classes are checked, so a priority-3 piece
                                ' of those classes lands in rfqGirderVol. Classes matching no
                                ' branch add nothing but are still recorded in col3DCheckId.
                                If girderType = PUB_TYPE_LIANGZHU Then
                                    '开始计算立柱面积
                                    If Math.Abs(girderInfo.upHeight - girderInfo.downHeight) > 1000 Then
                                        ' For a LIANGZHU piece whose height span exceeds 1000, the
                                        ' thickness comes from GetBoardPlyByType for the element
                                        ' instead of from IsCross. Example: up 4200 and down 3000
                                        ' give a span of 1200, so the type thickness is used; a
                                        ' span of 800 keeps the IsCross value.
                                        girderPly = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(girderInfo.id)))
                                    End If
                                    ' Volume is area times thickness. A piece of area 2.5 with
                                    ' thickness 200 adds 500 to boardVol.
                                    boardVol = boardVol + girderInfo.obj.CalcArea() * girderPly

                                ElseIf girderType = PUB_TYPE_GANJIAN OrElse girderType = PUB_TYPE_CHIBAN OrElse
                                        girderType = PUB_TYPE_DUANMIANTUIBIAN OrElse girderType = PUB_TYPE_WAIJIE_LIQIAO OrElse
                                        girderType = PUB_TYPE_NEIJIE_LIQIAO Then
                                    girderVol = girderVol + girderInfo.obj.CalcArea * girderPly
                                    ' isHaveGirder is only ever set to True, never reset, so it
                                    ' reports whether any normal girder piece was counted in this
                                    ' call or an earlier one.
                                    isHaveGirder = True

                                ElseIf (girderInfo.priority = 3) Then
                                    ' rfqGirderVol, mcdVol and qlVol accumulate for the caller but
                                    ' take no part in the averages computed at the end.
                                    rfqGirderVol = rfqGirderVol + girderInfo.obj.CalcArea() * girderPly
                                ElseIf (girderType = PUB_TYPE_GANGJIAOPAI_MIANJIBAN) OrElse (girderType = PUB_TYPE_PTJAczj018) OrElse
                                        (girderType = PUB_TYPE_PTJBczj018) OrElse (girderType = PUB_TYPE_PTJAczj025) OrElse
                                        (girderType = PUB_TYPE_PTJBczj025) OrElse (girderType = PUB_TYPE_PTJczj035) Then
                                    mcdVol += girderInfo.obj.CalcArea * girderPly
                                ElseIf girderType = PUB_TYPE_QIAOLIANGZHENGFU Then '桥梁整辐
                                    qlVol += girderInfo.obj.CalcArea * girderPly
                                End If

                                ' The Collection is keyed by the id's string form, and Contains
                                ' matches that key. An element met in several groups is therefore
                                ' recorded once, and Add never meets a key it already holds.
                                If Not col3DCheckId.Contains(girderInfo.id) Then
                                    col3DCheckId.Add(girderInfo.id, girderInfo.id.ToString)
                                End If
                            End If
                        End If
                    Next

                End If
            Next
        End If

        '检查包含梁
        Dim areaGraphyNoCrossBaohanList As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(areaGraphyNoCrossTeshuGirder)
        ' This pass only subtracts. It considers nothing but LIANGZHU pieces and adds nothing to
        ' col3DCheckId.
        If (Not areaGraphyNoCrossBaohanList Is Nothing AndAlso areaGraphyNoCrossBaohanList.Count > 0) Then
            Dim poleAreaGraphyInfo As New OverObjClass
            poleAreaGraphyInfo.obj = poleAreaGraphy
            poleAreaGraphyInfo.upHeight = abUpHeight
            poleAreaGraphyInfo.downHeight = abDownHeight
            poleAreaGraphyInfo.id = pole.Id.IntegerValue
            For Each areaGraphyList In areaGraphyNoCrossBaohanList
                If areaGraphyList.Count = 0 Then
                    Continue For
                End If
                Dim baohanList As List(Of OverObjClass) = Nothing
                '挖去重叠部分 
                GetOverObjWithoutRepeat(poleAreaGraphyInfo, areaGraphyList, baohanList)
                '挖去包含的梁部分面积
                If baohanList IsNot Nothing AndAlso baohanList.Count > 0 Then
                    For Each baohanInfo In baohanList
                        If (Not IsDBNull(baohanInfo.id)) AndAlso baohanInfo.id <> 0 Then
                            Dim girderType As String = GetComponentClassName(m_doc.GetElement(New ElementId(baohanInfo.id)), m_doc)
                            ' Unlike the first pass, the class is read before IsCross is called.
                            ' Only LIANGZHU pieces crossing the pole's range are removed, using
                            ' the same span-over-1000 thickness rule.
                            If girderType = PUB_TYPE_LIANGZHU Then
                                '开始计算立柱面积
                                Dim girderPly As Integer = 0
                                If IsCross(abUpHeight, abDownHeight, baohanInfo.upHeight, baohanInfo.downHeight, girderPly) Then
                                    If Math.Abs(baohanInfo.upHeight - baohanInfo.downHeight) > 1000 Then
                                        girderPly = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(baohanInfo.id)))
                                    End If
                                    ' A contained piece of area 1.0 with thickness 150 takes 150
                                    ' off boardVol. boardVol can go below zero if removed pieces
                                    ' outweigh added ones.
                                    boardVol = boardVol - baohanInfo.obj.CalcArea * girderPly
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        '计算面积
        If Not poleAreaGraphy Is Nothing Then
            ' Both averages share this divisor. With no outline, or an area of zero or less,
            ' averPly stays 0 and onlyGirderPly keeps the caller's value.
            Dim areaGraphyArea As Double = poleAreaGraphy.CalcArea()
            If areaGraphyArea - areaGraphyLeaveLevel2_3 > 0 Then
                ' Only boardVol and girderVol enter the averages. Example: boardVol 6.0, girderVol
                ' 2.0 and area 4.0 give averPly 2.0 and onlyGirderPly 0.5.
                averPly = (boardVol + girderVol) / (areaGraphyArea - areaGraphyLeaveLevel2_3)
                onlyGirderPly = girderVol / (areaGraphyArea - areaGraphyLeaveLevel2_3)
            End If
        End If

        ' Returns the combined average; the per-class totals reach the caller through the ByRef
        ' parameters.
        Return averPly
    End Function


    ''' <summary>
    ''' 获取塔杆板的平均板厚
    ''' </summary>
    ''' <param name="pole"></param>
    ''' <param name="poleAreaGraphy"></param>
    ''' <param name="abUpHeight"></param>
    ''' <param name="abDownHeight"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPoleBoardAverPly(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal abUpHeight As Double, ByVal abDownHeight As Double, ByVal colCrossFloor As Collection,
                                         ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal twallParam As List(Of OverObjClass),
                                         ByRef boardVol As Double, ByRef girderVol As Double, ByRef rfqGirderVol As Double, ByRef onlyGirderPly As Double,
                                         ByRef isHaveGirder As Boolean, ByRef col3DCheckId As Collection, ByVal colCrossQL As Collection, ByRef qlVol As Double, ByVal colCrossMCD As Collection, ByRef mcdVol As Double) As Double
        ' Runs the same steps as the overload above, except that the pole's top and bottom heights
        ' come from the caller rather than GetPoleAbsoluteUDHeight. There is no ultra clipping, so
        ' pieces are tested against the full range given. It also returns 0 without touching any
        ' ByRef output when all five crossing sets are empty.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso (colCrossQL Is Nothing OrElse colCrossQL.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
            Return 0
        End If

        Dim averPly As Double = 0
        boardVol = 0
        ' As above, only these two totals are zeroed; the other ByRef outputs keep adding onto the
        ' caller's values.
        girderVol = 0

        '特殊梁
        Dim colTeshuGirder As New Collection
        colTeshuGirder.Add(PUB_TYPE_SHUANGXIAOZAI, PUB_TYPE_SHUANGXIAOZAI)
        colTeshuGirder.Add(PUB_TYPE_SHUANGXIAOZAI_PLY, PUB_TYPE_SHUANGXIAOZAI_PLY)
        colTeshuGirder.Add(PUB_TYPE_JUNJIAO, PUB_TYPE_JUNJIAO)
        colTeshuGirder.Add(PUB_TYPE_JUNJIAO_PLY, PUB_TYPE_JUNJIAO_PLY)
        colTeshuGirder.Add(PUB_TYPE_DUANMIANTUIBIAN_THREE_L, PUB_TYPE_DUANMIANTUIBIAN_THREE_L)
        colTeshuGirder.Add(PUB_TYPE_DUANMIANTUIBIAN_FOUR_L, PUB_TYPE_DUANMIANTUIBIAN_FOUR_L)

        '普通梁
        Dim colNormalGirder As New Collection
        colNormalGirder.Add(PUB_TYPE_GANJIAN, PUB_TYPE_GANJIAN)
        colNormalGirder.Add(PUB_TYPE_CHIBAN, PUB_TYPE_CHIBAN)
        colNormalGirder.Add(PUB_TYPE_DUANMIANTUIBIAN, PUB_TYPE_DUANMIANTUIBIAN)
        colNormalGirder.Add(PUB_TYPE_WAIJIE_LIQIAO, PUB_TYPE_WAIJIE_LIQIAO)
        colNormalGirder.Add(PUB_TYPE_NEIJIE_LIQIAO, PUB_TYPE_NEIJIE_LIQIAO)


        '检查特殊梁
        Dim areaGraphyNoCrossTeshuGirder As List(Of OverObjClass) = Nothing
        ' Stays 0 here too, so the final divisor is the whole outline area.
        Dim areaGraphyLeaveLevel2_3 As Double = 0
        Dim areaGraphyNoCrossTeshuGirderList As List(Of List(Of OverObjClass))
        '获取无相交信息
        Dim areaGraphyLeaveLevel2_3List As List(Of OverObjClass) = GetLevelAreaGraphy(pole, 1, poleAreaGraphy, twallParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, areaGraphyNoCrossTeshuGirder, colCrossQL, colCrossMCD)

        ' Groups the pieces returned by GetLevelAreaGraphy. The second list filled alongside them
        ' is grouped later for the subtracting pass.
        areaGraphyNoCrossTeshuGirderList = OrderAreaGraphysByElevation(areaGraphyLeaveLevel2_3List)
        If (Not areaGraphyNoCrossTeshuGirderList Is Nothing AndAlso areaGraphyNoCrossTeshuGirderList.Count > 0) Then
            Dim poleAreaGraphyInfo As New OverObjClass
            poleAreaGraphyInfo.obj = poleAreaGraphy
            poleAreaGraphyInfo.upHeight = abUpHeight
            poleAreaGraphyInfo.downHeight = abDownHeight
            ' The wrapper carries the caller's heights unchanged, so IsCross below tests against
            ' exactly abUpHeight to abDownHeight.
            poleAreaGraphyInfo.id = pole.Id.IntegerValue
            For Each areaGraphyList In areaGraphyNoCrossTeshuGirderList
                If areaGraphyList.Count = 0 Then
                    Continue For
                End If
                Dim teshuGirderList As List(Of OverObjClass) = Nothing
                '挖去重叠部分  
                GetOverObjWithoutRepeat(poleAreaGraphyInfo, areaGraphyList, teshuGirderList)
                If teshuGirderList IsNot Nothing AndAlso teshuGirderList.Count > 0 Then
                    For Each girderInfo In teshuGirderList
                        ' Pieces with an id of 0 or DBNull are skipped before any element lookup.
                        If Not IsDBNull(girderInfo.id) AndAlso girderInfo.id <> 0 Then
                            Dim girderPly As Integer = 0
                            If IsCross(abUpHeight, abDownHeight, girderInfo.upHeight, girderInfo.downHeight, girderPly) Then
                                Dim girderType As String = GetComponentClassName(m_doc.GetElement(New ElementId(girderInfo.id)), m_doc)

                                ' Same first-match order: LIANGZHU, then the normal girder
                                ' classes, then priority 3, then the MCD classes, then the QL
                                ' class.
                                If girderType = PUB_TYPE_LIANGZHU Then
                                    '开始计算立柱面积
                                    If Math.Abs(girderInfo.upHeight - girderInfo.downHeight) > 1000 Then
                                        ' Spans over 1000 take the element's type thickness;
                                        ' shorter spans keep the IsCross thickness.
                                        girderPly = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(girderInfo.id)))
                                    End If
                                    boardVol = boardVol + girderInfo.obj.CalcArea() * girderPly

                                ElseIf girderType = PUB_TYPE_GANJIAN OrElse girderType = PUB_TYPE_CHIBAN OrElse
                                        girderType = PUB_TYPE_DUANMIANTUIBIAN OrElse girderType = PUB_TYPE_WAIJIE_LIQIAO OrElse
                                        girderType = PUB_TYPE_NEIJIE_LIQIAO Then
                                    girderVol = girderVol + girderInfo.obj.CalcArea * girderPly
                                    ' Like the other overload, this only ever sets the flag to
                                    ' True.
                                    isHaveGirder = True

                                ElseIf (girderInfo.priority = 3) Then
                                    rfqGirderVol = rfqGirderVol + girderInfo.obj.CalcArea() * girderPly
                                ElseIf (girderType = PUB_TYPE_GANGJIAOPAI_MIANJIBAN) OrElse (girderType = PUB_TYPE_PTJAczj018) OrElse
                                        (girderType = PUB_TYPE_PTJBczj018) OrElse (girderType = PUB_TYPE_PTJAczj025) OrElse
                                        (girderType = PUB_TYPE_PTJBczj025) OrElse (girderType = PUB_TYPE_PTJczj035) Then
                                    mcdVol += girderInfo.obj.CalcArea * girderPly
                                ElseIf girderType = PUB_TYPE_QIAOLIANGZHENGFU Then '桥梁整辐
                                    qlVol += girderInfo.obj.CalcArea * girderPly
                                End If

                                ' Keyed by the id's string form, so repeats across groups are
                                ' recorded once.
                                If Not col3DCheckId.Contains(girderInfo.id) Then
                                    col3DCheckId.Add(girderInfo.id, girderInfo.id.ToString)
                                End If
                            End If
                        End If
                    Next

                End If
            Next
        End If

        '检查包含梁
        Dim areaGraphyNoCrossBaohanList As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(areaGraphyNoCrossTeshuGirder)

        ' The contained pieces are only subtracted and never recorded in col3DCheckId.
        If (Not areaGraphyNoCrossBaohanList Is Nothing AndAlso areaGraphyNoCrossBaohanList.Count > 0) Then
            Dim poleAreaGraphyInfo As New OverObjClass
            poleAreaGraphyInfo.obj = poleAreaGraphy
            poleAreaGraphyInfo.upHeight = abUpHeight
            poleAreaGraphyInfo.downHeight = abDownHeight
            poleAreaGraphyInfo.id = pole.Id.IntegerValue
            For Each areaGraphyList In areaGraphyNoCrossBaohanList
                If areaGraphyList.Count = 0 Then
                    Continue For
                End If
                Dim baohanList As List(Of OverObjClass) = Nothing
                '挖去重叠部分 
                GetOverObjWithoutRepeat(poleAreaGraphyInfo, areaGraphyList, baohanList)
                '挖去包含的梁部分面积
                If baohanList IsNot Nothing AndAlso baohanList.Count > 0 Then
                    For Each baohanInfo In baohanList
                        If (Not IsDBNull(baohanInfo.id)) AndAlso baohanInfo.id <> 0 Then
                            Dim girderType As String = GetComponentClassName(m_doc.GetElement(New ElementId(baohanInfo.id)), m_doc)
                            If girderType = PUB_TYPE_LIANGZHU Then
                                '开始计算立柱面积
                                Dim girderPly As Integer = 0
                                ' Only LIANGZHU pieces that overlap the caller's height range are
                                ' taken off boardVol.
                                If IsCross(abUpHeight, abDownHeight, baohanInfo.upHeight, baohanInfo.downHeight, girderPly) Then
                                    If Math.Abs(baohanInfo.upHeight - baohanInfo.downHeight) > 1000 Then
                                        girderPly = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(baohanInfo.id)))
                                    End If
                                    boardVol = boardVol - baohanInfo.obj.CalcArea * girderPly
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        '计算面积
        If Not poleAreaGraphy Is Nothing Then
            Dim areaGraphyArea As Double = poleAreaGraphy.CalcArea()
            If areaGraphyArea - areaGraphyLeaveLevel2_3 > 0 Then
                ' Example: boardVol 3.0, girderVol 1.0 and area 2.0 give averPly 2.0 and
                ' onlyGirderPly 0.5. A zero or missing area leaves both untouched.
                averPly = (boardVol + girderVol) / (areaGraphyArea - areaGraphyLeaveLevel2_3)
                onlyGirderPly = girderVol / (areaGraphyArea - areaGraphyLeaveLevel2_3)
            End If
        End If
        ' Returns 0 when no outline area was available; otherwise returns the combined board and
        ' girder average.
        Return averPly
    End Function

End Class
