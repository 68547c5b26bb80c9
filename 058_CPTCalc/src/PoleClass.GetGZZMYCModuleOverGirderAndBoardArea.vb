' Adds up, for one height band of a pole, the area its outline shares with crossing floors, beams,
' bricks, stair landings, other poles and similar elements, and splits that area into separate
' ByRef totals by category. It first builds height-banded shapes for every crossing pole. A pole
' judged by IsGZZMYC becomes alternating layers of two shapes, and any other pole is one band over
' its full height. Then, for each line segment of the band's outline,
' GetLevelLineGraphyWithGirderAndBoard returns the overlapping objects, which are grouped by
' elevation and cleared of repeats before each one's length times its cross flag is added to a
' total. A second list from the same call is used only to take board area back out. The totals are
' added to and never reset, so they keep whatever values the caller passes in.
Imports Autodesk.Revit.DB.Architecture
Imports ElevationLib.ExcuteCalcLenClass
Imports RevitLib.RevitVersionClass
Imports CadLib.PubClass
Imports CptLib
Imports CptLib.FamilyObject.Window
Imports LockClass
Imports Func.FuncHelp
Imports RevitCXConversionLib
Imports Func
Imports CadLib
Imports ElevationLib
Imports Graphics2DLib
Imports RevitLib
Imports Autodesk.Revit.DB
Imports CptLib.BaseGraphy
Imports Func.LjyHelp
Imports CptLib.FamilyObject.General_Component


Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "拉剪裁线等功能 自建线"
    'upheight downheight 为要处理的柱子上下高度
