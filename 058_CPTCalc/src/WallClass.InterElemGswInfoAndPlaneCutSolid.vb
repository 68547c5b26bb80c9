' Splits the geometry of elements that touch a wall's solid into the part inside that solid and
' the part outside it, cuts element solids by planes, and turns solid faces into prioritized area
' graphics. GetInterAndDiffSolidL and GetInterAndDiffSolidMCD1 fill caller-owned SolidInfo lists
' keyed by element id. GetAreaParam takes a SolidInfo list, such as those difference lists, and
' projects the selected faces through an axis. When a boolean operation fails for one element, it
' is logged into the shared error collection and the loop goes on to the next element. The nested
' classes hold per-category element collections, volumes or modules, and lengths or heights with
' their deductions.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports MTJClass
Imports ElevationLib
Imports CPTLib
Imports CommonLib
Imports GraphicsMathLib
Imports CadLib
Imports AdWindows
Imports UIFramework

Imports ComponentLib
Imports Func

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
 

    ''' <summary>
    ''' Three graphics blocks for an overlap result: a single line, an area, and an array of side
    ''' lines.
    ''' </summary>
    Private Class WallOverClass
        Public overLine As GraphicsBlock
        Public overArea As GraphicsBlock
        Public overSideLine() As GraphicsBlock
    End Class
    ''' <summary>
    ''' Plain holder for a length, width and height plus one cross volume per category; the field
    ''' names are kept exactly as spelled, including Lenght.
    ''' </summary>
    Private Class QFGParam
        Public Lenght As Double
        Public Width As Double
        Public Height As Double
        Public CrossVol As Double
        Public PoleCrossVol As Double
        Public GriderCrossVol As Double
        Public QWallCrossVol As Double
        Public MCDCrossVol As Double
        Public QLCrossVol As Double
        Public FLCrossVol As Double
        Public GLCrossVol As Double
        Public CTCrossVol As Double
    End Class

    ''' <summary>
    ''' Height of a pole-wall segment at a point and along a curve, together with the heights taken
    ''' up by other members that are deducted from it.
    ''' </summary>
    Public Class PoleWallGswInfo
        Public boardHeight As Double   
        Public girderHeight As Double
        Public height As Double
        Public qWallHeight As Double
        Public tWallHeight As Double
        Public MCDHeight As Double

        Public pt As PointDouble
        Public curve As Curve

        ''' <summary>
        ''' Subtracts all five deductions from the gross height without clamping. For example,
        ''' height 3.0, boardHeight 0.1, girderHeight 0.5 and the others 0 give 2.4. If the
        ''' deductions add up to more than the height, the result is negative.
        ''' </summary>
        Public Function realHeight() As Double
            Return Me.height - Me.boardHeight - Me.girderHeight - Me.qWallHeight - Me.tWallHeight - Me.MCDHeight
        End Function
    End Class

    ''' <summary>
    ''' Length along a curve, with the lengths occupied by poles, boards, girders, walls and MCD
    ''' that are deducted from it.
    ''' </summary>
    Public Class GirderBoardGswInfo
        Public len As Double
        Public poleLen As Double
        Public boardLen As Double
        Public girderLen As Double
        Public wallLen As Double
        Public MCDLen As Double

        Public curve As Curve

        ''' <summary>
        ''' Net length with no clamping. For example, len 6.0, poleLen 0.4, wallLen 0.2 and the
        ''' others 0 give 5.4.
        ''' </summary>
        Public Function realLen() As Double
            Return Me.len - Me.poleLen - Me.boardLen - Me.girderLen - Me.wallLen - Me.MCDLen
        End Function
    End Class

    ''' <summary>
    ''' For each candidate element, adds the part of its solid inside curSolid to dicInterSolid and
    ''' the part outside to dicDiffSolid, both tagged with the element id. The lists are appended
    ''' to, not cleared, so callers can accumulate several calls. isDedGirderEnd is not read here.
    ''' isError only ever gets set to True, so the caller must reset it.
    ''' </summary>
    Public Sub GetInterAndDiffSolidL(curSolid As Solid,
                                     ByVal colInterElem As Collection,
                                     ByVal lineGraphy As GraphicsBlock,
                                     ByVal isDedGirderEnd As Boolean,
                                     ByVal isDedGirder As Boolean,
                                     ByRef dicInterSolid As List(Of SolidInfo),
                                     ByRef dicDiffSolid As List(Of SolidInfo),
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False)
        If colInterElem Is Nothing Then
            Exit Sub
        End If
        If colInterElem.Count = 0 Then
            Exit Sub
        End If
        For Each testElem As Element In colInterElem
            ' Curve-based elements lying parallel to the reference line are skipped unless
            ' isDedGirder is True. Elements without a location curve never take this test.
            If TypeOf (testElem.Location) Is LocationCurve Then
                If LayerObjectClass.IsParallelObj(Graphics2DLib.Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, testElem), lineGraphy) = True Then
                    If isDedGirder = False Then
                        Continue For
                    End If
                End If
            End If
            ' Elements that yield no solids at fine detail contribute nothing to either list.
            Dim testElemSolid() As Solid = CalcGeometry3D.GetSolids(testElem, False, ViewDetailLevel.Fine)
            If (testElemSolid Is Nothing) = True Then
                Continue For
            End If
            If testElemSolid.Length = 0 Then
                Continue For
            End If
            ' All of an element's solids are merged into one, so each element gives at most one
            ' intersection entry.
            Dim unionSolid = Intersect.GetUnionSolid(testElemSolid)
            Dim interSolid As Solid = Nothing
            ' If the intersection throws, interSolid stays Nothing. The code below then treats the
            ' element as non-intersecting and puts its whole union solid into the difference list.
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, unionSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
                isError = True
            End Try
            ' With no overlap, the whole element counts as outside the wall. The continue skips
            ' the difference step, which has nothing to subtract.
            If interSolid Is Nothing = False Then
                dicInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))
            Else
                dicDiffSolid.Add(New SolidInfo(testElem.Id.IntegerValue, unionSolid))
                Continue For
            End If
            Try
                ' The first attempt subtracts the wall solid itself from the element.
                Dim diffSolid = Intersect.GetDifferenceSolidNotTry(unionSolid, curSolid)
                If (diffSolid Is Nothing) = False Then
                    dicDiffSolid.Add(New SolidInfo(testElem.Id.IntegerValue, diffSolid))
                End If
            Catch ex As Exception      'children中的构件有的是空的，可能是因为有的体量模型不是实体？？？

                ' Fallback: subtracting only the overlap piece from the element should give the
                ' same outside part when subtracting the full wall solid fails. Only when this
                ' also fails is the element logged.
                Try
                    Dim diffSolid = Intersect.GetDifferenceSolidNotTry(unionSolid, interSolid)
                    If (diffSolid Is Nothing) = False Then
                        dicDiffSolid.Add(New SolidInfo(testElem.Id.IntegerValue, diffSolid))
                    End If

                Catch ex_1 As Exception
                    CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
                    isError = True
                End Try
            End Try
        Next

    End Sub




    '获取栏板石挂板图得净空图，只有golbal里的算法有MCD柱子，新的测量没有，
    '旧的dgj是global，所以需要有MCD单独计算
    Public Sub GetInterAndDiffSolidMCD1(ByVal curSolid As Solid,
                                     ByVal colInterElem As Collection,
                                    ByRef colSolid As List(Of SolidInfo),
                                     ByRef colInterSolid As List(Of SolidInfo),
                                     ByRef colDiffSolid As List(Of SolidInfo),
                                     ByRef colErrorCpt As Collection,
                                     Optional ByRef isError As Boolean = False)
        ' Same inside/outside split as GetInterAndDiffSolidL, but the element's MCD solid is used
        ' instead of its full geometry, and no parallel-line filter is applied.
        If colInterElem Is Nothing Then
            Exit Sub
        End If
        If colInterElem.Count = 0 Then
            Exit Sub
        End If
        For Each testElem As Element In colInterElem
            ' Elements for which no MCD solid is produced are skipped entirely and appear in none
            ' of the three lists.
            Dim mcdSolid = BaseGraphy.GetMCDSolid(testElem)
            If mcdSolid Is Nothing Then
                Continue For
            End If
            ' Every MCD solid found goes into colSolid before any boolean work, so colSolid holds
            ' the element even when the later intersection or difference fails.
            colSolid.Add(New SolidInfo(testElem.Id.IntegerValue, mcdSolid))
            Dim interSolid As Solid = Nothing
            Try
                interSolid = Intersect.GetIntersectSolidNotTry(curSolid, mcdSolid)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
                isError = True
            End Try
            If interSolid Is Nothing = False Then
                colInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))
            Else
                colDiffSolid.Add(New SolidInfo(testElem.Id.IntegerValue, mcdSolid))
                Continue For
            End If
            Try
                ' The overlap piece is subtracted here rather than curSolid, and there is no
                ' second attempt: a failure is logged at once.
                Dim diffSolid = Intersect.GetDifferenceSolidNotTry(mcdSolid, interSolid)
                If (diffSolid Is Nothing) = False Then
                    colDiffSolid.Add(New SolidInfo(testElem.Id.IntegerValue, diffSolid))
                End If
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
                isError = True
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Cuts each element's merged solid by two planes independently and adds both pieces to
    ''' dicInterSolid. An element can therefore appear twice under the same id, once per plane.
    ''' Failures are logged, but there is no error flag to report them.
    ''' </summary>
    Public Sub GetPlaneCutSolid(plane1 As Plane,
                                plane2 As Plane,
                                colInterElem As Collection,
                                ByRef dicInterSolid As List(Of SolidInfo),
                                ByRef colErrorCpt As Collection)
        If colInterElem Is Nothing Then
            Exit Sub
        End If
        If colInterElem.Count = 0 Then
            Exit Sub
        End If
        For Each testElem As Element In colInterElem
            Dim testElemSolid() As Solid = CalcGeometry3D.GetSolids(testElem, False, ViewDetailLevel.Fine)
            If (testElemSolid Is Nothing) = True Then
                Continue For
            End If
            If testElemSolid.Length = 0 Then
                Continue For
            End If
            Dim unionSolid = Intersect.GetUnionSolid(testElemSolid)
            Dim interSolid As Solid = Nothing
            Try
                ' Revit's CutWithHalfSpace keeps the portion of the solid on the side that the
                ' plane's normal points to. This result depends on plane1's orientation.
                interSolid = BooleanOperationsUtils.CutWithHalfSpace(unionSolid, plane1)
                dicInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))

            Catch ex As Exception
                ' A failure on plane1 does not stop the plane2 cut; the element is logged and may
                ' still get one piece.
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
            End Try

            Try
                ' The cut starts again from the uncut union solid, not from the plane1 result. The
                ' two entries are separate pieces, not a slab between the planes.
                interSolid = BooleanOperationsUtils.CutWithHalfSpace(unionSolid, plane2)
                dicInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Plane-cut counterpart of GetInterAndDiffSolidMCD1: the same two independent half-space cuts
    ''' as GetPlaneCutSolid, applied to each element's MCD solid.
    ''' </summary>
    Public Sub GetPlaneCutSolidMCD(plane1 As Plane,
                                plane2 As Plane,
                                colInterElem As Collection,
                                ByRef dicInterSolid As List(Of SolidInfo),
                                ByRef colErrorCpt As Collection)
        If colInterElem Is Nothing Then
            Exit Sub
        End If
        If colInterElem.Count = 0 Then
            Exit Sub
        End If
        For Each testElem As Element In colInterElem
            ' Elements that yield no MCD solid add no entries.
            Dim unionSolid = BaseGraphy.GetMCDSolid(testElem)
            If unionSolid Is Nothing Then
                Continue For
            End If
            Dim interSolid As Solid = Nothing
            Try
                interSolid = BooleanOperationsUtils.CutWithHalfSpace(unionSolid, plane1)
                dicInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
            End Try

            Try
                ' Like the plane-cut routine above, this cuts the original MCD solid again, so
                ' both pieces are added under the element's id.
                interSolid = BooleanOperationsUtils.CutWithHalfSpace(unionSolid, plane2)
                dicInterSolid.Add(New SolidInfo(testElem.Id.IntegerValue, interSolid))
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(testElem, colErrorCpt)
            End Try
        Next

    End Sub


    ''取面积图
    Public Sub GetAreaParam(curFace As Plane,
                            colDiffSolid As List(Of SolidInfo),
                           ByVal axisInfo As AxisInformation,
                           ByVal priority As Integer,
                            ByRef colAreaGraphysParam As List(Of BasicOverObjClass1)
                            )
        ' The list is passed ByRef, so a caller that passes Nothing gets back a newly created
        ' list.
        If colAreaGraphysParam Is Nothing Then
            colAreaGraphysParam = New List(Of BasicOverObjClass1)
        End If
        If colDiffSolid Is Nothing = False Then
            For Each diffSolid In colDiffSolid
                Dim oldSolid = diffSolid.solid
                ' Faces are chosen by GetNeedDedctionFace1 relative to the plane. Only those faces
                ' are turned into area graphics; the rest of the solid is not projected.
                Dim colFace = GetNeedDedctionFace1(curFace, oldSolid)
                For Each dedectionFace As Face In colFace
                    Dim graphyWithHoles As GraphicsWithHole() = Nothing
                    ' The face is transformed through the axis into zero or more shapes with
                    ' holes. A Nothing result adds nothing for that face.
                    CalcTransform.TransformFaceToAreaGraphy(dedectionFace, axisInfo, graphyWithHoles)
                    If graphyWithHoles Is Nothing = False Then
                        For Each item In graphyWithHoles
                            Dim graphyParam As New BasicOverObjClass1
                            graphyParam.obj = item
                            ' Every shape from one call shares the same priority. The id is the
                            ' owning solid's element id, so several entries can carry one id.
                            graphyParam.priority = priority
                            graphyParam.id = diffSolid.id
                            colAreaGraphysParam.Add(graphyParam)
                        Next
                    End If

                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Per-category element collections that a wall intersects, plus separate pole and girder info
    ''' lists; names are kept as abbreviated.
    ''' </summary>
    Private Class WallInterElem
        Public colInterXG As Collection
        Public colInterYX As Collection
        Public colInterZD As Collection
        Public colInterMTJ As Collection
        Public colInterJSJ As Collection
        Public colInterJCL As Collection
        Public colInterSBJC As Collection
        Public colInterTXJC As Collection
        Public colInterDLJC As Collection
        Public colInterZM As Collection
        Public colInterPole As Collection
        Public colInterHJD As Collection
        Public colInterWall As Collection
        Public colInterTWall As Collection
        Public colInterGirder As Collection
        Public colInterBoard As Collection
        Public colInterQFGC As Collection
        Public colInterMCD As Collection
        Public colInterQWall As Collection
        Public colInterJBQ As Collection
        Public colInterStairsLanding As Collection
        Public colInterLJY As Collection
        Public colInterBJY As Collection
        Public colInterYZZ As Collection
        Public colInterYZL As Collection
        Public colInterYZB As Collection
        Public colInterYZQ As Collection
        Public colInterYZYTB As Collection
        Public colInterYZKTB As Collection
        Public colInterYZLT As Collection
        Public listInterRFQPole As List(Of PoleInfo)
        Public listInterRFQGirder As List(Of GirderInfo)
    End Class

    ''' <summary>
    ''' One accumulated volume per intersecting category. The set matches WallInterElem only in
    ''' part, with extra fields such as interQVol and interYZNEQVol.
    ''' </summary>
    Private Class WallVolInfo
        Public interYZZVol As Double
        Public interYZLVol As Double
        Public interYZQVol As Double
        Public interYZNEQVol As Double
        Public interYZBVol As Double
        Public interYZYTBVol As Double
        Public interYZKTBVol As Double
        Public interYZLTVol As Double
        Public interXGVol As Double
        Public interYXVol As Double
        Public interZMVol As Double
        Public interZDVol As Double
        Public interMTJVol As Double
        Public interJSJVol As Double
        Public interJCLVol As Double
        Public interSBJCVol As Double
        Public interTXJCVol As Double
        Public interDLJCVol As Double
        Public interPoleVol As Double
        Public interHJDVol As Double
        Public interTWallVol As Double
        Public interGirderVol As Double
        Public interBoardVol As Double
        Public interQFGCVol As Double
        Public interMCDVol As Double
        Public interQWallVol As Double
        Public interQVol As Double
        Public interStairsLanding As Double
        Public interLJYVol As Double
        Public interBJYVol As Double
        Public InterRFQPoleVol As Double
        Public InterRFQGirderVol As Double
    End Class


    '利用差集进行获取
    Private Class TWallInterElem
        ''' <summary>
        ''' Per-category intersecting collections for this wall variant. There are three board
        ''' collections (LB, LB1, LB2) and two TWall collections, each kept separate.
        ''' </summary>
        Public colInterZD As Collection
        Public colInterMTJ As Collection
        Public colInterJSJ As Collection
        Public colInterJCL As Collection
        Public colInterSBJC As Collection
        Public colInterTXJC As Collection
        Public colInterDLJC As Collection
        Public colInterZM As Collection
        Public colInterPole As Collection
        Public colInterHJD As Collection
        Public colInterTWall1 As Collection
        Public colInterTWall2 As Collection
        Public colInterGirder As Collection
        Public colInterBoard As Collection
        Public colInterStairsLanding As Collection
        Public colInterStairs As Collection
        Public colInterYZZ As Collection
        Public colInterYZL As Collection
        Public colInterYZQ As Collection
        Public colInterYZB As Collection
        Public colInterYZYTB As Collection
        Public colInterYZKTB As Collection
        Public colInterYZNEQ As Collection
        Public colInterYZLT As Collection
        Public colInterMCD As Collection
        Public colInterYX As Collection
        Public colInterLJY As Collection
        Public colInterTYTG As Collection
        Public colInterLB As Collection
        Public colInterLB1 As Collection
        Public colInterLB2 As Collection
        Public listInterRFQPole As List(Of PoleInfo)
        Public listInterRFQGirder As List(Of GirderInfo)
    End Class

    ''' <summary>
    ''' One module value per intersecting category for this wall variant; the fields are plain
    ''' accumulators with no logic.
    ''' </summary>
    Private Class TWallModuleInfo
        Public interYZZModule As Double
        Public interYZLModule As Double
        Public interYZQModule As Double
        Public interYZNEQModule As Double
        Public interYZBModule As Double
        Public interYZYTBModule As Double
        Public interYZKTBModule As Double
        Public interYZLTModule As Double
        Public interZDModule As Double
        Public interMTJModule As Double
        Public interJSJModule As Double
        Public interJCLModule As Double
        Public interSBJCModule As Double
        Public interTXJCModule As Double
        Public interDLJCModule As Double
        ''' <summary>
        ''' Both interPoleVol and interPoleModule are declared here as separate fields.
        ''' </summary>
        Public interPoleVol As Double
        Public interZMModule As Double
        Public interPoleModule As Double
        Public interHJDModule As Double
        Public interTWallModule As Double
        Public interGirderModule As Double
        Public interBoardModule As Double
        Public interStairsLandingModule As Double
        Public interStairsModule As Double
        Public interMCDModule As Double
        Public interYXModule As Double
        Public interLJYModule As Double
        Public interTYTGModule As Double
        Public InterRFQGirderModule As Double
        Public InterRFQPoleModule As Double

        Public interLBModule As Double

    End Class

    ''' <summary>
    ''' Pairs a height value with the point it was measured at.
    ''' </summary>
    Public Structure HeightPoint
        Public height As Double
        Public pt As PointDouble
    End Structure


End Class
