' Computes a length value and a text formula from members crossing the current wall-like element,
' and provides face and opening filters used by that calculation. GetGirderGSWLLenNEW walks each
' crossing collection and keeps members whose location line is parallel to the current graphic. It
' pairs their top or bottom face with every wall side face through GetGirderGswInfo or
' GetBoardGswInfo, then passes the grouped results to ReturnGirderGSWFormula. isCalcGSW is the
' shared face filter, also used by GetTWallMCDSideArea to sum opening side areas inside the
' element's solid once poles are removed; GetParalleMCD picks openings parallel to a wall.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports System.Math

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Builds formula by concatenating five segments: girders and boards together, then colCrossQL,
    ''' colCrossFL, colCrossGL and colCrossCT each framed by fixed text pieces. The numeric result
    ''' comes from the same five ReturnGirderGSWFormula calls through textItem. listCurve and
    ''' col3DCheckId are passed on unchanged to every GetGirderGswInfo and GetBoardGswInfo call, so
    ''' whatever those calls add builds up across all members and faces. colCrossCT and cutObj are
    ''' not forwarded to the helpers.
    ''' </summary>
    Private Function GetGirderGSWLLenNEW(wall As Element, colWallSideFace As List(Of Face), isCalcBotton As Boolean, isCoincide As Boolean, isContainVerticalGirder As Boolean, colCrossGirder As Collection, _
                                         colCrossBoard As Collection, _
                                         colCrossQL As Collection, _
                                         colCrossFL As Collection, _
                                         colCrossGL As Collection, _
                                         colCrossCT As Collection, _
                                         cutObj As GraphicsBlock, ByVal colCrossMCD As Collection, _
                                         colCrossPole As Collection, _
                                         colCrossTWall As Collection, _
                                         ByRef formula As String, ByRef listCurve As List(Of Curve), ByRef col3DCheckId As Collection, Optional ByVal countItem As String = "") As Double

        ' Without a wall graphic there is nothing to measure, so 0 is returned before any face
        ' work; formula keeps whatever value the caller passed in.
        Dim geometrybase As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)

        If geometrybase Is Nothing Then
            Return 0.0
        End If

        ' Girder and board results share this collection, so they appear together in the first
        ' formula segment.
        Dim colGirderGswInfo As New Collection

        '该墙顶部面和底部面
        Dim wallTopFace As Face = Nothing
        Dim wallBottomFace As Face = Nothing
        ' Either face may stay Nothing. isCalcGSW returns False for a Nothing argument, so a
        ' missing bottom face suppresses every bottom-face contribution below, and a missing top
        ' face suppresses every top-face contribution.
        CalcGeometry3D.GetWallTopFace(wall, wallTopFace, wallBottomFace)


        ' Also returns before formula is assigned, so an empty side-face list leaves the caller's
        ' formula string untouched.
        If colWallSideFace Is Nothing OrElse colWallSideFace.Count = 0 Then
            Return 0.0R
        End If

        '求墙或板的实体
        Dim wallSolid As Solid = CalcGeometry3D.GetSolid(wall, ViewDetailLevel.Medium)

        '求梁木工
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then

            ' Ordinary girders are the only group that must pass both a parallel test and a real
            ' solid overlap with the wall before faces are paired.
            For Each girder As Element In colCrossGirder

                Dim beam As GraphicsBlock = GriderClass.GetGirderLine(girder)

                If beam Is Nothing Then Continue For
                ' Girders whose line is not parallel to the current graphic are skipped, so
                ' perpendicular beams that only butt into the wall never contribute.
                If Not LayerObjectClass.IsParallelObj(Me.CurGraphy, beam) Then Continue For

                '求梁的相关面
                Dim girderBottomFace As Face = CalcGeometry3D.GetBottomFace(girder, True)
                Dim girderTopFace As Face = CalcGeometry3D.GetTopFace(girder, True)

                '求梁的实体
                Dim beamSolid As Solid = CalcGeometry3D.GetSolid(girder, ViewDetailLevel.Medium)
                '求两个实体的交集,如果相交,表示是交叉构件
                Dim girderlen As Solid = Intersect.GetIntersectSolid(wallSolid, beamSolid)
                ' An overlap with volume below PRECISION counts as touching rather than crossing,
                ' and the girder is skipped.
                If girderlen Is Nothing OrElse girderlen.Volume < PRECISION Then Continue For
                Dim girderHeight As Integer = 0
                Dim FaceHeight As Integer = 0
                GetGriderHeight(PubModule.m_doc, girder, FaceHeight, girderHeight, PubModule.m_app)
                '求构件的工作面
                Dim geobjg As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)
                If geobjg Is Nothing Then Continue For

                For Each item As Face In colWallSideFace

                    ' The bottom face is used unless it lies in the same plane as the wall bottom
                    ' face. For example, a beam sitting on the wall base is rejected by isCalcGSW.
                    If girderBottomFace IsNot Nothing AndAlso isCalcGSW(girderBottomFace, wallBottomFace) Then
                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderBottomFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        ' Results with realLen of 1 or less are dropped as noise, and the same
                        ' threshold applies to every group below.
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colGirderGswInfo.Add(girderGswInfo)
                        End If
                    End If

                    ' The top face is tested against the wall top first. When isCalcBotton is
                    ' False, it must also not lie on the wall bottom plane, otherwise this side
                    ' face is skipped for the top.
                    If girderTopFace IsNot Nothing AndAlso isCalcGSW(girderTopFace, wallTopFace) Then
                        If Not isCalcBotton Then
                            If Not isCalcGSW(girderTopFace, wallBottomFace) Then
                                Continue For
                            End If
                        End If

                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderTopFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colGirderGswInfo.Add(girderGswInfo)
                        End If
                    End If
                Next
            Next
        End If

        '求板木工
        If colCrossBoard IsNot Nothing AndAlso colCrossBoard.Count <> 0 AndAlso countItem = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(36038) Then
            ' This block runs only when countItem equals one fixed string from the lookup table,
            ' so boards contribute for that single item kind. Only each board's bottom face is
            ' considered.
            For Each Board As Element In colCrossBoard
                '软件设计中 板上面的洞口只能在板坑的下表面上

                Dim _topZ As Double = 0, _bottomZ As Double = 0

                MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, Board, _bottomZ, _topZ)

                ' Boards whose absolute top lies above Me.downHeight are ignored. Only boards at
                ' or below that level reach the face pairing.
                If _topZ > Me.downHeight Then Continue For


                Dim _bottomFace As Face = Nothing

                ' Floors are host objects and take their bottom face from the host-object helper;
                ' other board elements use the generic bottom-face helper.
                If TypeOf (Board) Is Floor Then
                    _bottomFace = CalcGeometry3D.GetHostObjectBottomFace(Board)
                    Dim _topFace As Face = CalcGeometry3D.GetHostObjectTopFace(Board)

                Else
                    _bottomFace = CalcGeometry3D.GetBottomFace(Board, True)
                    Dim _topFace As Face = CalcGeometry3D.GetTopFace(Board, True)

                End If
                For Each item As Face In colWallSideFace

                    ' Each side face is paired with the board bottom face only if that face is not
                    ' coplanar with the wall bottom face.
                    If _bottomFace IsNot Nothing AndAlso isCalcGSW(_bottomFace, wallBottomFace) Then
                        Dim boardGswInfo As GirderBoardGswInfo = GetBoardGswInfo(item, _bottomFace, Board, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If boardGswInfo IsNot Nothing AndAlso boardGswInfo.realLen > 1 Then
                            colGirderGswInfo.Add(boardGswInfo)
                        End If
                    End If
                Next
            Next
        End If

        ' colCrossQL results get their own collection so they form a separate formula segment.
        Dim colQLGswInfo As New Collection()
        '求圈梁木工
        If colCrossQL IsNot Nothing AndAlso colCrossQL.Count <> 0 Then

            ' Unlike the ordinary girder loop, this loop and the three after it check for a
            ' parallel line and an area graphic but not for a solid overlap with the wall.
            For Each girder As Element In colCrossQL

                Dim beam As GraphicsBlock = GriderClass.GetGirderLine(girder)

                If beam Is Nothing Then Continue For
                If Not LayerObjectClass.IsParallelObj(Me.CurGraphy, beam) Then Continue For

                '求梁的相关面
                Dim girderBottomFace As Face = CalcGeometry3D.GetBottomFace(girder, True)
                Dim girderTopFace As Face = CalcGeometry3D.GetTopFace(girder, True)


                Dim girderHeight As Integer = 0
                Dim FaceHeight As Integer = 0
                GetGriderHeight(PubModule.m_doc, girder, FaceHeight, girderHeight, PubModule.m_app)
                '求构件的工作面
                Dim geobjg As GraphicsBlock = Nothing
                ' Members without an area graphic are skipped, even though the faces were already
                ' found.
                MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, girder, geobjg)
                If geobjg Is Nothing Then Continue For

                For Each item As Face In colWallSideFace

                    If girderBottomFace IsNot Nothing AndAlso isCalcGSW(girderBottomFace, wallBottomFace) Then
                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderBottomFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colQLGswInfo.Add(girderGswInfo)
                        End If
                    End If

                    If girderTopFace IsNot Nothing AndAlso isCalcGSW(girderTopFace, wallTopFace) Then
                        If Not isCalcBotton Then
                            If Not isCalcGSW(girderTopFace, wallBottomFace) Then
                                Continue For
                            End If
                        End If

                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderTopFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colQLGswInfo.Add(girderGswInfo)
                        End If
                    End If
                Next
            Next
        End If
        ' colCrossFL is handled exactly like colCrossQL, with results kept in a separate segment.
        Dim colFLGswInfo As New Collection()
        '求反梁木工
        If colCrossFL IsNot Nothing AndAlso colCrossFL.Count <> 0 Then

            For Each girder As Element In colCrossFL

                Dim beam As GraphicsBlock = GriderClass.GetGirderLine(girder)

                If beam Is Nothing Then Continue For
                If Not LayerObjectClass.IsParallelObj(Me.CurGraphy, beam) Then Continue For

                '求梁的相关面
                Dim girderBottomFace As Face = CalcGeometry3D.GetBottomFace(girder, True)
                Dim girderTopFace As Face = CalcGeometry3D.GetTopFace(girder, True)


                Dim girderHeight As Integer = 0
                Dim FaceHeight As Integer = 0
                GetGriderHeight(PubModule.m_doc, girder, FaceHeight, girderHeight, PubModule.m_app)
                '求构件的工作面
                Dim geobjg As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, girder, geobjg)
                If geobjg Is Nothing Then Continue For

                For Each item As Face In colWallSideFace

                    If girderBottomFace IsNot Nothing AndAlso isCalcGSW(girderBottomFace, wallBottomFace) Then
                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderBottomFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colFLGswInfo.Add(girderGswInfo)
                        End If
                    End If

                    If girderTopFace IsNot Nothing AndAlso isCalcGSW(girderTopFace, wallTopFace) Then
                        If Not isCalcBotton Then
                            If Not isCalcGSW(girderTopFace, wallBottomFace) Then
                                Continue For
                            End If
                        End If

                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderTopFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colFLGswInfo.Add(girderGswInfo)
                        End If
                    End If
                Next
            Next
        End If

        ' colCrossGL follows the same face rules as the two previous groups.
        Dim colGLGswInfo As New Collection()
        '求过梁木工
        If colCrossGL IsNot Nothing AndAlso colCrossGL.Count <> 0 Then

            For Each girder As Element In colCrossGL

                Dim beam As GraphicsBlock = GriderClass.GetGirderLine(girder)

                If beam Is Nothing Then Continue For
                If Not LayerObjectClass.IsParallelObj(Me.CurGraphy, beam) Then Continue For

                '求梁的相关面
                Dim girderBottomFace As Face = CalcGeometry3D.GetBottomFace(girder, True)
                Dim girderTopFace As Face = CalcGeometry3D.GetTopFace(girder, True)


                Dim girderHeight As Integer = 0
                Dim FaceHeight As Integer = 0
                GetGriderHeight(PubModule.m_doc, girder, FaceHeight, girderHeight, PubModule.m_app)
                '求构件的工作面
                Dim geobjg As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, girder, geobjg)
                If geobjg Is Nothing Then Continue For

                For Each item As Face In colWallSideFace

                    If girderBottomFace IsNot Nothing AndAlso isCalcGSW(girderBottomFace, wallBottomFace) Then
                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderBottomFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colGLGswInfo.Add(girderGswInfo)
                        End If
                    End If

                    If girderTopFace IsNot Nothing AndAlso isCalcGSW(girderTopFace, wallTopFace) Then
                        If Not isCalcBotton Then
                            If Not isCalcGSW(girderTopFace, wallBottomFace) Then
                                Continue For
                            End If
                        End If

                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderTopFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colGLGswInfo.Add(girderGswInfo)
                        End If
                    End If
                Next
            Next
        End If
        ' colCrossCT is the last group; it is also paired through GetGirderGswInfo rather than a
        ' dedicated helper.
        Dim colCTGswInfo As New Collection()
        '求腰线木工
        If colCrossCT IsNot Nothing AndAlso colCrossCT.Count <> 0 Then

            For Each girder As Element In colCrossCT

                Dim beam As GraphicsBlock = GriderClass.GetGirderLine(girder)

                If beam Is Nothing Then Continue For
                If Not LayerObjectClass.IsParallelObj(Me.CurGraphy, beam) Then Continue For

                '求梁的相关面
                Dim girderBottomFace As Face = CalcGeometry3D.GetBottomFace(girder, True)
                Dim girderTopFace As Face = CalcGeometry3D.GetTopFace(girder, True)


                Dim girderHeight As Integer = 0
                Dim FaceHeight As Integer = 0
                GetGriderHeight(PubModule.m_doc, girder, FaceHeight, girderHeight, PubModule.m_app)
                '求构件的工作面
                Dim geobjg As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, girder, geobjg)
                If geobjg Is Nothing Then Continue For

                For Each item As Face In colWallSideFace

                    If girderBottomFace IsNot Nothing AndAlso isCalcGSW(girderBottomFace, wallBottomFace) Then
                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderBottomFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colCTGswInfo.Add(girderGswInfo)
                        End If
                    End If

                    If girderTopFace IsNot Nothing AndAlso isCalcGSW(girderTopFace, wallTopFace) Then
                        If Not isCalcBotton Then
                            If Not isCalcGSW(girderTopFace, wallBottomFace) Then
                                Continue For
                            End If
                        End If

                        Dim girderGswInfo As GirderBoardGswInfo = GetGirderGswInfo(item, girderTopFace, girder, isCoincide, isContainVerticalGirder, colCrossPole, colCrossTWall, colCrossGirder, colCrossBoard, colCrossMCD, listCurve, col3DCheckId)
                        If girderGswInfo IsNot Nothing AndAlso girderGswInfo.realLen > 1 Then
                            colCTGswInfo.Add(girderGswInfo)
                        End If
                    End If
                Next
            Next
        End If

        ' textItem starts at zero and is handed to each of the five formula calls in turn, so the
        ' returned value is whatever those calls leave in it after the last one.
        Dim textItem As Double = 0
        formula = ReturnGirderGSWFormula(colGirderGswInfo, textItem, listCurve)
        ' Each extra group is framed by fixed text pieces, so an empty group still adds its
        ' framing text to formula.
        formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(36838) & ReturnGirderGSWFormula(colQLGswInfo, textItem, listCurve) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(36854) & ReturnGirderGSWFormula(colFLGswInfo, textItem, listCurve) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(36870) & ReturnGirderGSWFormula(colGLGswInfo, textItem, listCurve) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(36886) & ReturnGirderGSWFormula(colCTGswInfo, textItem, listCurve) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
        ' Returns the accumulated value rather than a sum computed here.
        Return textItem
    End Function

    ''' <summary>
    ''' Returns False only when both faces are planar, their normals are parallel or opposite within
    ''' PRECISION, and the planes are closer than 5. In every other case it returns True, including
    ''' non-planar faces or faces at an angle. It also returns False when either argument is
    ''' Nothing, so callers treat a missing reference face as "do not count".
    ''' </summary>
    Private Function isCalcGSW(wallface As Face, face As Face) As Boolean
        'DESCRIPTION: CV-2018-1687
        If wallface Is Nothing OrElse face Is Nothing Then
            Return False
        End If


        ' Normals are sampled at the parameter midpoint; for planar faces this equals the single
        ' face normal.
        Dim normalface As XYZ = face.ComputeNormal(New UV(0.5, 0.5)) '梁面法线

        Dim normalwall As XYZ = wallface.ComputeNormal(New UV(0.5, 0.5)) '墙面法线

        ' AngleTo gives a value between 0 and PI, so testing against 0 and PI covers same-facing
        ' and opposite-facing faces. For example, a beam bottom facing down against a wall bottom
        ' facing up gives PI.
        Dim angle As Double = normalface.AngleTo(normalwall)

        If TypeOf (wallface) Is PlanarFace AndAlso TypeOf (face) Is PlanarFace Then
            Dim plane1 As PlanarFace = CType(wallface, PlanarFace)
            Dim plane2 As PlanarFace = CType(face, PlanarFace)

            ' Both conditions must hold. Parallel faces 10 apart pass as True, and faces tilted by
            ' any angle beyond PRECISION pass whatever their distance.
            If (Abs(angle) < PRECISION OrElse Abs(angle - PI) < PRECISION) AndAlso CalcGeometry3D.CalcFaceToFaceDistance(plane2, plane1) < 5 Then
                Return False
            End If
        End If

        '根据面向量计算
        Return True

    End Function

    ''' <summary>
    ''' Sums side-face areas of openings from colCrossMCD inside the current element. Pole solids
    ''' from Me.colPole are removed first, and faces lying on the element's top or bottom plane are
    ''' excluded. It returns 0 when the inputs are empty, or when the element is not a Wall and
    ''' WallNurmal is Nothing.
    ''' </summary>
    Public Function GetTWallMCDSideArea(solid As Solid, colCrossMCD As Collection) As Double

        ' A missing solid or an empty opening set short-circuits to zero before any face lookup.
        If solid Is Nothing OrElse colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return 0.0
        Dim area As Double = 0.0

        Dim wallTopFace As Face = Nothing
        Dim wallBottomFace As Face = Nothing
        ' These faces come from Me.curEle rather than from the solid argument. If either is not
        ' found, isCalcGSW rejects every face below and the result is 0.
        CalcGeometry3D.GetWallTopFace(Me.curEle, wallTopFace, wallBottomFace)

        For Each pole As Element In Me.colPole

            Dim poleSolidArr As Solid() = CalcGeometry3D.GetSolids(pole, False, ViewDetailLevel.Fine)
            If poleSolidArr Is Nothing OrElse poleSolidArr.Length = 0 Then Continue For

            Dim solidPole As Solid = Intersect.GetUnionSolid(poleSolidArr)
            ' The parameter is reassigned locally after each pole is subtracted, so later
            ' intersections use the solid with all poles cut away; the caller's reference is not
            ' replaced.
            solid = Intersect.GetDifferenceSolidNotTry(solid, solidPole)
        Next

        '墙的面法线定义
        If TypeOf (Me.curEle) Is Wall Then

            ' For a Wall, each opening supplies its own axis normal, and areas are measured
            ' against the opening's overlap with the pole-free solid.
            For Each mcd As Element In colCrossMCD

                Dim normal As XYZ = Nothing
                Dim mcdSolid As Solid = GetMCDSolid(mcd, normal)
                If mcdSolid Is Nothing Then Continue For

                ' Openings that do not overlap the remaining solid contribute nothing.
                Dim solidResult As Solid = Intersect.GetIntersectSolid(solid, mcdSolid)
                If solidResult Is Nothing OrElse solidResult.Volume = 0.0 Then Continue For

                '求开洞单元的实体跟墙的实体的交集
                Dim _solidResult As Solid = solidResult

                For Each face As Face In mcdSolid.Faces

                    Dim _normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                    ' Faces whose normal is parallel to the opening axis are skipped, leaving only
                    ' the side faces. For example, a normal of (1,0,0) against an axis of (-1,0,0)
                    ' gives a zero cross product and is skipped, while (0,1,0) gives length 1 and
                    ' is kept.
                    If _normal.CrossProduct(normal).GetLength() < ComponentLib.GeometryMath.Precision2 Then Continue For

                    ' Side faces coplanar with the element's top or bottom face are left out, so
                    ' only faces not lying on those planes are added.
                    If Not isCalcGSW(face, wallTopFace) Then
                        Continue For
                    End If


                    If Not isCalcGSW(face, wallBottomFace) Then
                        Continue For
                    End If


                    ' The area is measured against the overlap solid rather than the whole element
                    ' solid.
                    area += GetNeedSubArea(face, _solidResult, True)

                Next
            Next
        ElseIf WallNurmal IsNot Nothing Then

            '墙的面法线定义
            For Each mcd As Element In colCrossMCD

                ' When the element is not a Wall, WallNurmal replaces the per-opening axis. The
                ' opening solid is not intersected first, so area is measured against the whole
                ' pole-free solid.
                Dim normal As XYZ = Nothing
                Dim mcdSolid As Solid = GetMCDSolid(mcd, normal)

                '求洞口的轴向向量
                If mcdSolid Is Nothing Then Continue For
                For Each face As Face In mcdSolid.Faces

                    '出现面与墙长方向垂直的情况
                    Dim _normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
                    ' This applies the same parallel-normal skip as the Wall branch, using
                    ' WallNurmal as the reference direction.
                    If _normal.CrossProduct(WallNurmal).GetLength < ComponentLib.GeometryMath.Precision2 Then Continue For

                    If Not isCalcGSW(face, wallTopFace) Then
                        Continue For
                    End If


                    If Not isCalcGSW(face, wallBottomFace) Then
                        Continue For
                    End If

                    ' Faces of openings that do not reach the solid still get passed here; any
                    ' exclusion then depends on GetNeedSubArea.
                    area += GetNeedSubArea(face, solid, True)

                Next
            Next
        End If


        ' The total is the sum over every accepted face of every opening.
        Return area
    End Function

    ''' <summary>
    ''' Returns the members of mcds whose location graphic is parallel to the wall's line graphic.
    ''' It returns Nothing when mcds is Nothing or empty, and otherwise a new collection that may be
    ''' empty.
    ''' </summary>
    Public Function GetParalleMCD(mcds As Collection, wall As Element) As Collection
        Dim geObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, wall)

        Dim resultCol As Collection = Nothing
        ' The wall graphic above is already computed when this check returns Nothing, so callers
        ' must handle both Nothing and an empty collection.
        If mcds Is Nothing OrElse mcds.Count = 0 Then
            Return Nothing
        End If
        resultCol = New Collection()
        For Each item As Element In mcds

            Dim _geoObj As GraphicsBlock = Nothing

            ' The location graphic is chosen by element type: wall location for walls, hole
            ' location for openings, and door or window location for everything else.
            If TypeOf (item) Is Wall Then
                _geoObj = Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, item)
            ElseIf TypeOf (item) Is Opening Then

                _geoObj = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, item)
            Else
                _geoObj = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, item)
            End If
            If _geoObj Is Nothing Then Continue For

            ' Members without a location graphic were skipped above, so only members with a
            ' parallel location line are kept.
            If LayerObjectClass.IsParallelObj(_geoObj, geObj) Then
                resultCol.Add(item)
            End If
        Next
        ' The result keeps the input order of mcds.
        Return resultCol
    End Function

End Class
