' Collects the level lines that a host element's line drawing gets from the floor boards and
' girders crossing it, plus level lines passed in from an earlier pole or wall step. Each board in
' colCrossFloor and each girder in colCrossGirder is used only when IsCross accepts its vertical
' span against the host's span. Its plan outline is then overlaid on lineGraphy to cut out the
' segments lying over it. Each kept segment becomes a LevelLineGraphy in the result, or in
' colFloorHoleLevelGraphy for board holes, and is also appended to wallGirderBoardLineParam as a
' four-item group: segment, top, bottom and integer element Id. The groups in
' poleWallGirderLineParam use the same layout and are copied last, and the method also reads the
' class fields m_doc, m_app, CadObj and curEle.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.PubModule

Imports System.Windows

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    '''  获取属于标高线（不再检索柱子，也不再检索外墙了）
    ''' </summary>
    ''' <param name="host"></param>
    ''' <param name="poleOrWall"></param>
    ''' <param name="xs"></param>
    ''' <param name="mbGirderCondition"></param>
    ''' <param name="lineGraphy"></param>
    ''' <param name="poleWallGirderLineParam">参数1 </param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="isCalcEdgeOverlay">是否计算面层边框相交（默认不计算排除与外墙相交的面层生成标高线），钢筋绘制计算时计算面层边框相交</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element, ByVal poleOrWall As Element, ByVal xs As Double _
                                             , ByVal mbGirderCondition As Double, ByVal lineGraphy As CadLib.GraphicsBlock _
                                             , ByVal poleWallGirderLineParam As Collection, ByVal colCrossFloor As Collection _
                                             , ByVal colCrossGirder As Collection, ByVal isCalcEdgeOverlay As Boolean _
                                             , ByRef wallGirderBoardLineParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection

        ' Assigning the function name creates the result collection, so every early Exit Function
        ' below returns it empty.
        GetLevelLineGraphyWithGirderAndBoard = New Collection

        ' wallGirderBoardLineParam is only created when Nothing, so a caller's collection keeps
        ' its items and new groups are appended to it. colFloorHoleLevelGraphy is always replaced
        ' by a fresh collection, discarding whatever the caller passed.
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New Collection
        colFloorHoleLevelGraphy = New Collection

        ' With neither boards nor girders the method returns before the last loop, so the groups
        ' in poleWallGirderLineParam are not copied in that case either.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            Exit Function
        End If

        Dim fangZhuGraphy As CadLib.GraphicsBlock = Nothing
        ' The host's plan area is the default support region that each board and girder outline is
        ' tested against; without it nothing is computed.
        Call GetComponentAreaGraphy(m_doc, m_app, host, fangZhuGraphy)
        If fangZhuGraphy Is Nothing Then Exit Function

        '先添加，柱子的构件类型验证


        '柱子顶部标高
        Dim poleUpHeight As Double = 0
        Dim poleDownHeight As Double = 0
        ' The class name decides which routine fills the host's absolute top and bottom. The same
        ' name is later tested with IsWQM, IsNQM and IsParallelObj filters.
        Dim strCompClassName As String = GetComponentClassName(host, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
        Dim jg As New Judgement
        ' Poles and walls have their own elevation routines, and any other element falls back to
        ' GetComponentElevation. All three fill poleUpHeight and poleDownHeight by reference,
        ' starting from 0.
        If jg.IsPole(strCompClassName) Then
            GetPoleAbsoluteUDHeight(m_doc, host, poleUpHeight, poleDownHeight)
        ElseIf jg.IsWall(strCompClassName) Then
            GetWallAbsoluteUDHeight(m_doc, host, poleUpHeight, poleDownHeight)
        Else
            GetComponentElevation(m_doc, host, poleUpHeight, poleDownHeight)
        End If

        Dim poleorwallGraphy As CadLib.GraphicsBlock = Nothing
        ' When a separate pole or wall is given, its plan area later replaces the host area as the
        ' support region. A Revit Wall instance gets its area from ConstructWallAreaObj, and other
        ' wall-classed elements go through GetComponentAreaGraphy. An element that is neither pole
        ' nor wall leaves poleorwallGraphy Nothing.
        If poleOrWall IsNot Nothing Then
            If jg.IsPole(m_doc, poleOrWall) Then
                Call GetComponentAreaGraphy(m_doc, m_app, poleOrWall, poleorwallGraphy)
            ElseIf jg.IsWall(m_doc, poleOrWall) Then
                If TypeOf (poleOrWall) Is Wall Then
                    poleorwallGraphy = ConstructWallAreaObj(poleOrWall)
                Else
                    Call GetComponentAreaGraphy(m_doc, m_app, poleOrWall, poleorwallGraphy)
                End If
                '墙体的线位置信息
            End If
        End If

        'curEle是墙，梁+主次梁+梁，楼板,坡道
        'curEle是墙，
        '2014.2.16添加   
        Dim hostWidth As Double = 0
        ' hostWidth is the tolerance passed to IsOnObjPath, and it is taken from curEle rather
        ' than from host. Wall.Width is in feet, so 304.8 gives millimetres: 0.656 ft becomes
        ' about 200 mm. Otherwise GetGriderHeight fills hostWidth through its fourth argument.
        If TypeOf (curEle) Is Wall Then
            hostWidth = DirectCast(curEle, Wall).Width * 304.8
        Else
            GetGriderHeight(m_doc, curEle, 0, hostWidth)
        End If

        ' girderClass is used only to fetch the holes of each board.
        Dim girderClass As New GriderClass


        Dim viewName As String = String.Empty

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            Dim bz_element As Element
            Dim bz_girderXS As Double

            ' These are Integer, so each Double elevation assigned to them below is rounded to a
            ' whole number by VB's implicit conversion.
            Dim bz_upheight As Integer
            Dim bz_downheight As Integer

            Dim bz_bolockBottomAreaObj As CadLib.GraphicsBlock

            Dim bz_lineGraphyGroup() As CadLib.GraphicsBlock
            Dim bz_holeGraphyCol As Collection


            For Each bz_element In colCrossFloor
                Dim bz_BoardThickIsZero As Boolean = False
                bz_girderXS = BoardClass.GetBoardXS(m_doc, m_app, bz_element, bz_BoardThickIsZero)
                ' A board is processed when xs differs from 1 or when the board's own factor
                ' equals 1, both with a 0.0001 tolerance. With xs = 1, a board whose factor is 1.5
                ' is skipped; with xs = 1.2, every board goes on.
                If Math.Abs(xs - 1) > 0.0001 OrElse Math.Abs(bz_girderXS - 1) < 0.0001 Then
                    bz_upheight = 0
                    bz_downheight = 0

                    ' A factor of 1 uses the board's absolute heights directly. Any other factor
                    ' derives the heights from the bounding box.
                    If Math.Abs(bz_girderXS - 1) < 0.0001 Then
                        '2016-8-5
                        GetBoardAbsoluteUDHeight(m_doc, bz_element, bz_upheight, bz_downheight)
                    Else
                        '2017.6.15
                        Dim gra_bz_Boundingbox As BoundingBoxXYZ = bz_element.BoundingBox(m_doc.GetElement(bz_element.OwnerViewId))
                        ' Revit lengths are in feet, hence the 304.8 multiplier for millimetres.
                        ' For a model element OwnerViewId is invalid, GetElement returns Nothing,
                        ' and BoundingBox then gives the model extents.
                        Dim element_highelevation As Double = gra_bz_Boundingbox.Max.Z * 304.8 '057st
                        Dim element_lowelevation As Double = gra_bz_Boundingbox.Min.Z * 304.8 '057st

                        Dim plyDou As Double = GetBoardPlyByType(m_doc, bz_element)
                        ' When no thickness comes from the type, the box's full top and bottom are
                        ' used.
                        If plyDou = 0 Then
                            bz_upheight = element_highelevation
                            bz_downheight = element_lowelevation
                        Else
                            ' Otherwise the band is centred on the box midpoint with a height of
                            ' thickness times factor. With top 3000, bottom 2800, thickness 100
                            ' and factor 1.2: up = (5800 + 120) / 2 = 2960 and down = (5800 - 120)
                            ' / 2 = 2840.
                            bz_upheight = (element_highelevation + element_lowelevation + plyDou * bz_girderXS) / 2
                            bz_downheight = (element_highelevation + element_lowelevation - plyDou * bz_girderXS) / 2
                        End If
                    End If

                    ' Host heights come first here, while the girder loop passes its own heights
                    ' first.
                    If IsCross(poleUpHeight, poleDownHeight, bz_upheight, bz_downheight) Then

                        '2.获取楼板的底部平面几何对象
                        bz_bolockBottomAreaObj = GetBoardBottomAreaObj(bz_element)

                        If bz_bolockBottomAreaObj IsNot Nothing Then
                            bz_lineGraphyGroup = Nothing
                            ' GetOverObj1Graphy fills bz_lineGraphyGroup with the parts of
                            ' lineGraphy lying over the board's bottom outline. The group is reset
                            ' to Nothing before each call, and a Nothing result means the board
                            ' adds no segments.
                            Call GetOverObj1Graphy(CadObj, lineGraphy, bz_bolockBottomAreaObj, bz_lineGraphyGroup)

                            '{.计入 .获取相交的标高线(要求标高线有墙作为支座,如果不是柱子,也不是墙,不参与标高线的获取)
                            If bz_lineGraphyGroup IsNot Nothing Then

                                ' A given pole or wall area replaces the host area as the support
                                ' region and stays in place for the rest of the method.
                                If poleorwallGraphy IsNot Nothing Then fangZhuGraphy = poleorwallGraphy

                                ' When the support region overlaps the board's bottom outline,
                                ' segments are filtered. Otherwise every segment of the board is
                                ' kept.
                                If IsOverGraphy1(fangZhuGraphy, bz_bolockBottomAreaObj) Then
                                    Dim bz_lineGraphy As CadLib.GraphicsBlock

                                    For Each bz_lineGraphy In bz_lineGraphyGroup
                                        Dim bz_LevelLineGraphy As LevelLineGraphy
                                        ' In this branch segments are added only when
                                        ' isCalcEdgeOverlay is False; with True the branch adds
                                        ' nothing for the board.
                                        If isCalcEdgeOverlay = False Then
                                            ' A segment is kept when curEle passes IsNQM, or when
                                            ' IsOnObjPath reports that it does not run along the
                                            ' outline path within hostWidth.
                                            If jg.IsNQM(m_doc, curEle) OrElse IsOnObjPath(bz_bolockBottomAreaObj, bz_lineGraphy, hostWidth) = False Then
                                                bz_LevelLineGraphy = New LevelLineGraphy
                                                bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                                bz_LevelLineGraphy.upheight = bz_upheight
                                                bz_LevelLineGraphy.downheight = bz_downheight
                                                bz_LevelLineGraphy.elem = bz_element

                                                ' Each kept segment is stored twice: as a
                                                ' LevelLineGraphy in the result, and as a four-item
                                                ' group in wallGirderBoardLineParam. The group holds
                                                ' segment, top, bottom and integer Id, the same
                                                ' layout the last loop reads from
                                                ' poleWallGirderLineParam.
                                                GetLevelLineGraphyWithGirderAndBoard.Add(bz_LevelLineGraphy)

                                                wallGirderBoardLineParam.Add(bz_lineGraphy)
                                                wallGirderBoardLineParam.Add(bz_upheight)
                                                wallGirderBoardLineParam.Add(bz_downheight)
                                                wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)
                                            End If
                                        End If

                                    Next
                                Else
                                    ' There is no overlap with the support region, so every
                                    ' segment of this board is kept whatever isCalcEdgeOverlay
                                    ' says.
                                    For Each bz_lineGraphy In bz_lineGraphyGroup
                                        Dim bz_LevelLineGraphy As LevelLineGraphy
                                        bz_LevelLineGraphy = New LevelLineGraphy
                                        bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                        bz_LevelLineGraphy.upheight = bz_upheight
                                        bz_LevelLineGraphy.downheight = bz_downheight
                                        bz_LevelLineGraphy.elem = bz_element

                                        GetLevelLineGraphyWithGirderAndBoard.Add(bz_LevelLineGraphy)

                                        wallGirderBoardLineParam.Add(bz_lineGraphy)
                                        wallGirderBoardLineParam.Add(bz_upheight)
                                        wallGirderBoardLineParam.Add(bz_downheight)
                                        wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)

                                    Next
                                End If

                                '}计入

                                '3.获取楼板的孔洞
                                bz_holeGraphyCol = girderClass.GetHoleObj(m_doc, m_app, bz_element)

                                ' Each hole outline is overlaid on the whole lineGraphy like the
                                ' board bottom. The resulting segments carry the board's heights
                                ' and element.
                                If bz_holeGraphyCol IsNot Nothing AndAlso bz_holeGraphyCol.Count > 0 Then
                                    Dim bz_holeObj As CadLib.GraphicsBlock
                                    For Each bz_holeObj In bz_holeGraphyCol

                                        bz_lineGraphyGroup = Nothing
                                        Call GetOverObj1Graphy(CadObj, lineGraphy, bz_holeObj, bz_lineGraphyGroup)

                                        '{.计入 .获取相交的标高线(要求标高线有墙作为支座,如果不是柱子,也不是墙,不参与标高线的获取)
                                        If bz_lineGraphyGroup IsNot Nothing Then


                                            ' This overlap test uses the board's bottom outline,
                                            ' not the hole outline, so it gives the same result
                                            ' for every hole of one board.
                                            If IsOverGraphy1(fangZhuGraphy, bz_bolockBottomAreaObj) Then
                                                Dim bz_lineGraphy As CadLib.GraphicsBlock
                                                For Each bz_lineGraphy In bz_lineGraphyGroup
                                                    Dim bz_LevelLineGraphy As LevelLineGraphy
                                                    ' Hole segments are also added only when
                                                    ' isCalcEdgeOverlay is False. Among those, a segment
                                                    ' on the board bottom's path within hostWidth is
                                                    ' dropped only when the host class passes IsWQM.
                                                    If isCalcEdgeOverlay = False Then
                                                        '2020.11.22添加，需求编号:7317
                                                        '2021.10.12
                                                        '去掉此条件，17011
                                                        If IsOnObjPath(bz_bolockBottomAreaObj, bz_lineGraphy, hostWidth) AndAlso jg.IsWQM(strCompClassName) = True Then
                                                            Continue For
                                                        End If
                                                        bz_LevelLineGraphy = New LevelLineGraphy
                                                        bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                                        bz_LevelLineGraphy.upheight = bz_upheight
                                                        bz_LevelLineGraphy.downheight = bz_downheight
                                                        bz_LevelLineGraphy.elem = bz_element

                                                        ' Hole segments go to colFloorHoleLevelGraphy
                                                        ' instead of the result, but their four-item groups
                                                        ' still enter wallGirderBoardLineParam.
                                                        colFloorHoleLevelGraphy.Add(bz_LevelLineGraphy)

                                                        wallGirderBoardLineParam.Add(bz_lineGraphy)
                                                        wallGirderBoardLineParam.Add(bz_upheight)
                                                        wallGirderBoardLineParam.Add(bz_downheight)
                                                        wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)
                                                    End If
                                                Next
                                            Else
                                                Dim bz_lineGraphy As CadLib.GraphicsBlock
                                                For Each bz_lineGraphy In bz_lineGraphyGroup
                                                    Dim bz_LevelLineGraphy As LevelLineGraphy
                                                    bz_LevelLineGraphy = New LevelLineGraphy
                                                    bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                                    bz_LevelLineGraphy.upheight = bz_upheight
                                                    bz_LevelLineGraphy.downheight = bz_downheight
                                                    bz_LevelLineGraphy.elem = bz_element

                                                    colFloorHoleLevelGraphy.Add(bz_LevelLineGraphy)

                                                    wallGirderBoardLineParam.Add(bz_lineGraphy)
                                                    wallGirderBoardLineParam.Add(bz_upheight)
                                                    wallGirderBoardLineParam.Add(bz_downheight)
                                                    wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)

                                                Next
                                            End If
                                            '}计入

                                        End If

                                    Next

                                End If


                            End If

                        End If
                    End If

                End If
            Next
        End If


        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            Dim bz_element As Element


            Dim bz_upheight As Integer
            Dim bz_downheight As Integer

            Dim bz_lineGraphyGroup() As CadLib.GraphicsBlock
            Dim bz_girderObj As CadLib.GraphicsBlock


            For Each bz_element In colCrossGirder
                Dim bz_girderXS As Double = 1
                If TypeOf (bz_element.Location) Is LocationCurve Then
                    Dim girderCurveGraphy As CadLib.GraphicsBlock
                    ' Only elements located by a curve get a factor from GetGirderXS and face the
                    ' parallel test. Others keep a factor of 1.
                    girderCurveGraphy = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, bz_element)
                    '2021.11.15添加，如果主次梁与钢筋所绘制的标高线平行，则不考虑20211113-001
                    '当主梁被多个标高线所在梁所相交时，当层面没有与标高线所在梁相交情况下，层面与主梁应不标注标高
                    If jg.IsNQM(strCompClassName) OrElse jg.IsWQM(strCompClassName) Then
                        ' For hosts classed by IsNQM or IsWQM, a girder whose location curve is
                        ' parallel to lineGraphy is ignored entirely.
                        If IsParallelObj(girderCurveGraphy, lineGraphy) Then
                            Continue For
                        End If
                    End If
                    bz_girderXS = GriderClass.GetGirderXS(girderCurveGraphy, bz_element)
                End If


                ' Same gate as for boards: xs not 1, or the girder's factor equal to 1.
                If Math.Abs(xs - 1) > 0.0001 OrElse Math.Abs(bz_girderXS - 1) < 0.0001 Then
                    '获取梁截面信息
                    Dim bz_girderThick As Double = 0 '051st
                    Dim bz_girderWidth As Double = 0 '051st


                    ' GetGriderHeight fills bz_girderWidth and bz_girderThick by reference from
                    ' the girder's section.
                    GetGriderHeight(m_doc, bz_element, bz_girderWidth, bz_girderThick)

                    ' Only girders whose section product exceeds mbGirderCondition are used. For
                    ' example, 200 × 500 = 100000 passes a limit of 90000, while a product equal
                    ' to the limit fails.
                    If bz_girderWidth * bz_girderThick > mbGirderCondition Then

                        '梁的顶部标高
                        bz_downheight = 0
                        bz_upheight = 0

                        If Math.Abs(bz_girderXS - 1) < 0.0001 Then
                            ' GetQFAbsoluteUDHeight takes the bottom before the top, the reverse
                            ' of the other height routines in this method.
                            GetQFAbsoluteUDHeight(m_doc, m_app, bz_element, bz_downheight, bz_upheight)
                        Else
                            Dim bz_girderHeight As Double = 0
                            ' Only the third argument is read back here, as bz_girderHeight, to
                            ' size the band centred on the bounding box.
                            GetGriderHeight(m_doc, bz_element, bz_girderHeight, 0)

                            '2017.6.15
                            Dim gra_bz_Boundingbox As BoundingBoxXYZ = bz_element.BoundingBox(m_doc.GetElement(bz_element.OwnerViewId))
                            ' Same feet-to-millimetre conversion and model-extent bounding box as
                            ' in the board loop.
                            Dim element_highelevation As Double = gra_bz_Boundingbox.Max.Z * 304.8 '057st
                            Dim element_lowelevation As Double = gra_bz_Boundingbox.Min.Z * 304.8 '057st
                            '针对条基的处理
                            If bz_girderHeight = 0 Then
                                ' With a zero height, the full box extents are used.
                                bz_upheight = element_highelevation
                                bz_downheight = element_lowelevation
                            Else
                                ' With a box from 3400 to 4000 and a height of 500: up = (7400 +
                                ' 500) / 2 = 3950 and down = (7400 - 500) / 2 = 3450.
                                bz_upheight = (element_highelevation + element_lowelevation + bz_girderHeight) / 2
                                bz_downheight = (element_highelevation + element_lowelevation - bz_girderHeight) / 2
                            End If

                        End If

                        '是否相交
                        If IsCross(bz_upheight, bz_downheight _
                                  , poleUpHeight, poleDownHeight) Then

                            '2.获取梁的平面几何对象
                            bz_girderObj = ConstructGirderAreaObj(bz_element)

                            ' ConstructGirderAreaObj supplies the girder's plan outline, and a
                            ' Nothing outline skips the girder.
                            If bz_girderObj IsNot Nothing Then
                                '4.获取梁与普通线图是否相交

                                bz_lineGraphyGroup = Nothing
                                ' As with boards, the group is reset to Nothing and filled with
                                ' the parts of lineGraphy over the girder outline.
                                Call GetOverObj1Graphy(CadObj, lineGraphy, bz_girderObj, bz_lineGraphyGroup)

                                '{.计入 .获取相交的标高线(要求标高线有墙作为支座,如果不是柱子,也不是墙,不参与标高线的获取)
                                If bz_lineGraphyGroup IsNot Nothing Then
                                    If poleorwallGraphy IsNot Nothing Then fangZhuGraphy = poleorwallGraphy

                                    ' Girders are tested against the same support region, possibly
                                    ' replaced by the pole or wall area.
                                    If IsOverGraphy1(fangZhuGraphy, bz_girderObj) Then
                                        Dim bz_lineGraphy As CadLib.GraphicsBlock
                                        For Each bz_lineGraphy In bz_lineGraphyGroup
                                            Dim bz_LevelLineGraphy As LevelLineGraphy
                                            ' Unlike boards, isCalcEdgeOverlay = True keeps every
                                            ' segment here. False keeps only segments not on the
                                            ' girder outline path within hostWidth, and IsNQM is
                                            ' not consulted.
                                            If isCalcEdgeOverlay OrElse IsOnObjPath(bz_girderObj, bz_lineGraphy, hostWidth) = False Then
                                                bz_LevelLineGraphy = New LevelLineGraphy
                                                bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                                bz_LevelLineGraphy.upheight = bz_upheight
                                                bz_LevelLineGraphy.downheight = bz_downheight
                                                bz_LevelLineGraphy.elem = bz_element

                                                GetLevelLineGraphyWithGirderAndBoard.Add(bz_LevelLineGraphy)

                                                wallGirderBoardLineParam.Add(bz_lineGraphy)
                                                wallGirderBoardLineParam.Add(bz_upheight)
                                                wallGirderBoardLineParam.Add(bz_downheight)
                                                wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)
                                            End If
                                        Next
                                    Else
                                        ' There is no overlap with the support region, so every
                                        ' segment of this girder is kept.
                                        Dim bz_lineGraphy As CadLib.GraphicsBlock
                                        For Each bz_lineGraphy In bz_lineGraphyGroup
                                            Dim bz_LevelLineGraphy As LevelLineGraphy
                                            bz_LevelLineGraphy = New LevelLineGraphy
                                            bz_LevelLineGraphy.lineGraphy = bz_lineGraphy
                                            bz_LevelLineGraphy.upheight = bz_upheight
                                            bz_LevelLineGraphy.downheight = bz_downheight
                                            bz_LevelLineGraphy.elem = bz_element

                                            GetLevelLineGraphyWithGirderAndBoard.Add(bz_LevelLineGraphy)

                                            wallGirderBoardLineParam.Add(bz_lineGraphy)
                                            wallGirderBoardLineParam.Add(bz_upheight)
                                            wallGirderBoardLineParam.Add(bz_downheight)
                                            wallGirderBoardLineParam.Add(bz_element.Id.IntegerValue)

                                        Next
                                    End If
                                    '}计入

                                End If
                            End If

                        End If

                    End If


                End If
            Next
        End If


        '柱子 外墙
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' poleWallGirderLineParam is read as consecutive four-item groups starting at index 1,
            ' since Collection is 1-based. With Count 8, len takes the values 1 and 5, reading
            ' items 1 to 4 and then 5 to 8.
            For len As Integer = 1 To poleWallGirderLineParam.Count Step 4


                ' A group is copied only when its segment is not Nothing and its Id item is
                ' neither DBNull nor 0. AndAlso stops before a DBNull value reaches the comparison
                ' with 0.
                If poleWallGirderLineParam.Item(len) IsNot Nothing AndAlso IsDBNull(poleWallGirderLineParam(len + 3)) = False AndAlso poleWallGirderLineParam(len + 3) <> 0 Then

                    Dim bz_LevelLineGraphy As LevelLineGraphy
                    bz_LevelLineGraphy = New LevelLineGraphy
                    bz_LevelLineGraphy.lineGraphy = poleWallGirderLineParam.Item(len)
                    bz_LevelLineGraphy.upheight = poleWallGirderLineParam(len + 1)
                    bz_LevelLineGraphy.downheight = poleWallGirderLineParam(len + 2)
                    ' The stored integer Id is turned back into an element through a new
                    ' ElementId.
                    bz_LevelLineGraphy.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(len + 3))))

                    GetLevelLineGraphyWithGirderAndBoard.Add(bz_LevelLineGraphy)

                    ' The group is appended unchanged. wallGirderBoardLineParam therefore holds
                    ' board and hole groups, then girder groups, then these copied groups.
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam.Item(len))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam.Item(len + 1))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam.Item(len + 2))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam.Item(len + 3))
                End If
            Next
        End If

    End Function


End Class
