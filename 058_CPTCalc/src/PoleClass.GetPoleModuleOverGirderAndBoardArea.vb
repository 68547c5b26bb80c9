' Measures how much of a pole's side faces other elements overlap, and adds each overlap into a
' running total chosen by the element's class name, its Revit type or its priority. Each overload
' takes the pole's outline edges and asks a level-line builder which planes overlap each edge. It
' then regroups those planes by elevation and removes repeats. Each remaining plane adds its
' CalcLen times its vertical overlap with the pole's height range. The totals, the shared line
' list and the checked-id collection are ByRef and are only added to or created here, so the
' caller sets their starting values. The overloads differ in where the height range and the edges
' come from, and only the last one also counts overlap with crossing poles.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports DevExpress.Utils
Imports ElevationLib
Imports RevitLib
Imports NPOI.OpenXmlFormats.Dml
Imports System.Math
Imports CommonLib.CommonClass


Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Overload where the caller supplies the pole's top and bottom heights; they are passed on to
    ''' the builder and used in the overlap test. Nothing runs unless at least one crossing
    ''' collection has items; with all of them empty or Nothing, every total stays as the caller
    ''' gave it.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea1(pole As Element, poleUpheight As Double, poleDownheight As Double, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossStairs As Collection, isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, wallLineParam As List(Of OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection)
        '检查连接  与板 最后arch梁 板设为板
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0) OrElse (colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0) OrElse (colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0) OrElse (colLJYParam IsNot Nothing AndAlso colLJYParam.Count <> 0) OrElse (colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count <> 0) Then

            If isUltra Then
                ' In ultra mode only the part above poleDownheight + ultraCondition counts. For
                ' example, with a range of 0..4000 and ultraCondition 3600, the bottom becomes
                ' 3600. With a range of 0..3000 nothing is left, so the sub exits and adds
                ' nothing.
                If poleUpheight <= poleDownheight + ultraCondition Then
                    Exit Sub
                Else
                    ' poleDownheight is ByVal, so the raised bottom affects only this call's
                    ' builder input and overlap tests, not the caller's value.
                    poleDownheight = poleDownheight + ultraCondition
                End If
            End If

            ' The list is created before it reaches the builder, so the builder never gets Nothing
            ' and the caller gets back the same instance.
            If wallGirderBoardLineParam Is Nothing Then
                wallGirderBoardLineParam = New List(Of OverObjClass)
            End If

            '柱--面
            Dim tmpArea As GraphicsBlock = Nothing
            ' Reads the pole's plan outline into tmpArea; if none comes back, the sub leaves with
            ' the totals untouched.
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, tmpArea)
            If tmpArea Is Nothing Then Exit Sub
            ' Splits the outline into separate edge segments; each edge is handled on its own
            ' below.
            Dim colLines As Collection = TransAreaobjToLineObj(tmpArea)
            If colLines Is Nothing OrElse colLines.Count = 0 Then Exit Sub
            Dim i As Integer = 0
            For Each tmpL As GraphicsBlock In colLines
                i = i + 1
                '处理有梁 板 扣减逻辑
                Dim areaGraphys As List(Of OverObjClass) = Nothing
                ' Asks the builder for the overlapping planes along this edge, using the pole's
                ' height range. The edge's number (1) and the Nothing argument in place of
                ' crossing-pole areas are fixed in this overload.
                Dim vDicPlane As List(Of OverObjClass) = GetLevelLineGraphyWithGirderAndBoard1(pole, 1, poleUpheight, poleDownheight, mbGirderCondition, tmpL, wallLineParam, Nothing, colLJYParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, areaGraphys)

                ''''2021.10
                '标高有问题  合并标高相同的面域
                '重新按标高分组
                Dim mDic As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(vDicPlane)

                ' A Nothing grouping means this edge contributes nothing, so the next edge is
                ' tried instead of leaving the sub.
                If mDic Is Nothing Then
                    Continue For
                End If

                ' Each group holds planes at one elevation, so the duplicate removal below works
                ' only within a level, never across levels.
                For Each vDic As List(Of OverObjClass) In mDic
                    If vDic.Count = 0 Then Continue For

                    '按当前面区域的标高进行扣减
                    Dim currentAreaPlaneParam As List(Of OverObjClass) = Nothing
                    ' Fills currentAreaPlaneParam with this group's planes for edge tmpL without
                    ' repeats, so no plane is counted twice on the same edge.
                    GetOrderObjParamWithoutRepeat(tmpL, vDic, currentAreaPlaneParam)

                    If currentAreaPlaneParam IsNot Nothing AndAlso currentAreaPlaneParam.Count > 0 Then

                        For Each tmpPlane As OverObjClass In currentAreaPlaneParam
                            ' An id of 0 names no element and cannot be looked up, so it is
                            ' skipped. Priority 100 planes are also skipped and add to no total.
                            If tmpPlane.id = 0 Then Continue For
                            If tmpPlane.priority = 100 Then Continue For

                            ' The element's class name decides the bucket. It is resolved with the
                            ' STR_基础类型名 setting, so the same element can land in a different
                            ' bucket if that mapping changes.
                            Dim tmpComponet As Element = m_doc.GetElement(New ElementId(tmpPlane.id))
                            Dim tmpClass As String = MemoryProperDataClass.GetComponentClassName(tmpComponet, m_doc, BaseDataMemory.STR_基础类型名)

                            ' IsCross returns False when the plane's height range does not meet
                            ' the pole's range, and it reports the overlap in tmpup. Only an
                            ' overlap found by IsCross adds anything.
                            Dim tmpup As Integer = 0 'cm
                            '相交计算    （剪切柱体  没超出范围 然后不会像过扣减）
                            If Not IsCross(poleUpheight, poleDownheight, tmpPlane.upHeight, tmpPlane.downHeight, tmpup) Then
                                Continue For
                            End If

                            '板 梁 立板 异型梁 楼梯梁 柱 暗梁
                            If tmpClass = BaseDataMemory.STR_板 Then
                                ' Each bucket gets length times overlap height. For example, a
                                ' plane with CalcLen 50 and a reported tmpup of 20 adds 1000. The
                                ' first branch that matches wins, so a plane is never counted in
                                ' two buckets.
                                boardArea = boardArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_梁 OrElse tmpClass = BaseDataMemory.STR_柱帽 OrElse
                               tmpClass = BaseDataMemory.STR_柱墩 OrElse tmpClass = BaseDataMemory.STR_筏板基础 OrElse tmpClass = BaseDataMemory.STR_桩承台 Then
                                ' STR_梁, STR_柱帽, STR_柱墩, STR_筏板基础 and STR_桩承台 all go into
                                ' girderArea. STR_承台 is kept apart in jclArea.
                                girderArea = girderArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_承台 Then
                                jclArea = jclArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_栏板 Then
                                ljyArea = ljyArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf TypeOf m_doc.GetElement(New ElementId(tmpPlane.id)) Is Architecture.StairsLanding Then
                                '梯梁单独计算
                                stairsArea = stairsArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpPlane.priority = 3 Then
                                'RFQ梁或RDQ梁
                                '框架梁或连梁或暗梁
                                rfqGirderArea = rfqGirderArea + (tmpPlane.obj.CalcLen * tmpup)
                            End If

                            ' Every plane that passed the overlap test is recorded here, even one
                            ' that matched no bucket. Contains is checked first because
                            ' Collection.Add throws on a duplicate key. The id's string form is
                            ' the key.
                            If Not col3DCheckId.Contains(tmpPlane.id.ToString) Then
                                col3DCheckId.Add(tmpPlane.id, tmpPlane.id.ToString)
                            End If

                        Next
                    End If
                Next

            Next


        End If
    End Sub

    ''' <summary>
    ''' Overload that reads the pole's own absolute top and bottom. It caps the top at upCondition
    ''' above zcDownHeight before applying the ultra offset, and then runs the same per-edge
    ''' collection as the overload above.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea(pole As Element, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossStairs As Collection, isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, upCondition As Double, wallLineParam As List(Of OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef col3DCheckId As Collection)
        '检查连接  与板 最后arch梁 板设为板
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0) OrElse (colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0) OrElse (colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0) OrElse (colLJYParam IsNot Nothing AndAlso colLJYParam.Count <> 0) OrElse (colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count <> 0) Then
            ' Heights are Integers here, so the Double sums with ultraCondition below are rounded
            ' when they are stored back.
            Dim poleUpHeight As Integer = 0
            Dim poleDownHeiht As Integer = 0

            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleUpHeight, poleDownHeiht)
            ' Caps the counted top. For example, with zcDownHeight 0, upCondition 3600 and a pole
            ' top of 4200, the top becomes 3600; a top of 3000 stays 3000.
            If (poleUpHeight - zcDownHeight) > upCondition Then
                poleUpHeight = zcDownHeight + upCondition
            End If

            ' The ultra offset is applied after the cap, so the cap can leave nothing above the
            ' offset, and then the sub exits.
            If isUltra Then
                If poleUpHeight <= poleDownHeiht + ultraCondition Then
                    Exit Sub
                Else
                    poleDownHeiht = poleDownHeiht + ultraCondition
                End If
            End If

            If wallGirderBoardLineParam Is Nothing Then
                wallGirderBoardLineParam = New List(Of OverObjClass)
            End If

            '柱--面
            Dim tmpArea As GraphicsBlock = Nothing
            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, tmpArea)
            If tmpArea Is Nothing Then Exit Sub
            ' The pole's edges come from its own outline here, unlike the last overload, which
            ' takes them from the caller.
            Dim colLines As Collection = TransAreaobjToLineObj(tmpArea)
            If colLines Is Nothing OrElse colLines.Count = 0 Then Exit Sub

            Dim i As Integer = 0
            For Each tmpL As GraphicsBlock In colLines
                i = i + 1
                '处理有梁 板 扣减逻辑  不处理在线支座 桩
                Dim areaGraphys As List(Of OverObjClass) = Nothing
                ' This builder variant gets no height range, so the pole's range affects only the
                ' IsCross tests below.
                Dim vDicPlane As List(Of OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, tmpL, wallLineParam, Nothing, colLJYParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, areaGraphys)

                ''''2021.10
                '标高有问题  合并标高相同的面域
                '重新按标高分组
                Dim mDic As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(vDicPlane)

                ' A Nothing grouping skips only this edge; later edges are still processed.
                If mDic Is Nothing Then
                    Continue For
                End If

                For Each vDic As List(Of OverObjClass) In mDic
                    If vDic.Count = 0 Then Continue For

                    '按当前面区域的标高进行扣减
                    Dim currentAreaPlaneParam As List(Of OverObjClass) = Nothing
                    ' Duplicates are removed per edge and per elevation group, as in the first
                    ' overload.
                    GetOrderObjParamWithoutRepeat(tmpL, vDic, currentAreaPlaneParam)

                    If currentAreaPlaneParam IsNot Nothing AndAlso currentAreaPlaneParam.Count > 0 Then

                        For Each tmpPlane As OverObjClass In currentAreaPlaneParam
                            ' Zero ids and priority 100 planes are skipped before any lookup or
                            ' overlap test.
                            If tmpPlane.id = 0 Then Continue For
                            If tmpPlane.priority = 100 Then Continue For

                            Dim tmpComponet As Element = m_doc.GetElement(New ElementId(tmpPlane.id))
                            Dim tmpClass As String = MemoryProperDataClass.GetComponentClassName(tmpComponet, m_doc, BaseDataMemory.STR_基础类型名)
                            ' The overlap is measured against the capped and ultra-adjusted range,
                            ' so planes above the cap or below the offset add nothing.
                            Dim tmpup As Integer = 0 'cm
                            '相交计算    （剪切柱体  没超出范围 然后不会像过扣减）
                            If Not IsCross(poleUpHeight, poleDownHeiht, tmpPlane.upHeight, tmpPlane.downHeight, tmpup) Then
                                Continue For
                            End If

                            '板 梁 立板 异型梁 楼梯梁 柱 暗梁
                            If tmpClass = BaseDataMemory.STR_板 Then
                                ' The classification order is the same as in the first overload:
                                ' class name first, then StairsLanding, then priority 3.
                                boardArea = boardArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_梁 OrElse tmpClass = BaseDataMemory.STR_柱帽 OrElse
                               tmpClass = BaseDataMemory.STR_柱墩 OrElse tmpClass = BaseDataMemory.STR_筏板基础 OrElse tmpClass = BaseDataMemory.STR_桩承台 Then
                                girderArea = girderArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_承台 Then
                                jclArea = jclArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_栏板 Then
                                ljyArea = ljyArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf TypeOf m_doc.GetElement(New ElementId(tmpPlane.id)) Is Architecture.StairsLanding Then
                                '梯梁单独计算
                                stairsArea = stairsArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpPlane.priority = 3 Then
                                'RFQ梁或RDQ梁
                                '框架梁或连梁或暗梁
                                rfqGirderArea = rfqGirderArea + (tmpPlane.obj.CalcLen * tmpup)
                            End If

                            ' The id is recorded whether or not a bucket matched, and the key
                            ' check avoids the exception a duplicate key would raise.
                            If Not col3DCheckId.Contains(tmpPlane.id.ToString) Then
                                col3DCheckId.Add(tmpPlane.id, tmpPlane.id.ToString)
                            End If
                        Next
                    End If
                Next
            Next


        End If
    End Sub

    '柱尼玛搞差异化计算了 各种标高面域生成计算  造成每个柱搭接面都不同  导致扣减有问题
    Private Sub GetPoleModuleOverGirderAndBoardArea(pole As Element, colPoleSideLine As Collection, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossPole As Collection, wkItemLen As Double, colCrossStairs As Collection, isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, wallLineParam As List(Of OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of OverObjClass), ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef poleArea As Double, ByRef col3DCheckId As Collection)
        '检查连接  与板 最后arch梁 板设为板
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0) OrElse (colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0) OrElse (colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0) OrElse (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) OrElse (colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count <> 0) Then

            ' Overload that takes the pole's side edges from the caller and also accounts for
            ' crossing poles. Its entry gate tests colCrossPole instead of colLJYParam. Crossing
            ' poles are first turned into level areas in colRevitOverCrossPole, which the builder
            ' receives, and overlap with class STR_柱 goes into poleArea.
            Dim jg = New Judgement
            '柱的扣减
            Dim colRevitOverCrossPole As New Collection
            ' Only crossing poles whose height range meets the class-level upheight/downHeight are
            ' kept. That range is tested here, before this pole's own heights are read further
            ' down.
            If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
                For Each tmpEle As Element In colCrossPole
                    Dim tup As Integer = 0
                    Dim tdp As Integer = 0

                    ' Reads the crossing pole's absolute top and bottom, which are later stored on
                    ' its level area.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, tmpEle, tup, tdp)
                    Dim udsjCross As Integer = 0
                    If Not IsCross(upheight, downHeight, tup, tdp, udsjCross) Then
                        Continue For
                    End If

                    Dim tmpArea As GraphicsBlock = Nothing
                    '再去扣减止步面域
                    If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, tmpEle, tmpArea) Then

                        ' Poles that jg.IsGZZMYC accepts get an area rebuilt from two type
                        ' parameters. All other poles keep the outline read just above.
                        If jg.IsGZZMYC(m_doc, tmpEle, tmpArea) Then
                            Try
                                '止步面域按属性处理
                                Dim ck As Double = CInt(RevitVersionClass.GetElemParameter(m_doc.GetElement(tmpEle.GetTypeId()), "").AsDouble() * 304.8)
                                Dim cd As Double = CInt(RevitVersionClass.GetElemParameter(m_doc.GetElement(tmpEle.GetTypeId()), "").AsDouble() * 304.8)

                                Dim tmpNum As Integer = 0
                                ' Builds the replacement area from the two sizes and wkItemLen. If
                                ' reading a parameter or building the area throws, the catch
                                ' swallows it and this pole is left out of colRevitOverCrossPole.
                                Dim area = ConstructGZZMYCAreaObj(m_doc, tmpEle, ck, cd, wkItemLen, tmpNum)
                                ' Stores the area together with the crossing pole's height range
                                ' and element, so the builder can work with its height as well as
                                ' its outline.
                                Dim levelArea As New LevelAreaGraphy
                                levelArea.areaGraphy = area
                                levelArea.downheight = tdp
                                levelArea.upheight = tup
                                levelArea.elem = tmpEle
                                colRevitOverCrossPole.Add(levelArea)
                            Catch ex As Exception

                            End Try
                        Else
                            ' Same record as above, using the plain outline from
                            ' GetComponentAreaGraphy.
                            Dim levelArea As New LevelAreaGraphy
                            levelArea.areaGraphy = tmpArea
                            levelArea.downheight = tdp
                            levelArea.upheight = tup
                            levelArea.elem = tmpEle
                            colRevitOverCrossPole.Add(levelArea)
                        End If

                    End If
                Next
            End If


            ' This pole's own range is read after the crossing poles are gathered. Unlike the
            ' previous overload, there is no upCondition cap here, only the ultra offset.
            Dim poleUpHeight As Integer = 0
            Dim poleDownHeiht As Integer = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleUpHeight, poleDownHeiht)

            ' As in the other overloads, the sub exits when the ultra offset leaves no height
            ' above it.
            If isUltra Then
                If poleUpHeight <= poleDownHeiht + ultraCondition Then
                    Exit Sub
                Else
                    poleDownHeiht = poleDownHeiht + ultraCondition
                End If
            End If

            If wallGirderBoardLineParam Is Nothing Then
                wallGirderBoardLineParam = New List(Of OverObjClass)
            End If

            ' With no side edges supplied, the sub exits after the line list may have been
            ' created, and no total changes.
            If colPoleSideLine Is Nothing OrElse colPoleSideLine.Count = 0 Then Exit Sub

            Dim i As Integer = 0
            For Each tmpL As GraphicsBlock In colPoleSideLine
                i = i + 1
                '处理有梁 板 扣减逻辑  不处理在线支座 桩
                Dim areaGraphys As List(Of OverObjClass) = Nothing
                ' Passes the crossing-pole level areas where the other overloads pass Nothing, so
                ' the builder can return planes that belong to those poles.
                Dim vDicPlane As List(Of OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, tmpL, wallLineParam, colRevitOverCrossPole, colLJYParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, areaGraphys)

                ''''2021.10
                '标高有问题  合并标高相同的面域
                '重新按标高分组
                Dim mDic As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(vDicPlane)

                If mDic Is Nothing Then
                    Continue For
                End If

                For Each vDic As List(Of OverObjClass) In mDic
                    If vDic.Count = 0 Then Continue For

                    '按当前面区域的标高进行扣减
                    Dim currentAreaPlaneParam As List(Of OverObjClass) = Nothing
                    GetOrderObjParamWithoutRepeat(tmpL, vDic, currentAreaPlaneParam)

                    If currentAreaPlaneParam IsNot Nothing AndAlso currentAreaPlaneParam.Count > 0 Then

                        For Each tmpPlane As OverObjClass In currentAreaPlaneParam
                            If tmpPlane.id = 0 Then Continue For
                            If tmpPlane.priority = 100 Then Continue For

                            Dim tmpComponet As Element = m_doc.GetElement(New ElementId(tmpPlane.id))
                            Dim tmpClass As String = MemoryProperDataClass.GetComponentClassName(tmpComponet, m_doc, BaseDataMemory.STR_基础类型名)
                            ' The overlap is measured against this pole's own adjusted range, not
                            ' the class-level range used to filter the crossing poles.
                            Dim tmpup As Integer = 0 'cm
                            '相交计算    （剪切柱体  没超出范围 然后不会像过扣减）
                            If Not IsCross(poleUpHeight, poleDownHeiht, tmpPlane.upHeight, tmpPlane.downHeight, tmpup) Then
                                Continue For
                            End If

                            '板 梁 立板 异型梁 楼梯梁 柱 暗梁
                            If tmpClass = BaseDataMemory.STR_板 Then
                                boardArea = boardArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_梁 OrElse tmpClass = BaseDataMemory.STR_柱帽 OrElse
                               tmpClass = BaseDataMemory.STR_柱墩 OrElse tmpClass = BaseDataMemory.STR_筏板基础 OrElse tmpClass = BaseDataMemory.STR_桩承台 Then
                                girderArea = girderArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_承台 Then
                                jclArea = jclArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_栏板 Then
                                ljyArea = ljyArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf TypeOf m_doc.GetElement(New ElementId(tmpPlane.id)) Is Architecture.StairsLanding Then
                                '梯梁单独计算
                                stairsArea = stairsArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpClass = BaseDataMemory.STR_柱 Then
                                ' STR_柱 is tested after StairsLanding and before priority 3, so a
                                ' crossing pole's plane goes into poleArea even if its priority is
                                ' 3.
                                poleArea = poleArea + (tmpPlane.obj.CalcLen * tmpup)
                            ElseIf tmpPlane.priority = 3 Then
                                'RFQ梁或RDQ梁
                                '框架梁或连梁或暗梁
                                rfqGirderArea = rfqGirderArea + (tmpPlane.obj.CalcLen * tmpup)
                            End If

                            ' Crossing-pole planes are recorded with the other checked ids, keyed
                            ' by the id's string form.
                            If Not col3DCheckId.Contains(tmpPlane.id.ToString) Then
                                col3DCheckId.Add(tmpPlane.id, tmpPlane.id.ToString)
                            End If
                        Next
                    End If
                Next
            Next

        End If
    End Sub


End Class