#End Region

    '''<summary>获取竖向模块的剪裁区域及对应的梁板区域（孔洞及柱子）的面积(考虑以下元素: 梁板、主次梁、浮梁、柱、孔洞、台阶、单一基础、承台)拉剪力墙用</summary>
    Private Sub GetGZZMYCModuleOverGirderAndBoardArea(pole As Element, poleLg As LevelAreaGraphy, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), colCrossPole As Collection, colCrossStairs As Collection,
                                           isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double, wallLineParam As  _
        List(Of CptLib.OverObjClass), colLJYParam As Collection, ByRef wallGirderBoardLineParam As List(Of CptLib.OverObjClass), ByRef boardArea As Double, _
        ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef stairsArea As Double, ByRef jclArea As Double, ByRef ljyArea As Double, ByRef poleArea As Double, _
                                           ByRef col3DCheckId As Collection)
        ' Nothing can overlap when every crossing collection is Nothing or empty, so the totals
        ' are left untouched.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso _
             (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then Exit Sub

        Dim judgePrimaryBeam As New Judgement
        ' CInt rounds the band limits to whole numbers, and every later overlap test uses these
        ' rounded values.
        Dim poleLgTopHeight = CInt(poleLg.upheight)
        Dim poleLgBottomHeight = CInt(poleLg.downHeight)
        ' colPole holds the outline of the band as line segments, and each segment is measured
        ' separately in the loop near the end.
        Dim colPole = TransAreaobjToLineObj(poleLg.areaGraphy)
        ' In ultra mode only the part of the band above the class field downHeight plus
        ' ultraCondition counts. With downHeight 0 and ultraCondition 3000, a band from 0 to 2800
        ' exits here, while a band from 0 to 4500 is raised to start at 3000.
        If isUltra Then
            If poleLgTopHeight <= downHeight + ultraCondition Then
                Exit Sub
            Else
                If poleLgBottomHeight <= downHeight + ultraCondition Then
                    poleLgBottomHeight = CInt(downHeight + ultraCondition)
                End If
            End If
        End If
        ' A new list is made only when the caller passed Nothing, so the helper below always
        ' receives a list, and the caller gets it back through ByRef.
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New List(Of CptLib.OverObjClass)
        ' This check comes after the list is created, so even an empty outline still returns a
        ' non-Nothing wallGirderBoardLineParam.
        If colPole Is Nothing OrElse colPole.Count = 0 Then Exit Sub

        ' colPoleLgCrossPoleBoard gathers LevelAreaGraphy bands for the crossing poles, and all of
        ' them are passed to the helper for every outline segment.
        Dim colPoleLgCrossPoleBoard As New Collection
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 Then
            For Each epole As Element In colCrossPole
                Dim intGroundH = 0
                Dim intEletop = 0
                ' The absolute top and bottom heights come back through intEletop and intGroundH,
                ' which start at zero.
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, epole, intEletop, intGroundH)
                Dim isCrossPoleFlag As Integer = 0
                ' A crossing pole is used only when its vertical range overlaps the band, which
                ' may already have been raised by ultra mode.
                If BaseGraphy.IsCross(poleLgTopHeight, poleLgBottomHeight, intEletop, intGroundH, isCrossPoleFlag) Then
                    Dim eBlock As GraphicsBlock = Nothing
                    ' A pole with no area graphic is skipped and adds no band.
                    If Not ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, epole, eBlock) Then Continue For
                    ' Poles judged as vertical modules are split into layers, and every other pole
                    ' is handled in the Else branch as one band.
                    If judgePrimaryBeam.IsGZZMYC(PubModule.m_doc, epole, eBlock) Then '竖向模块
                        Try
                            Dim mbPlyThk As Double = intEletop - intGroundH
                            ' Each value is read from the element type first and then from a
                            ' fallback: a second type parameter for the two 通长筋 values, or the
                            ' instance itself for the other three.
                            Dim uptype As Parameter = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.纵筋_上通长筋直径) '上通长筋
                            If uptype Is Nothing Then uptype = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.上通长筋)

                            Dim downtype As Parameter = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.纵筋_下通长筋直径)    '下通长筋
                            If downtype Is Nothing Then downtype = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.下通长筋)

                            Dim bh As Parameter = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.腰筋) '腰筋
                            If bh Is Nothing Then bh = GetElemParameter(epole, ParameterNameEnum.腰筋)

                            Dim bhType As Parameter = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.腰筋直径) '腰筋直径
                            If bhType Is Nothing Then bhType = GetElemParameter(epole, ParameterNameEnum.腰筋直径)

                            Dim groundH As Parameter = GetElemParameter(PubModule.m_doc.GetElement(epole.GetTypeId()), ParameterNameEnum.基础入土深度) '筏板面以下
                            If groundH Is Nothing Then groundH = GetElemParameter(epole, ParameterNameEnum.基础入土深度)

                            ' Parameter values are in feet, and multiplying by 304.8 turns them
                            ' into millimetres before CInt rounds them, so 0.5 becomes 152.4 and
                            ' then 152. If any of the five parameters is Nothing, AsDouble throws,
                            ' the empty Catch swallows the error, and this pole adds no layers.
                            Dim ptopThickness As Double = CInt(uptype.AsDouble * 304.8)
                            Dim pbotheight As Double = CInt(downtype.AsDouble * 304.8)
                            Dim wallH As Double = CInt(bh.AsDouble * 304.8)
                            Dim bbotheight As Double = CInt(groundH.AsDouble * 304.8)
                            Dim btopheight As Double = CInt(bhType.AsDouble *
304.8)

                            ' pblock and bblock are the two shapes that take turns in the layers
                            ' below. Which one fills a layer depends only on its position in the
                            ' stack.
                            Dim pblock As GraphicsBlock = ConstructGZZMYCAreaObj(PubModule.m_doc, epole, ptopThickness, pbotheight, wallH, Nothing)
                            Dim bblock As GraphicsBlock = ConstructPoleAreaObj(epole, ptopThickness, pbotheight)


                            ' The layers stack up from intGroundH. Each pblock layer is btopheight
                            ' thick and each bblock layer is bbotheight thick, and the last layer
                            ' is cut off at intEletop. For 0..1000 with 300 and 200 this gives p
                            ' 0-300, b 300-500, p 500-800, b 800-1000. Each pass rises by the
                            ' sum of these two heights, so no layer is added when it is not positive.
                            Dim mbtopheight As Double = intGroundH
                            Do While intEletop > mbtopheight AndAlso btopheight + bbotheight > 0
                                ' A pblock layer that fits below the top is added in full and the
                                ' stack rises by its height. Otherwise the layer is cut at
                                ' intEletop and the loop ends.
                                If intEletop > mbtopheight + btopheight Then
                                    Dim wallBlock As New LevelAreaGraphy
                                    wallBlock.areaGraphy = pblock
                                    wallBlock.downheight = mbtopheight
                                    wallBlock.upheight = mbtopheight + btopheight
                                    wallBlock.elem = epole
                                    colPoleLgCrossPoleBoard.Add(wallBlock)
                                    mbtopheight += btopheight
                                Else
                                    Dim wallBlock As New LevelAreaGraphy
                                    wallBlock.areaGraphy = pblock
                                    wallBlock.downheight = mbtopheight
                                    wallBlock.upheight = intEletop
                                    wallBlock.elem = epole
                                    colPoleLgCrossPoleBoard.Add(wallBlock)
                                    Exit Do
                                End If
                                ' The bblock layer follows the same rule, but only if the pblock
                                ' layer left room below intEletop.
                                If intEletop > mbtopheight Then
                                    If intEletop > mbtopheight + bbotheight Then
                                        Dim wallBlock As New LevelAreaGraphy
                                        wallBlock.areaGraphy = bblock
                                        wallBlock.downheight = mbtopheight
                                        wallBlock.upheight = mbtopheight + bbotheight
                                        wallBlock.elem = epole
                                        colPoleLgCrossPoleBoard.Add(wallBlock)
                                        mbtopheight += bbotheight
                                    Else
                                        Dim wallBlock As New LevelAreaGraphy
                                        wallBlock.areaGraphy = bblock
                                        wallBlock.downheight = mbtopheight
                                        wallBlock.upheight = intEletop
                                        wallBlock.elem = epole
                                        colPoleLgCrossPoleBoard.Add(wallBlock)
                                        Exit Do
                                    End If
                                Else : Exit Do
                                End If
                            Loop
                        Catch ex As Exception
                        End Try
                    Else
                        ' A pole that is not a vertical module adds its own graphic once, covering
                        ' its full absolute height.
                        Dim lg As New LevelAreaGraphy
                        lg.areaGraphy = eBlock
                        lg.downheight = intGroundH
                        lg.upheight = intEletop
                        lg.elem = epole
                        colPoleLgCrossPoleBoard.Add(lg)
                    End If
                End If
            Next
        End If
        Dim poleParamCnt As Integer = 0
        ' Each outline segment is measured on its own, so an object that touches several segments
        ' is counted once for each of them.
        For Each pu As GraphicsBlock In colPole
            poleParamCnt = poleParamCnt + 1
            '联通梁板、主次梁, 同时根据首层 二层柱墙联动带入条件设置，判断柱子与本区域的交点
            Dim wallGirderBoardParam As List(Of CptLib.OverObjClass) = Nothing
            ' wallGirderBoardParam2 holds the overlaps that are added to the totals.
            ' wallGirderBoardParam is filled through the last argument and is used only in the
            ' subtraction pass below.
            Dim wallGirderBoardParam2 As List(Of CptLib.OverObjClass) = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, pu, poleLgTopHeight, poleLgBottomHeight, wallLineParam, colPoleLgCrossPoleBoard, colLJYParam, colCrossFloor, colCrossGirder,
                                                                                                             colCrossRFQGirder, colCrossStairs, isCalcBoardEdgeOverlay, isCalcGirderEdgeOverlay, wallGirderBoardLineParam, wallGirderBoardParam)
            '对联通的2D模块按标高排序
            Dim orderWallGirder2 As List(Of List(Of CptLib.OverObjClass)) = OrderAreaGraphysByElevation(wallGirderBoardParam2)
            ' Objects are grouped by elevation, and GetOrderObjParamWithoutRepeat then removes
            ' repeated entries against segment pu within each group.
            If orderWallGirder2 IsNot Nothing Then
                For Each listOver As List(Of CptLib.OverObjClass) In orderWallGirder2
                    If listOver.Count = 0 Then Continue For
                    Dim orderWallGirder As List(Of CptLib.OverObjClass) = Nothing
                    GetOrderObjParamWithoutRepeat(pu, listOver, orderWallGirder)
                    If orderWallGirder Is Nothing OrElse orderWallGirder.Count <= 0 Then Continue For
                    For Each objParam As CptLib.OverObjClass In orderWallGirder
                        ' Entries with id 0 have no document element and are skipped, because both
                        ' the category lookup and the recorded id need one.
                        If objParam.id <> 0 Then
                            Dim compClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(objParam.id)), PubModule.m_doc)
                            Dim flag As Integer = 0
                            ' IsCross sets flag, and the segment length times flag is what gets
                            ' added. A segment 2000 long with a flag of 120 adds 240000.
                            If BaseGraphy.IsCross(poleLgTopHeight, poleLgBottomHeight, objParam.upheight, objParam.downheight, flag) Then
                                ' Only the first matching branch is used. Category names are
                                ' checked first, then the LJY priority, the StairsLanding type,
                                ' the column category and finally priority 3, so an element that
                                ' matches more than one test goes to the earliest total.
                                If compClassName = ParameterNameEnum.构件_楼板.GetDescription Then
                                    boardArea += objParam.obj.CalcLen * flag
                                ElseIf compClassName = ParameterNameEnum.构件_主梁.GetDescription OrElse compClassName = ParameterNameEnum.构件_主梁_悬挑.GetDescription _
                                    OrElse compClassName = ParameterNameEnum.构件_次梁.GetDescription OrElse compClassName = ParameterNameEnum.构件_次梁_悬挑.GetDescription _
                             OrElse compClassName = ParameterNameEnum.构件_连梁.GetDescription Then
                                    girderArea += objParam.obj.CalcLen * flag
                                ElseIf compClassName = ParameterNameEnum.ComponentClassNameEnum构件_砖.GetDescription Then
                                    jclArea += objParam.obj.CalcLen * flag
                                ElseIf objParam.priority = ID_Priority.LJY Then
                                    ljyArea += objParam.obj.CalcLen * flag
                                ElseIf TypeOf (PubModule.m_doc.GetElement(New ElementId(objParam.id))) Is StairsLanding Then
                                    stairsArea += objParam.obj.CalcLen * flag
                                ElseIf compClassName = ParameterNameEnum.构件_柱.GetDescription Then '上梁变柱的情况
                                    poleArea += objParam.obj.CalcLen * flag
                                ElseIf objParam.priority = 3 Then
                                    rfqGirderArea += objParam.obj.CalcLen * flag
                                End If
                                ' The id string is the key, so each element is recorded once, even
                                ' when it overlaps several segments or groups. The record is made
                                ' after any category match, and also when no total changed.
                                If Not col3DCheckId.Contains(objParam.id.ToString()) Then col3DCheckId.Add(objParam.id,
                                                                                      objParam.id.ToString())
                            End If
                        End If
                    Next
                Next
            End If

            ' The subtraction pass uses its own elevation grouping. When it is Nothing or empty,
            ' the code moves on to the next segment.
            Dim orderWallGirder3 As List(Of List(Of CptLib.OverObjClass)) = OrderAreaGraphysByElevation(wallGirderBoardParam)
            If orderWallGirder3 Is Nothing OrElse orderWallGirder3.Count <= 0 Then Continue For
            For Each listOver As List(Of CptLib.OverObjClass) In orderWallGirder3
                If listOver.Count = 0 Then Continue For
                Dim orderWallGirder As List(Of CptLib.OverObjClass) = Nothing
                GetOrderObjParamWithoutRepeat(pu, listOver, orderWallGirder)
                If orderWallGirder Is Nothing OrElse orderWallGirder.Count <= 0 Then Continue For
                ''考虑过滤已经算过的板2D
                For Each objParam As CptLib.OverObjClass In orderWallGirder
                    ' Only floor entries are taken back out here. All other categories in this
                    ' list are ignored.
                    If objParam.id <> 0 AndAlso ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(objParam.id)), PubModule.m_doc) = ParameterNameEnum.构件_楼板.GetDescription Then  '如果是板的话
                        Dim blockIsCross As Integer = 0
                        If BaseGraphy.IsCross(poleLgTopHeight, poleLgBottomHeight, objParam.upheight, objParam.downheight, blockIsCross) Then
                            ' If the entry spans more than 1000 in height, the board thickness
                            ' from its type replaces the flag from IsCross as the multiplier. A
                            ' 1500-high span therefore uses the type's thickness.
                            If Math.Abs(objParam.upheight - objParam.downheight) > 1000 Then
                                blockIsCross = CInt(ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(objParam.id))))
                            End If
                            ' The subtraction is applied to the same boardArea total that the
                            ' earlier loop added to.
                            boardArea -= objParam.obj.CalcLen * blockIsCross
                        End If
                    End If
                Next
            Next
        Next
    End Sub

End Class
