' Measures how much of an element's faces is in contact with neighbouring elements, split into
' eleven categories, and sorts the neighbours into category collections. GetAllMTJJYInterElems
' scans the elements found in a box intersection with the given element and files each one into
' the class's collections by its component class name. MTJJYInterElem carries per-category
' collections into GetIntersectModule. That method intersects the element's union solid with each
' category and sums per-face contact area into an MTJJYModuleInfo. Planar faces are flattened into
' area graphics and credited through GetModuleOverObj by a priority number per category; other
' faces use intersection-solid areas, and all interference findings are reported together at the
' end.
Imports Autodesk.Revit.DB
Imports CptLib
Imports CadLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Partial Public Class MTJJYClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Filled by GetAllMTJJYInterElems as subsets of colGirder: each of colCGirder, colKGirder and
    ''' colDGirder takes one girder class name, and every element added to one of them is also added
    ''' to colGirder.
    ''' </summary>
    Private colCGirder As Collection '梁集合
    Private colKGirder As Collection '梁集合
    Private colDGirder As Collection '梁集合
    ''' <summary>
    ''' Holds slab edges that pass both property checks in GetAllMTJJYInterElems, the second being
    ''' that their stored id equals the scanned element's id.
    ''' </summary>
    Private colSlabEdge2 As Collection



    ''' <summary>
    ''' Per-category collections of neighbouring elements plus a hole solid; GetIntersectModule
    ''' intersects the element's union solid with the collections for MTJ, DLJC, ZD, JCL, KPole,
    ''' QPole, TWall, Girder, LGirder, Jsj and Board.
    ''' </summary>
    Private Class MTJJYInterElem

        Public colInterKPole As Collection


        Public colInterGirder As Collection

        Public colInterTWall As Collection

        Public colInterJsj As Collection
        Public colInterBoard As Collection

        Public colInterMTJ As Collection
        Public colInterDLJC As Collection
        Public colInterJCL As Collection
        Public colInterZD As Collection
        Public colInterLGirder As Collection
        Public colInterFloor As Collection
        Public colInterQPole As Collection
        Public holeSolid As Solid

    End Class

    ''' <summary>
    ''' Contact area per category, one Double each. GetIntersectModule adds face areas scaled by
    ''' 1/1,000,000 into these fields, so each one is a running sum that starts at 0.
    ''' </summary>
    Private Class MTJJYModuleInfo

        Public interKPoleModule As Double

        Public interQPoleModule As Double
        Public interZDModule As Double

        Public interGirderModule As Double

        Public interLGirderModule As Double
        Public interTWallModule As Double

        Public interJSJModule As Double
        Public interBoardModule As Double
        Public interHoleModule As Double

        Public interMTJModule As Double
        Public interDLJCModule As Double
        Public interJCLModule As Double

        ''' <summary>
        ''' Adds two results field by field into a new instance and leaves both operands unchanged;
        ''' for example, interGirderModule 1.2 plus 0.8 gives 2.0, and every other field is summed
        ''' the same way.
        ''' </summary>
        Public Shared Operator +(ByVal x As MTJJYModuleInfo, ByVal y As MTJJYModuleInfo) As MTJJYModuleInfo
            Return New MTJJYModuleInfo() With {
                    .interMTJModule = x.interMTJModule + y.interMTJModule,
                    .interDLJCModule = x.interDLJCModule + y.interDLJCModule,
                    .interJCLModule = x.interJCLModule + y.interJCLModule,
                    .interKPoleModule = x.interKPoleModule + y.interKPoleModule,
                    .interQPoleModule = x.interQPoleModule + y.interQPoleModule,
                    .interZDModule = x.interZDModule + y.interZDModule,
                    .interGirderModule = x.interGirderModule + y.interGirderModule,
                    .interLGirderModule = x.interLGirderModule + y.interLGirderModule,
                    .interTWallModule = x.interTWallModule + y.interTWallModule,
                    .interJSJModule = x.interJSJModule + y.interJSJModule,
                    .interBoardModule = x.interBoardModule + y.interBoardModule,
                    .interHoleModule = x.interHoleModule + y.interHoleModule}
        End Operator

    End Class

    ''' <summary>
    ''' Volume counterpart of MTJJYModuleInfo, with one Double per category, all starting at 0.
    ''' </summary>
    Private Class MTJJYVolInfo


        Public interKPoleVol As Double
        Public interQPoleVol As Double
        Public interGirderVol As Double

        Public interLGirderVol As Double
        Public interTWallVol As Double
        Public interJSJVol As Double
        Public interBoardVol As Double
        Public interHoleVol As Double


        Public interZDVol As Double
        Public interMTJVol As Double
        Public interDLJCVol As Double
        Public interJCLVol As Double

    End Class

    ''' <summary>
    ''' Pairs a line graphic and an area graphic from CadLib with a ply value.
    ''' </summary>
    Private Class WallLineAndArea

        Public lineObj As CadLib.GraphicsBlock
        Public AreaObj As CadLib.GraphicsBlock
        Public ply As Double

    End Class

    ''' <summary>
    ''' Returns the contact area between elem and each neighbour category in boardInterElem,
    ''' counting only the faces in colFace. Ids of neighbours credited with area are added to
    ''' col3DCheckId, and CalcItem labels the error report.
    ''' </summary>
    Private Function GetIntersectModule(ByVal elem As Element, ByVal colFace As List(Of Face), ByVal boardInterElem As MTJJYInterElem, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As MTJJYModuleInfo
        Dim retInfo As New MTJJYModuleInfo
        Dim colCheckInter As New Collection
        Dim bw As New BasicClass
        Dim unionSolid As Solid

        ' Uses the fine-detail solids of elem merged into one, so every category below is tested
        ' against the same single solid.
        unionSolid = GetUnionSolid(GetSolids(elem, False, ViewDetailLevel.Fine))
        Dim interSolidMTJ As List(Of SolidInfo) = Nothing
        Dim bjsolidMTJ As New List(Of SolidInfo)
        Dim ybSolidMTJ As New List(Of SolidInfo)

        ' Each category call hands GetInterAndDiffSolid the union solid, the category collection
        ' and two fresh lists to fill; the bj and yb lists later go to GetAreaGraphyParam for
        ' planar faces. All calls share colCheckInter, so its findings are reported together at
        ' the end.
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterMTJ, bjsolidMTJ, ybSolidMTJ, colCheckInter, False)
        '所有交集

        Dim interSolidJCL As List(Of SolidInfo) = Nothing
        Dim bjsolidJCL As New List(Of SolidInfo)
        Dim ybSolidJCL As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterJCL, bjsolidJCL, ybSolidJCL, colCheckInter, False)

        Dim interSolidDLJC As List(Of SolidInfo) = Nothing
        Dim bjsolidDLJC As New List(Of SolidInfo)
        Dim ybSolidDLJC As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterDLJC, bjsolidDLJC, ybSolidDLJC, colCheckInter, False)
        Dim interSolidKPole As List(Of SolidInfo) = Nothing
        Dim bjsolidKPole As New List(Of SolidInfo)
        Dim ybSolidKPole As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterKPole, bjsolidKPole, ybSolidKPole, colCheckInter, False)
        Dim interSolidQPole As List(Of SolidInfo) = Nothing
        Dim bjsolidQPole As New List(Of SolidInfo)
        Dim ybSolidQPole As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterQPole, bjsolidQPole, ybSolidQPole, colCheckInter, False)

        Dim interSolidTWall As List(Of SolidInfo) = Nothing
        Dim bjsolidTWall As New List(Of SolidInfo)
        Dim ybSolidTWall As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterTWall, bjsolidTWall, ybSolidTWall, colCheckInter, False)

        Dim interSolidGirder As List(Of SolidInfo) = Nothing
        Dim bjsolidGirder As New List(Of SolidInfo)
        Dim ybSolidGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterGirder, bjsolidGirder, ybSolidGirder, colCheckInter, False)

        Dim interSolidLGirder As List(Of SolidInfo) = Nothing
        Dim bjsolidLGirder As New List(Of SolidInfo)
        Dim ybSolidLGirder As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterLGirder, bjsolidLGirder, ybSolidLGirder, colCheckInter, False)

        Dim interSolidZD As List(Of SolidInfo) = Nothing
        Dim bjsolidZD As New List(Of SolidInfo)
        Dim ybSolidZD As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterZD, bjsolidZD, ybSolidZD, colCheckInter, False)

        Dim interSolidJSJ As List(Of SolidInfo) = Nothing
        Dim bjsolidJSJ As New List(Of SolidInfo)
        Dim ybSolidJSJ As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterJsj, bjsolidJSJ, ybSolidJSJ, colCheckInter, False)
        Dim interSolidBoard As List(Of SolidInfo) = Nothing
        Dim bjsolidBoard As New List(Of SolidInfo)
        Dim ybSolidBoard As New List(Of SolidInfo)
        GetInterAndDiffSolid(unionSolid, boardInterElem.colInterBoard, bjsolidBoard, ybSolidBoard, colCheckInter, False)

        ' Stays True until the first non-planar face, so the eleven GetInterSolid calls run at
        ' most once per call of this method, and only if such a face exists.
        Dim bCompositeFace As Boolean = True
        Dim lineX As Line = Nothing, lineY As Line = Nothing
        Dim originPt As XYZ = Nothing, xVector As XYZ = Nothing
        ' axisInfo is one object reused across faces; each planar face whose GetRelativeCoordinate
        ' succeeds overwrites all of its fields before they are used.
        Dim yVector As XYZ = Nothing, yRef As Double = 0, xRef As Double = 0, xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
        Dim axisInfo As New MTJClass.AxisInformation()
        For Each face As Face In colFace
            If TypeOf face Is PlanarFace Then
                Dim bRectFace As Boolean = False
                ' A face counts as horizontal when its normal at the parameter midpoint has a Z
                ' value within PRECISION of +1 or -1. Horizontal faces are converted without the
                ' local axes, and all other faces go through axisInfo.
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    bRectFace = True
                End If
                ''先获取变换矩阵，将线坐标转换为xy
                If GetRelativeCoordinate(face, lineX, lineY, originPt, xVector, yVector, xyzRef) = True Then

                    axisInfo.axisX = lineX
                    axisInfo.axisY = lineY
                    axisInfo.originPt = originPt
                    axisInfo.vectorX = xVector
                    axisInfo.vectorY = yVector
                    axisInfo.yRef = yRef
                    axisInfo.xRef = xRef
                    axisInfo.xyzRef = xyzRef
                    Dim graphys() As GraphicsWithHole = Nothing
                    If bRectFace = True Then
                        TransformFaceToAreaGraphy(face, graphys)
                    Else
                        TransformFaceToAreaGraphy(face, axisInfo, graphys)
                    End If
                    If Not graphys Is Nothing Then
                        For Each grap As GraphicsWithHole In graphys
                            ' list starts as Nothing, and the same variable goes to all eleven
                            ' calls, each passing its category number from 1 to 11. The same
                            ' numbers come back as priority in the Select Case below.
                            Dim list As List(Of BasicOverObjClass1) = Nothing
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidMTJ, bjsolidMTJ, axisInfo, 1, list)

                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidDLJC, bjsolidDLJC, axisInfo, 2, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidZD, bjsolidZD, axisInfo, 3, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidJCL, bjsolidJCL, axisInfo, 4, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidKPole, bjsolidKPole, axisInfo, 5, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidQPole, bjsolidQPole, axisInfo, 6, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidTWall, bjsolidTWall, axisInfo, 7, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidGirder, bjsolidGirder, axisInfo, 8, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidLGirder, bjsolidLGirder, axisInfo, 9, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidJSJ, bjsolidJSJ, axisInfo, 10, list)
                            GetAreaGraphyParam(grap, face, bRectFace, ybSolidBoard, bjsolidBoard, axisInfo, 11, list)
                            If Not list Is Nothing AndAlso list.Count <> 0 Then
                                ''获取优先级
                                Dim basicInfo As New BasicOverObjClass1
                                ' The face piece itself enters with priority 0, below every
                                ' category number, and GetModuleOverObj returns the pieces to
                                ' credit.
                                basicInfo.priority = 0
                                basicInfo.obj = grap
                                Dim retList As List(Of BasicOverObjClass) = Nothing
                                GetModuleOverObj(basicInfo, list, retList)

                                If Not retList Is Nothing AndAlso retList.Count <> 0 Then
                                    For Each obj As BasicOverObjClass In retList
                                        ' Area is scaled by 1/1,000,000, so a piece whose CalcArea
                                        ' is 2,500,000 adds 2.5. Priority 4 goes to
                                        ' interJCLModule, and a priority outside 1 to 11 adds
                                        ' nothing.
                                        Dim area As Double = obj.obj.CalcArea() / 1000 / 1000
                                        Select Case obj.priority
                                            Case 1
                                                retInfo.interMTJModule += area
                                            Case 2
                                                retInfo.interDLJCModule += area
                                            Case 3
                                                retInfo.interZDModule += area
                                            Case 4
                                                retInfo.interJCLModule += area
                                            Case 5
                                                retInfo.interKPoleModule += area
                                            Case 6
                                                retInfo.interQPoleModule += area

                                            Case 7
                                                retInfo.interTWallModule += area
                                            Case 8
                                                retInfo.interGirderModule += area
                                            Case 9
                                                retInfo.interLGirderModule += area
                                            Case 10
                                                retInfo.interJSJModule += area
                                            Case 11
                                                retInfo.interBoardModule += area
                                        End Select

                                        ' Collection.Add raises an error on a duplicate key, so
                                        ' the id string is checked first; a neighbour touching
                                        ' several faces is recorded once.
                                        If col3DCheckId.Contains(obj.id.ToString) = False Then
                                            col3DCheckId.Add(obj.id, obj.id.ToString)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If

                End If


            Else

                '以下获取面积
                If bCompositeFace = True Then
                    ' Intersection solids are computed only here, on the first non-planar face,
                    ' and reused for every later non-planar face.
                    interSolidMTJ = GetInterSolid(boardInterElem.colInterMTJ, unionSolid, colCheckInter, False)
                    interSolidDLJC = GetInterSolid(boardInterElem.colInterDLJC, unionSolid, colCheckInter, False)
                    interSolidZD = GetInterSolid(boardInterElem.colInterZD, unionSolid, colCheckInter, False)
                    interSolidJCL = GetInterSolid(boardInterElem.colInterJCL, unionSolid, colCheckInter, False)
                    interSolidKPole = GetInterSolid(boardInterElem.colInterKPole, unionSolid, colCheckInter, False)
                    interSolidQPole = GetInterSolid(boardInterElem.colInterQPole, unionSolid, colCheckInter, False)
                    interSolidTWall = GetInterSolid(boardInterElem.colInterTWall, unionSolid, colCheckInter, False)
                    interSolidLGirder = GetInterSolid(boardInterElem.colInterLGirder, unionSolid, colCheckInter, False)
                    interSolidGirder = GetInterSolid(boardInterElem.colInterGirder, unionSolid, colCheckInter, False)
                    interSolidJSJ = GetInterSolid(boardInterElem.colInterJsj, unionSolid, colCheckInter, False)
                    interSolidBoard = GetInterSolid(boardInterElem.colInterBoard, unionSolid, colCheckInter, False)

                    bCompositeFace = False
                End If
                ' Each category's intersection solids are reduced to an area on this face by
                ' GetNeedSubArea and added straight to the matching field, without the priority
                ' step used for planar faces.
                retInfo.interMTJModule += GetNeedSubArea(face, interSolidMTJ, True)
                retInfo.interDLJCModule += GetNeedSubArea(face, interSolidDLJC, True)
                retInfo.interZDModule += GetNeedSubArea(face, interSolidZD, True)
                retInfo.interJCLModule += GetNeedSubArea(face, interSolidJCL, True)
                retInfo.interKPoleModule += GetNeedSubArea(face, interSolidKPole, True)
                retInfo.interQPoleModule += GetNeedSubArea(face, interSolidQPole, True)
                retInfo.interTWallModule += GetNeedSubArea(face, interSolidTWall, True)
                retInfo.interJSJModule += GetNeedSubArea(face, interSolidJSJ, True)
                retInfo.interGirderModule += GetNeedSubArea(face, interSolidGirder, True)
                retInfo.interLGirderModule += GetNeedSubArea(face, interSolidLGirder, True)
                retInfo.interBoardModule += GetNeedSubArea(face, interSolidBoard, True)
            End If
        Next

        ' Reports everything gathered in colCheckInter by the intersection calls above, under
        ' CalcItem.
        AddErrorInfo(curEle, colCheckInter, CalcItem)

        Return retInfo
        End Function

    ''' <summary>
    ''' Appends up to two CheckContent entries to calcResult.col3DCheckAddContent, side faces first
    ''' and hole side faces second, each under a fixed name; the face lists themselves are stored in
    ''' the entries.
    ''' </summary>
    Private Sub GetSideFaceCheckContent(ByVal isAddSide As Boolean, ByVal isAddHoleSide As Boolean,
                             ByRef listSideFace As List(Of Face), ByRef listHoleSideFace As List(Of Face),
                               ByRef calcResult As CptLib.CalcResult)

        If isAddHoleSide = True OrElse isAddSide = True Then

            If isAddSide = True Then
                ' The collection is created on first need, so calcResult may arrive with it unset;
                ' when both flags are false, nothing changes.
                If calcResult.col3DCheckAddContent Is Nothing Then
                    calcResult.col3DCheckAddContent = New Collection
                End If
                Dim CheckContent As New CptLib.CheckContent

                CheckContent.name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10148)
                CheckContent.obj = listSideFace
                calcResult.col3DCheckAddContent.Add(CheckContent)
            End If

            If isAddHoleSide = True Then
                If calcResult.col3DCheckAddContent Is Nothing Then
                    calcResult.col3DCheckAddContent = New Collection
                End If
                Dim CheckContent As New CptLib.CheckContent

                CheckContent.name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10160)
                CheckContent.obj = listHoleSideFace
                calcResult.col3DCheckAddContent.Add(CheckContent)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Sorts every element found in the box intersection with mtjjy into the class's category
    ''' collections. It only appends and never clears, so repeated calls add to the earlier
    ''' contents.
    ''' </summary>
    Private Sub GetAllMTJJYInterElems(ByVal doc As Document, ByVal mtjjy As Element)
        Dim list = GetAllIntersectElemInBox(doc, mtjjy, False, False, False)
        If Not list Is Nothing Then
            For Each elem In list
                ' The element itself appears in the box result, so it is skipped by comparing
                ' integer ids.
                If elem.Id.IntegerValue = mtjjy.Id.IntegerValue Then
                    Continue For
                End If
                Dim className As String
                If TypeOf (elem) Is SlabEdge Then
                    Dim mark_MTJJY As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                    ' Slab edges whose property is missing, or matches neither of the two accepted
                    ' values, are dropped entirely, including from the class-name sorting below.
                    If mark_MTJJY Is Nothing OrElse (mark_MTJJY <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7970) AndAlso mark_MTJJY <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7986)) Then
                        Continue For
                    End If
                    colSlabEdge1.Add(elem)
                    Dim tmp As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8264))
                    ' The checks run in this order because CInt would fail on missing or empty
                    ' text. An edge whose stored id differs from mtjjy's stays in colSlabEdge1 but
                    ' skips the sorting below.
                    If tmp Is Nothing OrElse tmp.Length = 0 OrElse CInt(tmp) <> mtjjy.Id.IntegerValue Then
                        Continue For
                    End If
                    colSlabEdge2.Add(elem)
                End If

                ' Elements that are not slab edges come straight here; class names that match no
                ' case are ignored.
                className = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

                Select Case className
                    ' Several cases add to two collections, a general one and a specific one, so
                    ' colPole holds both KPole and QPole elements and colGirder holds all three
                    ' girder kinds.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850)
                        colPole.Add(elem)
                        colKPole.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860)
                        colPole.Add(elem)
                        colQPole.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796)
                        colFloor.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478)
                        colTwall.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6798)
                        colLGirder.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3206)
                        colGirder.Add(elem)
                        colKGirder.Add(elem)

                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6780)
                        colGirder.Add(elem)
                        colCGirder.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6788)
                        colGirder.Add(elem)
                        colDGirder.Add(elem)

                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2164)
                        colJSJ.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7390)
                        colMTJ.Add(elem)

                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(2142)
                        colJCL.Add(elem)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7462)
                        colZD.Add(elem)
                    ' Two class names map to colDLJC, just as two map to colTwall above.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7402), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8676)
                        colDLJC.Add(elem)

                End Select
            Next
        End If

    End Sub


End Class
