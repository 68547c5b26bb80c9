' Finds where a decoration's line graphic meets floors, girders and poles, and records the heights
' and sizes of each meeting. GetLevelLineGraphyWithGirderAndBoard cuts the line graphic with each
' crossing floor's bottom area and each crossing girder's area. It keeps only parts whose vertical
' range crosses the host's, and returns them as OverObjClass entries with heights in millimetres,
' the element id, and priority 4 for floors or 5 for girders; floor-hole parts go to a separate
' ByRef collection. The two GetPole overloads take the poles that cross the
' lineDecoUpheight/lineDecoDownheight range and append one slot per pole to four parallel ByRef
' arrays: length along the cut line, pole height, girder-plus-board height and area. Model
' coordinates are in feet and are turned into millimetres with the factor 304.8.
Imports Autodesk.Revit.DB
Imports System.Math
Imports CadLib
Imports CptLib
Imports Graphics2DLib
Imports GraphicsMathLib.PubModule
Imports GraphicsMathLib.OverlayClass
Imports ElevationLib.MemoryProperDataClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the pieces of lineGraphy that lie over crossing floors and girders, each as an
    ''' OverObjClass entry; pieces lying over floor holes go to colFloorHoleLevelGraphy instead. A
    ''' factor xs of 1 combined with element factors of 1 makes elements be skipped, and girders
    ''' whose height times wall value is at most mbGirderCondition are ignored.
    ''' </summary>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element,
                                                        ByVal xs As Double,
                                                        ByVal mbGirderCondition As Double,
                                                        ByVal lineGraphy As GraphicsBlock,
                                                        ByVal colCrossFloor As Collection,
                                                        ByVal colCrossGirder As Collection,
                                                        ByRef colFloorHoleLevelGraphy As Collection
                                                        ) As Collection
        Dim lineColOv = New Collection
        ' The hole collection is created before any early return, so callers always get a
        ' non-null, possibly empty collection back.
        colFloorHoleLevelGraphy = New Collection
        ' Nothing to cut against only when both the floor and the girder collections are empty;
        ' one alone is enough to continue.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Return lineColOv
            End If
        End If

        Dim hostFloorGraphy As GraphicsBlock = Nothing
        ' The host's plan area is needed later to test whether floor holes fall under the host;
        ' without it the method returns an empty result.
        GetComponentAreaGraphy(m_doc, m_app, host, hostFloorGraphy)
        If hostFloorGraphy Is Nothing Then
            Return lineColOv
        End If
        Dim PieWallUpHei, PieWallDownHei As Double

        PieWallUpHei = 0 : PieWallDownHei = 0
        Dim strClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, m_doc)
        Dim judgeObj As New Judgement
        ' The host's absolute top and bottom heights come from the pole, wall or generic routine
        ' depending on its class name. Every crossing test below compares against this range.
        If judgeObj.IsPole(strClassName) Then
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, PieWallUpHei, PieWallDownHei)
        ElseIf judgeObj.IsWall(strClassName) Then
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, PieWallUpHei, PieWallDownHei)
        Else
            GetComponentElevation(m_doc, host, PieWallUpHei, PieWallDownHei)
        End If


        Dim gdcls As New GriderClass
        Dim curstrName = String.Empty
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each curEle As Element In colCrossFloor
                Dim BoardPly = GetBoardPlyByType(m_doc, curEle)
                Dim CurBoardXS = BoardClass.GetBoardXS(m_doc, m_app, curEle)
                Dim BottomFace = CalcGeometry3D.GetHostObjectBottomFace(curEle)
                Dim TopFace = CalcGeometry3D.GetHostObjectTopFace(curEle)
                ' AndAlso binds tighter than OrElse here. A floor is skipped when its own factor
                ' is 1, or when xs is 1 and its solid does not intersect the host.
                If Abs(xs - 1) <= 0.0001 AndAlso
                    Not IsSolidIntersect(curEle, host) OrElse
                    Abs(CurBoardXS - 1) < 0.0001 Then Continue For
                Dim curBoardUpH As Integer = 0
                Dim curBoardDownH As Integer = 0
                GetBoardAbsoluteUDHeight(m_doc, curEle, curBoardUpH, curBoardDownH)

                Dim IsFitBoard As Boolean = False
                ' Marks a board whose nominal thickness differs from its height span by more than
                ' 1 mm. For example, thickness 120 with heights 3000/2850 gives a span of 150 and
                ' a difference of 30, so the board is treated as fitted and is probed locally
                ' below.
                If Abs(BoardPly - (curBoardUpH - curBoardDownH)) > 1 Then
                    IsFitBoard = True
                End If

                If IsCross(PieWallUpHei, PieWallDownHei, curBoardUpH, curBoardDownH) Then
                    Dim bottomObj As GraphicsBlock = GetBoardBottomAreaObj(curEle)
                    If bottomObj Is Nothing Then Continue For
                    Dim mbFlats() As GraphicsBlock = Nothing
                    ' mbFlats receives the pieces of the line graphic that overlap the floor's
                    ' bottom area; none means this floor contributes nothing.
                    GetOverObj1Graphy(CadObj, lineGraphy, bottomObj, mbFlats)
                    If mbFlats Is Nothing Then Continue For
                    Dim result() As UnionBlock = Nothing
                    GetNotOverGraphy1(CadObj, bottomObj, hostFloorGraphy, result)
                    For Each curBlock In mbFlats
                        If TypeOf curEle Is Floor Then
                            If Abs(CurBoardXS - 1) > 0.0001 OrElse IsFitBoard Then
                                Dim ptlg1, ptlg2 As PointDouble
                                curBlock.GetBegEndPoint(ptlg1, ptlg2)
                                Dim lineX As Double = (ptlg1.X + ptlg2.X) / 2 / 304.8
                                Dim lineY As Double = (ptlg1.Y + ptlg2.Y) / 2 / 304.8
                                Dim pt1 As XYZ
                                Dim lineZ As Double = BottomFace.Evaluate(New UV(0.5, 0.5)).Z
                                pt1 = New XYZ(lineX, lineY, lineZ + 40)
                                Dim pt2 = New XYZ(lineX, lineY, lineZ - 40)
                                Dim pickLine As Line = ComponentLib.GeometryClass.CreateLine(pt1, pt2)
                                Dim Ira1 As IntersectionResultArray = Nothing
                                Dim Ira2 As IntersectionResultArray = Nothing
                                BottomFace.Intersect(pickLine, Ira1)
                                TopFace.Intersect(pickLine, Ira2)
                                If Ira1 IsNot Nothing AndAlso Ira1.Size > 0 AndAlso Ira2 IsNot Nothing AndAlso Ira2.Size > 0 Then
                                    ' Heights are only replaced when both faces are hit. The
                                    ' replaced values stay in curBoardUpH/curBoardDownH for later
                                    ' pieces and for this floor's hole entries.
                                    curBoardDownH = CInt(Ira1(0).XYZPoint.Z * 304.8)
                                    curBoardUpH = CInt(Ira2(0).XYZPoint.Z * 304.8)
                                End If
                                ' The crossing test is repeated with the local heights, so a piece
                                ' where the board passes above or below the host is dropped even
                                ' though the whole board crossed it.
                                If Not IsCross(PieWallUpHei, PieWallDownHei, curBoardUpH, curBoardDownH) Then Continue For
                            End If
                        End If
                        Dim tempFo As New OverObjClass
                        tempFo.obj = curBlock
                        tempFo.upHeight = curBoardUpH
                        tempFo.downHeight = curBoardDownH
                        tempFo.id = curEle.Id.IntegerValue
                        tempFo.priority = 4
                        lineColOv.Add(tempFo)
                    Next

                    ' Each hole of the floor is cut with the line graphic in the same way. Hole
                    ' pieces are kept only when the hole overlaps the host area and the piece does
                    ' not run along the hole's own outline.
                    Dim colHole As Collection = gdcls.GetHoleObj(m_doc, m_app, curEle)
                    If colHole IsNot Nothing AndAlso colHole.Count > 0 Then
                        For Each holeArea As GraphicsBlock In colHole
                            GetOverObj1Graphy(CadObj, lineGraphy, holeArea, mbFlats)
                            If mbFlats IsNot Nothing AndAlso IsOverGraphy1(hostFloorGraphy, holeArea) Then
                                For Each curBlock In mbFlats
                                    If Not IsOnObjPath(holeArea, curBlock) Then
                                        Dim tempFo As New OverObjClass
                                        tempFo.obj = curBlock
                                        ' Hole entries reuse the board heights as they stand after
                                        ' the piece loop above, not heights probed at the hole.
                                        tempFo.upHeight = curBoardUpH
                                        tempFo.downHeight = curBoardDownH
                                        tempFo.id = curEle.Id.IntegerValue
                                        tempFo.priority = 4
                                        colFloorHoleLevelGraphy.Add(tempFo)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

            Next
        End If
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each curEle As Element In colCrossGirder
                ' A girder without a location curve keeps the factor 1, so it is skipped whenever
                ' xs is also 1.
                Dim xsGird As Double = 1

                Dim BottomFace = CalcGeometry3D.GetBottomFace(curEle)
                Dim TopFace = CalcGeometry3D.GetTopFace(curEle)

                If TypeOf curEle.Location Is LocationCurve Then
                    xsGird = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, curEle), curEle)
                End If
                If Abs(xs - 1) <= 0.0001 AndAlso Abs(xsGird - 1) < 0.0001 Then Continue For
                Dim curGirderH = 0.0, curWallH = 0.0
                GriderClass.GetGirderDimen(m_doc, curEle, curWallH, curGirderH)
                ' The product of the two dimensions filled by GetGirderDimen must exceed
                ' mbGirderCondition for the girder to be used.
                If curGirderH * curWallH <= mbGirderCondition Then Continue For
                Dim girderUpHei As Integer = 0, girderDownHei As Integer = 0

                If Abs(xsGird - 1) < 0.0001 Then
                    ' With factor 1 the heights come from GetQFAbsoluteUDHeight, which takes the
                    ' bottom before the top in its argument list.
                    GetQFAbsoluteUDHeight(m_doc, m_app, curEle, girderDownHei, girderUpHei)
                Else

                    Dim girderHeight As Double = 0
                    GetGriderHeight(m_doc, curEle, girderHeight)

                    ' For other girders the vertical range comes from the element's bounding box
                    ' for its owner view, converted to millimetres.
                    Dim bbox = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))

                    Dim up As Double = bbox.Max.Z * 304.8
                    Dim down As Double = bbox.Min.Z * 304.8

                    If girderHeight = 0 Then
                        girderUpHei = CInt(up)
                        girderDownHei = CInt(down)
                    Else
                        ' The range is centred on the box's mid-height with the girder's own
                        ' height as its span. For example, box 2400–3000 with height 500 gives
                        ' centre 2700, so up 2950 and down 2450. A zero height falls back to the
                        ' box limits.
                        girderUpHei = CInt((up + down + girderHeight) / 2)
                        girderDownHei = CInt((up + down - girderHeight) / 2)
                    End If

                End If
                If Not IsCross(girderUpHei, girderDownHei, PieWallUpHei, PieWallDownHei) Then Continue For
                Dim GirderLineGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curEle)
                If GirderLineGraphy Is Nothing Then Continue For
                Dim girderHei = 0
                GetGriderHeight(m_doc, curEle, , girderHei, m_app)
                ' The girder's area is built from its line graphic with half of girderHei passed
                ' to GetAreaObj. CInt rounds half to even, so 301 gives 150.
                Dim flat As GraphicsBlock = GetAreaObj(GirderLineGraphy, CInt(girderHei / 2))
                If flat Is Nothing Then Continue For
                Dim mbFlats() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, lineGraphy, flat, mbFlats)
                If mbFlats Is Nothing Then Continue For
                For Each curBlock In mbFlats
                    ' The same vertical probe as for floors refines the girder heights at each
                    ' piece's midpoint. It runs only when both faces were found and drops pieces
                    ' that then fail the crossing test.
                    If BottomFace IsNot Nothing AndAlso TopFace IsNot Nothing Then
                        Dim ptlg1, ptlg2 As PointDouble
                        curBlock.GetBegEndPoint(ptlg1, ptlg2)
                        Dim lineX As Double = (ptlg1.X + ptlg2.X) / 2 / 304.8
                        Dim lineY As Double = (ptlg1.Y + ptlg2.Y) / 2 / 304.8
                        Dim pt1 As XYZ
                        Dim lineZ As Double = BottomFace.Evaluate(New UV(0.5, 0.5)).Z
                        pt1 = New XYZ(lineX, lineY, lineZ + 40)
                        Dim pt2 = New XYZ(lineX, lineY, lineZ - 40)
                        Dim pickLine As Line = ComponentLib.GeometryClass.CreateLine(pt1, pt2)
                        Dim Ira1 As IntersectionResultArray = Nothing
                        Dim Ira2 As IntersectionResultArray = Nothing
                        BottomFace.Intersect(pickLine, Ira1)
                        TopFace.Intersect(pickLine, Ira2)
                        If Ira1 IsNot Nothing AndAlso Ira1.Size > 0 AndAlso Ira2 IsNot Nothing AndAlso Ira2.Size > 0 Then
                            girderDownHei = CInt(Ira1(0).XYZPoint.Z * 304.8)
                            girderUpHei = CInt(Ira2(0).XYZPoint.Z * 304.8)
                        End If
                        If Not IsCross(PieWallUpHei, PieWallDownHei, girderUpHei, girderDownHei) Then Continue For
                    End If
                    Dim tempFo As New OverObjClass
                    tempFo.obj = curBlock
                    tempFo.upHeight = girderUpHei
                    tempFo.downHeight = girderDownHei
                    tempFo.id = curEle.Id.IntegerValue
                    tempFo.priority = 5
                    lineColOv.Add(tempFo)
                Next
            Next
        End If

        Return lineColOv
    End Function

    ''' <summary>
    ''' For each pole crossing the decoration's height range, appends its length along cutObj, its
    ''' height, and its girder-plus-board height and area to the ByRef arrays. It sets PoleInWall
    ''' once any pole reaches the end of the loop.
    ''' </summary>
    Private Sub GetPole(ByVal colCrossPole As Collection,
                        ByVal colCrossFloor As Collection,
                        ByVal colCrossGirder As Collection,
                        ByVal cutObj As GraphicsBlock,
                        ByVal curElem As Element,
                        ByVal bwObj As GraphicsBlock,
                        ByVal wallElem As Element,
                        ByRef PoleLenght() As Double,
                        ByRef PoleHeight() As Integer,
                        ByRef PoleGirderBoardHeight() As Integer,
                        ByRef poleGirderArea() As Double,
                        ByRef PoleInWall As Boolean,
                        ByRef poleFids() As Integer)

        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Exit Sub
        Dim lineDecoHeightUp, lineDecoHeightDown As Integer
        lineDecoHeightUp = 0
        lineDecoHeightDown = 0
        ' The decoration's height range comes from the class fields lineDecoUpheight and
        ' lineDecoDownheight.
        lineDecoHeightUp = lineDecoUpheight
        lineDecoHeightDown = lineDecoDownheight
        For Each curele As Element In colCrossPole
            Dim eleUpheight, eleDownheight As Integer
            eleUpheight = 0
            eleDownheight = 0
            GetPoleAbsoluteUDHeight(m_doc, curele, eleUpheight, eleDownheight)
            If Not IsCross(lineDecoHeightUp, lineDecoHeightDown, eleUpheight, eleDownheight) Then Continue For
            Dim poleGraphy As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, curele, poleGraphy)
            ' Poles with no area graphic or a non-positive area are ignored.
            If poleGraphy Is Nothing OrElse poleGraphy.CalcArea <= 0 Then Continue For
            Dim overWall As Boolean = False
            ' Only a pole whose area is a UnionBlock can be marked as over the wall. Its parts are
            ' checked one by one against cutObj using the collection's 1-based indexes, stopping
            ' at the first overlap.
            If TypeOf poleGraphy Is UnionBlock Then
                Dim poleGraphy1 = CType(poleGraphy, UnionBlock)
                Dim cnt As Integer = poleGraphy1.data.Count
                For i As Integer = 1 To cnt
                    If IsOverLineGraphy(cutObj, poleGraphy1.data(i)) Then
                        overWall = True : Exit For
                    End If
                Next

            End If
            ' Each array grows by exactly one slot per pole that gets this far. ReDim Preserve
            ' arr(arr.Length) turns a length of 3 into 4, and the new slot is always the last one.
            ' This growth happens before the overlap step, so a pole skipped there still keeps a
            ' zero slot in every array.
            If PoleLenght Is Nothing Then
                PoleLenght = New Double(0) {}
            Else
                ReDim Preserve PoleLenght(PoleLenght.Length)
            End If
            If PoleHeight Is Nothing Then
                ReDim PoleHeight(0)
            Else
                ReDim Preserve PoleHeight(PoleHeight.Length)
            End If

            If PoleGirderBoardHeight Is Nothing Then
                ReDim PoleGirderBoardHeight(0)
            Else
                ReDim Preserve PoleGirderBoardHeight(PoleGirderBoardHeight.Length)
            End If

            If poleGirderArea Is Nothing Then
                ReDim poleGirderArea(0)
            Else
                ReDim Preserve poleGirderArea(poleGirderArea.Length)

            End If

            Dim colPoleLB As New Collection
            If overWall Then
                Dim flat() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, cutObj, poleGraphy, flat)
                If flat Is Nothing Then
                    Continue For
                End If
                For Each fl In flat
                    ' Only overlap pieces lying on the pole's outline count; their lengths are
                    ' summed into the new slot and the pieces are collected in colPoleLB.
                    If IsOnObjPath(poleGraphy, fl) Then
                        colPoleLB.Add(fl)
                        PoleLenght(PoleLenght.Length - 1) += fl.CalcLen
                    End If
                Next

            Else
                If cutObj Is Nothing Then
                    PoleLenght(PoleLenght.Length - 1) = 0
                Else
                    ' A pole not over the wall gets its length from GetPoleLen, using the class
                    ' fields colWallLB, colLineBaowen and colRoom.
                    PoleLenght(PoleLenght.Length - 1) = GetPoleLen(colWallLB, wallElem, bwObj, curele, cutObj, colLineBaowen, colRoom, colPoleLB)
                End If
            End If

            ' Height is the absolute difference of the pole's top and bottom, so the order of the
            ' two values does not matter.
            PoleHeight(PoleHeight.Length - 1) = Math.Abs(eleUpheight - eleDownheight)

            ' GirderHeightAddBoardPly returns the girder-plus-board height and also fills the new
            ' area slot passed by reference.
            PoleGirderBoardHeight(PoleGirderBoardHeight.Length - 1) = GirderHeightAddBoardPly(colCrossFloor, colCrossGirder, curele, poleGirderArea(poleGirderArea.Length - 1))
            PoleInWall = True

        Next


    End Sub
    ''' <summary>
    ''' Same as the other overload, except that girderCondition and col3DCheckId are passed on to
    ''' GirderHeightAddBoardPly. Here the length is worked out before any array grows, so every slot
    ''' in the four arrays belongs to a kept pole.
    ''' </summary>
    Private Sub GetPole(ByVal colCrossPole As Collection,
                       ByVal colCrossFloor As Collection,
                       ByVal colCrossGirder As Collection,
                       ByVal girderCondition As Double,
                       ByVal cutObj As GraphicsBlock,
                       ByVal curElem As Element,
                       ByVal bwObj As GraphicsBlock,
                       ByVal wallElem As Element,
                       ByRef PoleLenght() As Double,
                       ByRef PoleHeight() As Integer,
                       ByRef PoleGirderBoardHeight() As Integer,
                       ByRef poleGirderArea() As Double,
                       ByRef PoleInWall As Boolean,
                       ByRef poleFids() As Integer,
                       ByRef col3DCheckId As Collection)
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Exit Sub
        Dim lineDecoHeightUp, lineDecoHeightDown As Integer
        lineDecoHeightUp = 0
        lineDecoHeightDown = 0
        lineDecoHeightUp = lineDecoUpheight
        lineDecoHeightDown = lineDecoDownheight
        For Each curele As Element In colCrossPole
            Dim eleUpheight, eleDownheight As Integer
            eleUpheight = 0
            eleDownheight = 0
            GetPoleAbsoluteUDHeight(m_doc, curele, eleUpheight, eleDownheight)
            If Not IsCross(lineDecoHeightUp, lineDecoHeightDown, eleUpheight, eleDownheight) Then Continue For
            Dim poleGraphy As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, curele, poleGraphy)
            If poleGraphy Is Nothing OrElse poleGraphy.CalcArea <= 0 Then Continue For
            Dim overWall As Boolean = False
            If TypeOf poleGraphy Is UnionBlock Then
                Dim poleGraphy1 = CType(poleGraphy, UnionBlock)
                Dim cnt As Integer = poleGraphy1.data.Count
                For i As Integer = 1 To cnt
                    If IsOverLineGraphy(cutObj, poleGraphy1.data(i)) Then
                        overWall = True : Exit For
                    End If
                Next

            End If

            Dim colPoleLB As New Collection
            ' The length is gathered in a local first, so a pole that ends up skipped never adds a
            ' slot.
            Dim tempPoleLen As Double = 0
            If overWall Then
                Dim flat() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, cutObj, poleGraphy, flat)
                If flat Is Nothing Then
                    Continue For
                End If
                For Each fl In flat
                    If IsOnObjPath(poleGraphy, fl) Then
                        colPoleLB.Add(fl)
                        tempPoleLen += fl.CalcLen
                    End If
                Next
            Else
                If cutObj Is Nothing Then
                    tempPoleLen = 0
                Else
                    tempPoleLen = GetPoleLen(colWallLB, wallElem, bwObj, curele, cutObj, colLineBaowen, colRoom, colPoleLB)
                End If
            End If
            ' A pole is kept only if at least one line piece was collected in colPoleLB and its
            ' length is non-zero.
            If colPoleLB.Count = 0 OrElse tempPoleLen = 0 Then Continue For
            If PoleLenght Is Nothing Then
                PoleLenght = New Double(0) {}
            Else
                ReDim Preserve PoleLenght(PoleLenght.Length)
            End If
            If PoleHeight Is Nothing Then
                ReDim PoleHeight(0)
            Else
                ReDim Preserve PoleHeight(PoleHeight.Length)
            End If

            If PoleGirderBoardHeight Is Nothing Then
                ReDim PoleGirderBoardHeight(0)
            Else
                ReDim Preserve PoleGirderBoardHeight(PoleGirderBoardHeight.Length)
            End If

            If poleGirderArea Is Nothing Then
                ReDim poleGirderArea(0)
            Else
                ReDim Preserve poleGirderArea(poleGirderArea.Length)
            End If

            ' All four arrays are grown together just above, so index Length - 1 is the same pole
            ' in each.
            PoleLenght(PoleLenght.Length - 1) = tempPoleLen
            PoleHeight(PoleHeight.Length - 1) = Math.Abs(eleUpheight - eleDownheight)

            ' This overload also passes the collected pieces and girderCondition, and lets the
            ' call add to col3DCheckId.
            PoleGirderBoardHeight(PoleGirderBoardHeight.Length - 1) = GirderHeightAddBoardPly(curele, colPoleLB, colCrossFloor, colCrossGirder, girderCondition, poleGirderArea(poleGirderArea.Length - 1), col3DCheckId)
            PoleInWall = True

        Next
    End Sub


End Class
