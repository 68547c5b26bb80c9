' Computes the side area of a board element in a Revit document as the perimeter of its bottom
' outline times its thickness, then subtracts the parts of that side covered by touching girders,
' other boards, poles and walls. Candidates arrive in one collection per category. Each is kept
' only when its vertical range crosses the board's and its plan outline overlaps the board's
' bottom outline. The kept elements are matched edge by edge through GetBoardLevelLineGraphy,
' OrderLineGraphysByElevation and GetOrderObjParamWithoutRepeat, and each deducted piece is its
' length times its overlapping height. Deductions are also totalled by component class into
' labelled text, and the ids of deducted elements are collected for a 3D check.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib.CadCommon
Imports CadLib.CadCommon.Judgement
Imports CadLib.CadCommon.RegionBoundary
Imports CadLib.CadCommon.ReadAutoCad
Imports CadLib.DataSource
Imports CadLib.Element
Imports CadLib.Element.Printer
Imports ElevationLib
Imports GraphicsMathLib
Imports System.Windows.Forms
Imports btFy13pd5uf4WC4h18
Imports GraphicsBlock = CadLib.GraphicsBlock

Partial Public Class MTJJYClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns the net side area, never negative. boardSideDedArea receives the per-class deduction
    ''' text. col3DCheckId gains each deducted element id, keyed by its string form, so the caller
    ''' must pass a collection, which may already hold ids. xs is tested against 1 in the board
    ''' filter below and passed on to IsSlantedBoardSubstractGirder and GetBoardLevelLineGraphy.
    ''' </summary>
    Private Function GetBoardSideArea(board As Element, colCrossGirder As Collection, colCrossLGirder As Collection, xs As Double, colCrossFloor As Collection, colCrossKPole As Collection, colCrossQPole As Collection, colCrossTwall As Collection, _
                                      ByRef boardSideDedArea As String, ByRef formulaBoardSideArea As String, ByRef col3DCheckId As Collection) As Double
        Dim dArea As Double
        Dim lothergraphy As GraphicsBlock
        ' Without a bottom outline there is no perimeter, so the side area is zero.
        lothergraphy = GetBoardBottomAreaObj(board)
        If lothergraphy Is Nothing Then
            Return 0
        End If
        ' Splits the outline into edge lines; each edge contributes its own length and its own
        ' deductions below.
        Dim col As Collection = TransAreaobjToLineObj(lothergraphy)
        If col Is Nothing OrElse col.Count = 0 Then
            Return 0
        End If
        ' The thickness turns each edge length into a gross side strip. The top and bottom heights
        ' bound the vertical range that every touching element must cross.
        Dim dPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, board)
        Dim udHeight, dnHeight As Double
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, board, udHeight, dnHeight)

        ' Keyword sets handed to GetOrderObjParamWithoutRepeat. Each constant is also its own key,
        ' so two equal constants would make Add throw.
        Dim colXBeamKw As New Collection
        colXBeamKw.Add(CPTCalcModKw, CPTCalcModKw)
        colXBeamKw.Add(CPTCalcModGKw, CPTCalcModGKw)
        colXBeamKw.Add(CPTCalcConZhuKw, CPTCalcConZhuKw)
        colXBeamKw.Add(CPTCalcConPingKw, CPTCalcConPingKw)

        Dim colFGOtherKw As New Collection
        colFGOtherKw.Add(CPTCalcDunQiangKw, CPTCalcDunQiangKw)
        colFGOtherKw.Add(CPTCalcQiangZhuKw, CPTCalcQiangZhuKw)
        colFGOtherKw.Add(CPTCalcQiangPingKw, CPTCalcQiangPingKw)
        colFGOtherKw.Add(CPTCalcJiaoSongKw, CPTCalcJiaoSongKw)

        ' The same colDed instance goes to every GetOrderObjParamWithoutRepeat call, so whatever
        ' it records is shared across all edges and elevation groups of this board.
        Dim colDed As New Collection
        dArea = 0

        boardSideDedArea = 0


        ' Per-class totals used only for the text in boardSideDedArea. Every piece is subtracted
        ' from the result even when its class matches none of them.
        Dim dConcreteBeamArea, dAddCBeamArea, dBlockArea, dCWallArea, dFloorMArea, dTWallArea As Double

        dConcreteBeamArea = 0
        dAddCBeamArea = 0
        dBlockArea = 0
        dCWallArea = 0
        dFloorMArea = 0
        dTWallArea = 0

        Dim bjudge As New Judgement

        '板与梁相交的面
        Dim colBoarGirderSide, colBoardLGirderSide, colBoardFloorSide, colBoardKPoleSide, colBoardQPoleSide, colBoardTwallSide As Collection
        ' Elements that pass both the height test and the plan-overlap test; only these reach
        ' GetBoardLevelLineGraphy.
        colBoarGirderSide = New Collection
        colBoardLGirderSide = New Collection
        colBoardFloorSide = New Collection
        colBoardKPoleSide = New Collection
        colBoardQPoleSide = New Collection
        colBoardTwallSide = New Collection

        ' A girder is kept when its height range crosses the board's,
        ' IsSlantedBoardSubstractGirder accepts it, and its plan strip overlaps the board's bottom
        ' outline.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each item As Element In colCrossGirder
                Dim udHeight1 As Integer = 0
                Dim dnHeight1 As Integer = 0
                Dim lGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                If Not lGraphy Is Nothing Then
                    Dim angle As Double
                    angle = GriderClass.GetGirderXS(lGraphy, item)
                    ' A GetGirderXS result within 0.0001 of 1 takes the stored absolute heights;
                    ' any other value derives them from the bounding box.
                    If Math.Abs(angle - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, item, dnHeight1, udHeight1)
                    Else
                        ' Revit bounding boxes are in feet; 304.8 turns them into millimetres, and
                        ' the box midpoint serves as the girder's centre elevation.
                        Dim bd As BoundingBoxXYZ = item.BoundingBox(m_doc.GetElement(item.OwnerViewId))
                        Dim maxZ As Double = bd.Max.Z * 304.8
                        Dim minZ As Double = bd.Min.Z * 304.8
                        Dim elevation As Double = (maxZ + minZ) / 2
                        Dim dHeight As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, item, dHeight, 0, m_app)

                        ' These variables are Integer, so the range is rounded to whole
                        ' millimetres.
                        udHeight1 = elevation + dHeight / 2
                        dnHeight1 = elevation - dHeight / 2

                        ' Shifts the range so its top equals the board's top. Example: board top
                        ' 3000, centre 2800 and height 600 give 3100/2500; the shift of -100 makes
                        ' it 3000/2400.
                        Dim dSlantedHeight As Double = udHeight - udHeight1
                        udHeight1 = udHeight1 + dSlantedHeight
                        dnHeight1 = dnHeight1 + dSlantedHeight
                    End If
                    ' Height filter only; the overlap height from the last argument is not used
                    ' here.
                    If BaseGraphy.IsCross(udHeight, dnHeight, udHeight1, dnHeight1, 0) Then
                        ' Girders rejected by IsSlantedBoardSubstractGirder are skipped even when
                        ' their heights cross.
                        If Not IsSlantedBoardSubstractGirder(board, xs, item) Then
                            Continue For
                        End If
                        Dim xsHeight, dLen As Integer
                        xsHeight = 0
                        dLen = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, item, dLen, xsHeight, m_app)
                        ' Builds the girder's plan area by offsetting its line by half of the
                        ' fourth value from GetGriderHeight. The girder is kept only where this
                        ' area overlaps the board outline.
                        Dim lgaph As GraphicsBlock = GetAreaObj(lGraphy, xsHeight / 2)
                        If Not lgaph Is Nothing Then
                            If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                                colBoarGirderSide.Add(item)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Same tests as for the girders above, filling the second girder list.
        If Not colCrossLGirder Is Nothing AndAlso colCrossLGirder.Count > 0 Then
            For Each item As Element In colCrossLGirder
                Dim udHeight1 As Integer = 0
                Dim dnHeight1 As Integer = 0
                Dim lGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                If Not lGraphy Is Nothing Then
                    Dim angle As Double
                    angle = GriderClass.GetGirderXS(lGraphy, item)
                    If Math.Abs(angle - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, item, dnHeight1, udHeight1)
                    Else
                        Dim bd As BoundingBoxXYZ = item.BoundingBox(m_doc.GetElement(item.OwnerViewId))
                        Dim maxZ As Double = bd.Max.Z * 304.8
                        Dim minZ As Double = bd.Min.Z * 304.8
                        Dim elevation As Double = (maxZ + minZ) / 2
                        Dim dHeight As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, item, dHeight, 0, m_app)

                        udHeight1 = elevation + dHeight / 2
                        dnHeight1 = elevation - dHeight / 2
                        Dim dSlantedHeight As Double = udHeight - udHeight1
                        udHeight1 = udHeight1 + dSlantedHeight
                        dnHeight1 = dnHeight1 + dSlantedHeight
                    End If
                    If BaseGraphy.IsCross(udHeight, dnHeight, udHeight1, dnHeight1, 0) Then
                        If Not IsSlantedBoardSubstractGirder(board, xs, item) Then
                            Continue For
                        End If
                        Dim xsHeight, dLen As Integer
                        xsHeight = 0
                        dLen = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, item, dLen, xsHeight, m_app)
                        Dim lgaph As GraphicsBlock = GetAreaObj(lGraphy, xsHeight / 2)
                        If Not lgaph Is Nothing Then
                            If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                                colBoardLGirderSide.Add(item)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each item As Element In colCrossFloor
                Dim ang As Double
                ang = 1
                ' Family instances are given the value 1 without calling GetBoardXS.
                If Not TypeOf (item) Is FamilyInstance Then
                    ang = BoardClass.GetBoardXS(m_doc, m_app, item, False)
                End If
                ' When xs differs from 1, boards whose value is 1 are skipped, so only boards with
                ' another value are tested; when xs is 1, every board is tested.
                If Math.Abs(xs - 1) > 0.0001 Then
                    If Math.Abs(ang - 1) < 0.0001 Then
                        Continue For
                    End If
                End If
                Dim BoardUDHeight, BoardDNHeight As Integer
                BoardUDHeight = 0
                BoardDNHeight = 0
                ' A value of 1 uses stored absolute heights; otherwise the range comes from the
                ' bounding box.
                If Math.Abs(ang - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, item, BoardUDHeight, BoardDNHeight)
                Else
                    Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, item)
                    Dim bd As BoundingBoxXYZ = item.BoundingBox(m_doc.GetElement(item.OwnerViewId))
                    Dim maxZ As Double = bd.Max.Z * 304.8
                    Dim minZ As Double = bd.Min.Z * 304.8
                    ' Without a thickness, the whole box height is used.
                    If boardPly = 0 Then
                        BoardUDHeight = maxZ
                        BoardDNHeight = minZ
                    Else
                        ' With a thickness, the range is centred on the box mid-height. Example: a
                        ' box from 2900 to 3300 with thickness 200 gives 3000 to 3200.
                        BoardUDHeight = (maxZ + minZ + boardPly) / 2
                        BoardDNHeight = (maxZ + minZ - boardPly) / 2
                    End If
                End If

                ' The other board counts only if its bottom outline overlaps this board's outline.
                If BaseGraphy.IsCross(udHeight, dnHeight, BoardUDHeight, BoardDNHeight, 0) Then
                    Dim lgaph As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(item)
                    If Not lgaph Is Nothing Then
                        If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                            colBoardFloorSide.Add(item)
                        End If
                    End If
                End If
            Next
        End If
        ' Poles are filtered only by height crossing and by overlap of their area outline.
        If Not colCrossKPole Is Nothing AndAlso colCrossKPole.Count > 0 Then
            For Each item As Element In colCrossKPole
                Dim BoardUDHeight, BoardDNHeight As Double
                BoardUDHeight = 0
                BoardDNHeight = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, item, BoardUDHeight, BoardDNHeight)
                If BaseGraphy.IsCross(udHeight, dnHeight, BoardUDHeight, BoardDNHeight, 0) Then
                    Dim lgaph As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, item, lgaph)
                    If Not lgaph Is Nothing Then
                        If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                            colBoardKPoleSide.Add(item)
                        End If
                    End If
                End If
            Next
        End If
        ' Same filter for the second pole list.
        If Not colCrossQPole Is Nothing AndAlso colCrossQPole.Count > 0 Then
            For Each item As Element In colCrossQPole
                Dim BoardUDHeight, BoardDNHeight As Double
                BoardUDHeight = 0
                BoardDNHeight = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, item, BoardUDHeight, BoardDNHeight)
                If BaseGraphy.IsCross(udHeight, dnHeight, BoardUDHeight, BoardDNHeight, 0) Then
                    Dim lgaph As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, item, lgaph)
                    If Not lgaph Is Nothing Then
                        If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                            colBoardQPoleSide.Add(item)
                        End If
                    End If
                End If
            Next
        End If
        '板与墙相交的面
        If Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each item As Element In colCrossTwall
                Dim BoardUDHeight, BoardDNHeight As Double
                BoardUDHeight = 0
                BoardDNHeight = 0

                ' Heights are read from the wall's own document rather than m_doc.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(item.Document, item, BoardUDHeight, BoardDNHeight)

                If BaseGraphy.IsCross(udHeight, dnHeight, BoardUDHeight, BoardDNHeight, 0) Then
                    Dim lgaph As GraphicsBlock = BaseGraphy.GetWallGraphy(item)
                    If Not lgaph Is Nothing Then
                        If OverlayClass.IsOverGraphy(lothergraphy, lgaph) Then
                            colBoardTwallSide.Add(item)
                        End If
                    End If
                End If

            Next
        End If
        ' Each edge adds its gross strip, then loses the pieces of kept elements that lie along
        ' it.
        For Each line As GraphicsBlock In col
            If Not line Is Nothing Then
                ' Example: a 6000 edge on a 120 thick board adds 720000, which becomes 0.72 after
                ' the two divisions by 1000.
                dArea = dArea + line.CalcLen * dPly
                Dim lLevelcol As Collection
                ' Picks the parts of the kept elements that lie along this edge as LevelLineGraphy
                ' items. An edge with none keeps its full strip.
                lLevelcol = GetBoardLevelLineGraphy(board, line, colBoarGirderSide, colBoardLGirderSide, xs, colBoardFloorSide, colBoardKPoleSide, colBoardQPoleSide, colBoardTwallSide)
                If lLevelcol Is Nothing OrElse lLevelcol.Count = 0 Then
                    Continue For
                End If
                Dim colOrderlevelcol As Collection
                ' Groups the items by elevation; each group is processed separately.
                colOrderlevelcol = OrderLineGraphysByElevation(lLevelcol)
                If colOrderlevelcol Is Nothing Then
                    Continue For
                End If
                For Each lSubLevelcol As Collection In colOrderlevelcol
                    If lSubLevelcol.Count = 0 Then
                        Continue For
                    End If
                    ' Flattens the group into a stride-4 list of line, top height, bottom height
                    ' and element id; colDedPara is read back in the same layout.
                    Dim lSubLevelcol3 As New Collection
                    For Each ItemSubLevelcol As LevelLineGraphy In lSubLevelcol
                        lSubLevelcol3.Add(ItemSubLevelcol.lineGraphy)
                        lSubLevelcol3.Add(ItemSubLevelcol.upheight)
                        lSubLevelcol3.Add(ItemSubLevelcol.downheight)
                        lSubLevelcol3.Add(ItemSubLevelcol.elem.Id.IntegerValue)
                    Next
                    Dim colDedPara As Collection = Nothing
                    ' Fills colDedPara with the pieces to deduct for this edge and group. A null
                    ' or empty result leaves the strip untouched.
                    GetOrderObjParamWithoutRepeat(line, colXBeamKw, colFGOtherKw, colDed, lSubLevelcol3, colDedPara)
                    If colDedPara Is Nothing OrElse colDedPara.Count <= 0 Then
                        Continue For
                    End If
                    Dim sKSql As String
                    ' Walks colDedPara four entries at a time: i is the piece's line, i+1 and i+2
                    ' its top and bottom heights, and i+3 its element id.
                    For i As Integer = 1 To colDedPara.Count Step 4
                        ' An id of 0 has no element to classify, so the piece is skipped.
                        If colDedPara.Item(i + 3) = 0 Then
                            Continue For
                        End If
                        If colDedPara.Item(i) Is Nothing Then
                            Continue For
                        End If
                        ' The class name of the source element decides which labelled total
                        ' receives the piece.
                        sKSql = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CType(colDedPara.Item(i + 3), Integer))), m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        Dim dCrsHeight As Integer = 0
                        ' dCrsHeight, filled by IsCross, is the height shared by the board and the
                        ' piece; only that overlap is deducted, not the piece's full height.
                        If IsCross(udHeight, dnHeight, colDedPara.Item(i + 1), colDedPara.Item(i + 2), dCrsHeight) Then
                            ' Example: a 4000 long piece overlapping by 100 in height removes
                            ' 400000 from the result.
                            dArea = dArea - CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ' At most one total takes each piece, in this order of tests.
                            If sKSql = CPTCalcModKw Then
                                dConcreteBeamArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ElseIf sKSql = CPTCalcModGKw Then
                                dAddCBeamArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ElseIf sKSql = CPTCalcModAircluber Then
                                dBlockArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ElseIf sKSql = CPTCalcJiaoSongKw Then
                                dCWallArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ElseIf bjudge.IsTWall(sKSql) Then
                                dTWallArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            ElseIf sKSql = CPTCalcSurfaceKw Then
                                dFloorMArea += CType(colDedPara.Item(i), GraphicsBlock).CalcLen * dCrsHeight
                            End If
                            ' Collection.Add throws on a duplicate key, so ids already listed,
                            ' including those from earlier calls with the same collection, are
                            ' skipped.
                            If Not col3DCheckId.Contains(colDedPara.Item(i + 3).ToString) Then
                                col3DCheckId.Add(colDedPara.Item(i + 3), colDedPara.Item(i + 3).ToString)
                            End If
                        End If
                    Next
                Next

            End If
        Next
        ' If the deductions exceed the gross sum, the result is clamped to zero.
        If dArea < 0 Then
            dArea = 0
        End If

        ' Labelled text of the six totals in the order dConcreteBeamArea, dAddCBeamArea,
        ' dTWallArea, dBlockArea, dCWallArea, dFloorMArea. Each is divided by 1000 twice, turning
        ' square millimetres into square metres, and passed through CTDbl.
        boardSideDedArea = kgbOBx7BanbFa22Hp9.ol99ukmDA(10114) & CTDbl(dConcreteBeamArea / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(10128) & CTDbl(dAddCBeamArea / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(dTWallArea / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(dBlockArea / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7846) & CTDbl(dCWallArea / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(dFloorMArea / 1000 / 1000)

        ' The returned value is not divided, unlike the totals in the text.
        Return dArea
    End Function
End Class
