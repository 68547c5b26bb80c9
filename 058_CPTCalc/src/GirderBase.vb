Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Interop
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows
Imports Forms = System.Windows.Forms

Imports System.Data.OleDb

Imports System.Data.SqlClient

Imports System


Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

Imports CADLib
Imports System.Data.SqlDB
Imports System.Data.SqlDBOperating
Imports ProjectXmlAndImge
Imports LockClass
Imports GraphicsMathLib
Imports Func

Imports RevitGeometryLib
Imports RevitLib
Imports CptLib
Imports ComponentLib
Imports ComponentProper
Imports ReportCommonLib
Imports RevitCXConversionLib
Imports CommonLib
Imports ElevationLib

''' <summary>
''' Shared helpers that place a girder's plan centre line. They bucket the elements crossing the
''' girder and decide, end by end, whether the line keeps its end point or is carried to the far
''' side of a crossing element. Most methods read m_doc and m_app rather than a document passed in.
''' </summary>
Public Class GirderBase
    ''' <summary>
    ''' Moves a girder's plan line onto its side. When the line's begin point sits on one of two
    ''' parallel side edges of the girder's area, the line is shifted by half of girderHeight.
    ''' girderObj itself is returned whenever two suitable sides cannot be found.
    ''' </summary>
    Public Shared Function ConstructGirderLocation(ByVal doc As Document, ByVal girder As Element, ByVal girderObj As GraphicsBlock) As GraphicsBlock
        ' The side edges come from GetGirderSideParallelMiddleLine, which reads the area through
        ' doc but the centre line through m_doc. The parallel test there compares one element's
        ' area with its own line only when doc and m_doc are the same model.
        Dim singleElemParams As GraphicsBlock() = GetGirderSideParallelMiddleLine(doc, girder)
        ' With fewer than two parallel sides, including none, there is nothing to offset between,
        ' so the line is returned as given.
        If singleElemParams Is Nothing OrElse singleElemParams.Length = 0 OrElse singleElemParams.Length = 1 Then
            Return girderObj
        End If
        Dim colLineParam As GraphicsBlock = Nothing
        Dim branchElemParams As GraphicsBlock = Nothing
        Dim girderHeight As Integer = 0
        Dim girderTopHeight As Integer = 0
        ' Here the third argument fills girderTopHeight and the fourth fills girderHeight; only
        ' girderHeight is used below.
        MemoryProperDataClass.GetGriderHeight(doc, girder, girderTopHeight, girderHeight, m_app)
        ' Exactly two parallel edges are taken in outline order as the two sides. For a four-sided
        ' area whose edges run 0-1, 1-2, 2-3 and 3-0, with the girder running along 0-1, the
        ' parallel edges are 0-1 and 2-3. colLineParam is then edge 0-1 and branchElemParams is
        ' edge 2-3.
        If singleElemParams.Length = 2 Then
            colLineParam = singleElemParams(0)
            branchElemParams = singleElemParams(1)
        Else
            ' With three or more parallel edges, edge 0 is fixed as the first side and its two end
            ' points are captured once. Every later edge is then measured against those two
            ' points, not against its neighbour in the array.
            colLineParam = singleElemParams(0)
            Dim curPts As PointDouble = New PointDouble
            Dim otherPts As PointDouble = New PointDouble
            colLineParam.GetBegEndPoint(curPts, otherPts)
            Dim tmpLine As GraphicsBlock
            ' Edge 0 is compared with itself first and skipped, because its ends match. The branch
            ' is the first later edge that shares no end point with edge 0. If every edge touches
            ' edge 0, branchElemParams stays Nothing and the line is returned unchanged.
            For Each tmpLine In singleElemParams
                ' New point objects are made on every pass, so each edge's ends are read into
                ' their own pair and never overwrite curPts and otherPts, which hold the ends of
                ' edge 0 for the comparison.
                Dim curPts1 As PointDouble = New PointDouble
                Dim otherPts1 As PointDouble = New PointDouble
                tmpLine.GetBegEndPoint(curPts1, otherPts1)
                ' All four end pairings must differ. An edge that shares even one end with edge 0
                ' joins it at a corner or continues it, so it is not taken as the opposite side;
                ' only a fully separate edge becomes branchElemParams.
                If ComponentMath.IsSamePoint(curPts, curPts1) = False AndAlso ComponentMath.IsSamePoint(curPts, otherPts1) = False AndAlso ComponentMath.IsSamePoint(otherPts, curPts1) = False AndAlso ComponentMath.IsSamePoint(otherPts, otherPts1) = False Then
                    branchElemParams = tmpLine
                    Exit For
                End If
            Next
        End If
        If colLineParam Is Nothing OrElse branchElemParams Is Nothing Then
            Return girderObj
        Else
            'begPoint endPoint是屋面梁中线的端点
            Dim begPoint As PointDouble = New PointDouble
            Dim endPoint As PointDouble = New PointDouble
            ' The girder line's own ends are read here. The side tests below look only at
            ' begPoint; endPoint is filled by the same call.
            girderObj.GetBegEndPoint(begPoint, endPoint)
            'begPoint1 endPoint1是墙边线的中点
            Dim begPoint1 As PointDouble = New PointDouble
            Dim endPoint1 As PointDouble = New PointDouble
            '墙的左边线
            colLineParam.GetBegEndPoint(begPoint1, endPoint1)
            '墙的右边线
            Dim begPoint2 As PointDouble = New PointDouble
            Dim endPoint2 As PointDouble = New PointDouble
            ' The point later passed to GetMoveObj always comes from the side that begPoint is not
            ' on: endPoint2 when begPoint lies on the first side line, endPoint1 when it lies on
            ' the second.
            branchElemParams.GetBegEndPoint(begPoint2, endPoint2)

            ' Only the girder line's begin point is tested, with a tolerance of 1. When it sits on
            ' the first side line, the line is moved by half the height using the second side's
            ' end point, and the other way round. Otherwise the line is returned unchanged.
            If ComponentMath.GetPtToLine(begPoint1, endPoint1, begPoint) < 1 Then
                ' girderHeight is an Integer, so the division yields a Double and CInt rounds it
                ' half to even: 301 gives 150, and 303 gives 152.
                Dim newGirderObj = LayerObjectClass.GetMoveObj(girderObj, CInt(girderHeight / 2), endPoint2)
                Return newGirderObj
            ElseIf ComponentMath.GetPtToLine(begPoint2, endPoint2, begPoint) < 1 Then
                ' Mirror of the branch above. Here begPoint lies on the second side line, so the
                ' move uses the first side's end point with the same rounded half height.
                Dim newGirderObj = LayerObjectClass.GetMoveObj(girderObj, CInt(girderHeight / 2), endPoint1)
                Return newGirderObj
            End If
            ' Reached when begPoint is 1 or more from both side lines. For example, a begin point
            ' midway between two sides 300 apart lies 150 from each, so the line comes back
            ' unmoved.
            Return girderObj
        End If
    End Function
    ''' <summary>
    ''' Returns the edges of the girder's area that IsParallelObj reports as parallel to its centre
    ''' line, in outline order. Returns Nothing when there is no area, when the area is neither a
    ''' polyline nor a union, or when no edge is parallel.
    ''' </summary>
    Public Shared Function GetGirderSideParallelMiddleLine(ByVal doc As Document, ByVal girder As Element) As GraphicsBlock()
        ' The area is expected to be written into this variable by GetComponentAreaGraphy. It
        ' starts at Nothing, and if it is still Nothing after the call the method returns Nothing,
        ' which the caller treats like "no sides found".
        Dim repair1ThicknessBranchParams As GraphicsBlock = Nothing
        Dim result() As GraphicsBlock = Nothing
        ' The centre line is read through m_doc and m_app, while the area on the next line is read
        ' through the doc argument. The two describe the same element only when doc and m_doc are
        ' the same model.
        Dim girderObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
        MemoryProperDataClass.GetComponentAreaGraphy(doc, m_app, girder, repair1ThicknessBranchParams)
        If repair1ThicknessBranchParams Is Nothing Then
            Return Nothing
        End If
        ' A polyline area is split into single edges, each tested on its own. A union area goes to
        ' the branch further down, where each stored piece is tested whole.
        If TypeOf repair1ThicknessBranchParams Is PolyLineBlock Then
            Dim areaObjPoly As PolyLineBlock = CType(repair1ThicknessBranchParams, PolyLineBlock)
            Dim i As Integer
            ' The last stored point is never read. Edges run from ps(i) to ps(i+1) up to the
            ' second-to-last point, then from ps(Length-2) back to ps(0). With five points stored,
            ' the edges are 0-1, 1-2, 2-3 and 3-0.
            For i = 0 To areaObjPoly.ps.Length - 2
                '首先把面转成线
                Dim areaObjLine As GraphicsBlock
                ' Every edge except the last runs to the next stored point. The last pass joins
                ' back to ps(0) to close the outline.
                If i < areaObjPoly.ps.Length - 2 Then
                    areaObjLine = LayerObjectClass.ConstructGraphy(areaObjPoly.ps(i), areaObjPoly.ps(i + 1))
                Else
                    areaObjLine = LayerObjectClass.ConstructGraphy(areaObjPoly.ps(i), areaObjPoly.ps(0))
                End If
                ' Each edge is compared with the girder's centre line. The edges that pass are
                ' stored in the order they appear on the outline, and that order decides which one
                ' the caller takes as the first side.
                If LayerObjectClass.IsParallelObj(areaObjLine, girderObj) Then
                    ' result stays Nothing, not an empty array, when no edge is parallel. It grows
                    ' by one slot per match and keeps edge order, which the caller relies on when
                    ' it takes result(0) and result(1).
                    If result Is Nothing Then
                        ' ReDim result(0) creates a one-slot array for the first match. ReDim
                        ' Preserve result(result.Length) adds one slot and keeps the earlier
                        ' entries, so a length of 2 becomes 3.
                        ReDim result(0)
                    Else
                        ReDim Preserve result(result.Length)
                    End If
                    ' The new match always goes into the slot just added, which is the last one.
                    result(result.Length - 1) = areaObjLine
                End If
            Next
            Return result
        ElseIf TypeOf (repair1ThicknessBranchParams) Is UnionBlock Then
            ' For a union, each member piece is tested as a whole, in the order the union stores
            ' them.
            Dim areaObjUnion As UnionBlock = CType(repair1ThicknessBranchParams, UnionBlock)
            Dim areaObj As GraphicsBlock
            ' areaObjUnion.data is walked in stored order. Nothing here splits a union piece into
            ' separate edges, so a multi-edge piece is kept or dropped whole, depending on
            ' IsParallelObj.
            For Each areaObj In areaObjUnion.data
                If LayerObjectClass.IsParallelObj(areaObj, girderObj) Then
                    If result Is Nothing Then
                        ReDim result(0)
                    Else
                        ReDim Preserve result(result.Length)
                    End If
                    result(result.Length - 1) = areaObj
                End If
            Next
            Return result
        Else
            ' Any area type other than PolyLineBlock or UnionBlock yields Nothing. The caller
            ' treats this the same as finding fewer than two sides.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the elements found in a box spanning elem's plan extent, between the elevation of
    ''' the level LevelId and the elevation of the level above it among listLevels.
    ''' </summary>
    Public Shared Function GetUpFloorGirders(ByVal doc As Document, ByVal LevelId As ElementId, ByVal elem As Element, ByVal listLevels As List(Of Element)) As List(Of Element)
        ' Both heights are held as whole millimetres. The box corners below turn them back into
        ' feet by dividing by 304.8.
        Dim elemHeight, upFloorHeight As Integer
        Dim upperLevel As Element = Nothing
        ' Only the upper level is wanted, so Nothing fills the lower-level slot. upperLevel is
        ' filled from listLevels relative to the level that LevelId names, and that level's
        ' elevation also sets the box floor.
        Elevation.GetLowerUpperLevel(doc, doc.GetElement(LevelId), listLevels, Nothing, upperLevel)
        ' Level elevations come back in Revit's internal feet and are turned into millimetres at
        ' 304.8 per foot, then divided back to feet for the box. For example, 10 ft becomes 3048
        ' mm and then 10 ft again. Assigning to an Integer rounds away any fraction of a
        ' millimetre.
        elemHeight = RevitLib.RevitVersionClass.GetElemParameter(doc.GetElement(LevelId), ChrW(21021)).AsDouble * 304.8
        ' The same parameter, named through ChrW(21021), is read from the upper level, so both Z
        ' bounds of the box come from the same kind of level value.
        upFloorHeight = RevitLib.RevitVersionClass.GetElemParameter(upperLevel, ChrW(21021)).AsDouble * 304.8
        ' The box spans the element's plan extent from this level's elevation up to the upper
        ' level's elevation. For a model element OwnerViewId is invalid, so GetElement returns
        ' Nothing and BoundingBox(Nothing) gives the model extents.
        Dim myBox As BoundingBoxXYZ = elem.BoundingBox(doc.GetElement(elem.OwnerViewId))
        Dim minPt As XYZ = New XYZ(myBox.Min.X, myBox.Min.Y, elemHeight / 304.8)
        Dim maxPt As XYZ = New XYZ(myBox.Max.X, myBox.Max.Y, upFloorHeight / 304.8)
        ' A new BoundingBoxXYZ has an identity transform, so the Min and Max set here are plain
        ' model coordinates in feet.
        Dim orgGeomeryBox As New BoundingBoxXYZ
        orgGeomeryBox.Min = minPt
        orgGeomeryBox.Max = maxPt
        ' The search result is returned as it stands. Nothing here removes elem itself or filters
        ' by category, so the caller must do any sorting.
        Return RevitLib.RevitIntersectClass.GetElementByBox(doc, orgGeomeryBox)
    End Function

    ''' <summary>
    ''' This uses the doc and app passed in, not m_doc and m_app.
    ''' </summary>
    Public Shared Function ConstructGirderLocationGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal girder As Element) As GraphicsBlock
        ' The line graphy comes from ElevationLib's MemoryProperDataClass, named in full here, and
        ' uses the doc and app arguments, unlike the methods around it.
        Dim ElemParams As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, girder)
        Return ElemParams
    End Function
    ''' <summary>
    ''' 备份函数，请勿使用
    ''' </summary>
    Public Shared Function ConstructBigGirderLocationGraphy_BackUp(ByVal girder As Element, ByVal lineGraphy As GraphicsBlock, ByRef colGirderInterParam As Collection) As GraphicsBlock
        ' colGirderInterParam is always replaced by a fresh collection of buckets before any early
        ' return, so callers get the buckets even when the line comes back unchanged.
        GetAllGirderInterElems(m_doc, girder, colGirderInterParam)
        If colGirderInterParam Is Nothing OrElse colGirderInterParam.Count = 0 Then Return lineGraphy
        ' Arc lines come back unchanged before any height or area work, so no end rule in this
        ' method is ever applied to an arc.
        If TypeOf lineGraphy Is ArcBlock Then Return lineGraphy
        ' A girder whose location is not a LocationCurve, such as a point-placed instance, also
        ' keeps its line as given.
        If Not TypeOf girder.Location Is LocationCurve Then Return lineGraphy
        ' Item with a string key finds the bucket added under that key in GetAllGirderInterElems.
        ' A key that is not in the collection throws instead of returning Nothing.
        Dim girderIntersectionGirderList As Collection = CType(colGirderInterParam.Item("colCrossQFG"), Collection)
        ' colCrossQFG holds the elements filed there by the name cases in GetAllGirderInterElems.
        ' When it is empty there is nothing to trim against, and the line comes back with the
        ' buckets already filled.
        If girderIntersectionGirderList Is Nothing OrElse girderIntersectionGirderList.Count = 0 Then Return lineGraphy
        ' 柱体表示在层底标高与本层标高之间内的梁，不论梁顶、梁底标高是否高于层底标高。它的顶点与起点或终点一致将作为主参照点
        Dim lineGraphyPt1 As New PointDouble
        Dim lineGraphyPt2 As New PointDouble
        ' These two points stay fixed for the rest of the method. Every inside test, on-outline
        ' test and distance below is measured from them, and the result is rebuilt from points
        ' derived from them.
        lineGraphy.GetBegEndPoint(lineGraphyPt1, lineGraphyPt2)
        Dim girderHeight As Integer = 0 '用以布置的梁高
        Dim girderTopBottomHeight As Integer = 0 '用于计算第三道尺寸线位置
        ' The third output slot of GetGriderHeight (girderHeight) is what every height comparison
        ' in this method is made against. Candidate values read below into begAbsoluteHeight or
        ' tmpBeginAbsoluteHeight come from that same third slot, so the comparisons are like with
        ' like. The fourth slot is the one the private ConstructGirderAreaObj halves to build
        ' areas.
        MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderTopBottomHeight, m_app)
        Dim beginAbsoluteHeight As Integer = 0
        Dim endAbsoluteHeight As Integer = 0
        ' The fourth argument fills endAbsoluteHeight and the fifth fills beginAbsoluteHeight.
        ' Every GetQFAbsoluteUDHeight call in this file uses that order, so IsCross always
        ' receives the girder's bounds and the crossing element's bounds in matching positions.
        ' Swapping the order in only one call would misalign the comparison.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, endAbsoluteHeight, beginAbsoluteHeight)
        '取得QFG区域
        Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)
        ' The girder's area, on the line above, comes from BaseGraphy.ConstructGirderAreaObj
        ' rather than the private method of the same name in this class. It is the shape every
        ' crossing element is overlaid on. colCrossPole holds the elements whose class name
        ' matched the first Select Case in GetAllGirderInterElems; those elements also sit in
        ' colGT.
        Dim colCrossPole As Collection = CType(colGirderInterParam.Item("colCrossPole"), Collection)
        ' colCrossPoleSolid stores area graphics, not elements, because the end checks below only
        ' test points against each pole's outline.
        Dim colCrossPoleSolid As New Collection
        ' Pole areas are collected only when they overlap the girder both in height and in plan
        ' and contain one of its end points strictly inside. Where the areas are used later, a
        ' point on the outline is also accepted.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            Dim crossGirder1 As Element
            For Each crossGirder1 In colCrossPole
                Dim poleBeginAbsoluteHeight As Integer = 0
                Dim poleEndAbsoluteHeight As Integer = 0
                ' Here the pole's values are passed begin then end and go into IsCross in that
                ' same order, after the girder's two bounds.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossGirder1, poleBeginAbsoluteHeight, poleEndAbsoluteHeight)
                If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, poleBeginAbsoluteHeight, poleEndAbsoluteHeight) Then
                    Dim colCrossPoleAreaObj As GraphicsBlock = Nothing
                    ' The pole's area is expected in colCrossPoleAreaObj after this call. A pole
                    ' that still has none is skipped without stopping the method.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossGirder1, colCrossPoleAreaObj)
                    If colCrossPoleAreaObj Is Nothing Then
                        Continue For
                    End If
                    ' The pole's area is passed first and the girder's area second here. The
                    ' crossing-element test further down passes the girder's area first.
                    If OverlayClass.IsOverGraphy(colCrossPoleAreaObj, girderAreaObj) = True Then
                        If LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt1) OrElse LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt2) Then
                            colCrossPoleSolid.Add(colCrossPoleAreaObj)
                        End If
                    End If
                End If
            Next
        End If

        ' colEndPointVisibleGirder collects the crossing elements at lineGraphyPt1, and
        ' colStartOrEndPreceptVisibleGirder those at lineGraphyPt2. Both keep the order of
        ' girderIntersectionGirderList. That order matters, because Item(0) and Item(1) are read
        ' below and the first accepted candidate decides each end.
        Dim colEndPointVisibleGirder As New ElementArray
        Dim colStartOrEndPreceptVisibleGirder As New ElementArray

        '找出整层梁中与屋面梁相交的非屋面梁，按照这些非屋面梁的实体的范围来确定屋面梁的范围
        Dim qfg As Element
        For Each qfg In girderIntersectionGirderList
            ' The crossing element's area is built for every listed element, before the height
            ' test decides whether it takes part at all.
            Dim qfgAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(qfg)
            Dim beginQFGAbsoluteHeight As Integer = 0
            Dim endQFGAbsoluteHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, qfg, endQFGAbsoluteHeight, beginQFGAbsoluteHeight)

            '相交关系运算
            If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, beginQFGAbsoluteHeight, endQFGAbsoluteHeight) = True Then '两个元素在高度上相交
                ' An element whose area holds both end points is filed only under the first end.
                ' One holding neither point is ignored, even though it crosses the girder.
                If OverlayClass.IsOverGraphy(girderAreaObj, qfgAreaObj) = True Then '平面上与屋面梁相交
                    Dim qfgLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, qfg)
                    ' For filing, an end point inside the element's area or on its outline both
                    ' count. This is looser than the strictly-inside test used when collecting
                    ' poles above.
                    If LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt1) = True Then
                        colEndPointVisibleGirder.Append(qfg)
                    ElseIf LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt2) = True Then
                        colStartOrEndPreceptVisibleGirder.Append(qfg)
                    End If
                End If
            End If
        Next
        'begNewPoint, endNewPoint 延伸后的第一个点，第二个点
        Dim begNewPoint As New PointDouble
        ' Both new points start unset. The searches below use IsPtDblNothing to tell whether a
        ' rule has already fixed an end.
        Dim endNewPoint As New PointDouble
        ' When no crossing element was filed under the first end, the Else branch keeps
        ' lineGraphyPt1 without looking at poles or candidates.
        If colEndPointVisibleGirder.Size > 0 Then
            ' A pole solid that contains or touches this end keeps the end at its original point.
            ' The per-element search below is then skipped, because begNewPoint is no longer
            ' unset.
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt1) = True Then
                        begNewPoint = lineGraphyPt1
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                Dim elemGirder As Element
                ' Candidates are tried in list order and the loop stops at the first one that sets
                ' a point. Reordering the list can therefore change which element decides this
                ' end.
                For Each elemGirder In colEndPointVisibleGirder
                    ' Only non-parallel family instances other than this girder can move the end.
                    ' In this method they must also have a third-slot value below girderHeight.
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        ' Parallel crossing elements are passed over here, before any height is
                        ' read or any area is built.
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            ' begAbsoluteHeight takes the third slot and elemEndAbsoluteHeight the
                            ' fourth. The third slot is compared with girderHeight at once; both
                            ' slots feed the ranking further down.
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)
                            ' The comparison is strict. With girderHeight 500, a crossing element
                            ' whose third slot is 499 goes on, and one at 500 stops here.
                            If begAbsoluteHeight < girderHeight Then
                                ' The candidate's own area is built from half its fourth slot. It
                                ' is used both for the end-point tests and for the far-side
                                ' distance below.
                                Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)
                                ' AndAlso binds tighter than OrElse, so this condition reads as
                                ' IsVisible OrElse (IsOnObjPath AndAlso IsLineOverAreaGraphy). An
                                ' end point strictly inside the crossing element's area passes on
                                ' its own. An end point lying only on the outline also needs the
                                ' girder line to run over that area. Every branch written this way
                                ' in this file groups the same way, so adding parentheses would
                                ' change which elements are accepted.
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    ' A lone element at this end must have the girder line over
                                    ' its area; an end point that only touches its outline is not
                                    ' enough.
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        ' Continue For moves to the next candidate with
                                        ' begNewPoint still unset, so a later element in the list
                                        ' can still set this end.
                                        Continue For
                                    End If
                                    ' With exactly two elements at this end, the element tested is
                                    ' Item(0) when it is neither this girder nor the current
                                    ' candidate, and Item(1) otherwise. If that element shares the
                                    ' end point and is at least as high
                                    ' (IsThreeGirderSameEndPoint), the end keeps its original
                                    ' point and the search stops.
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        ' Both entries are read because the list holds exactly
                                        ' two. Which one gets the pairing test depends on whether
                                        ' Item(0) is the current candidate.
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            ' The pairing test is made at lineGraphyPt1, the same
                                            ' end at which the candidate's area was matched.
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                ' This jumps past the pairing check only; the
                                                ' candidate still goes through the ranking checks
                                                ' below. VB labels are scoped to their method, so
                                                ' the same label names in the other methods do not
                                                ' clash.
                                                GoTo OtherPlanDirectRule1_Label
                                            Else
                                                ' The other element shares this end and is at least
                                                ' as high, so the end stays where it is and no
                                                ' distance is worked out.
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            ' Here Item(0) is the candidate itself, so Item(1) is
                                            ' the element paired with it. A False result falls
                                            ' through to the ranking checks without any jump.
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
' Both the GoTo above and the fall-through from the Else branch arrive here with begNewPoint still
' unset, so the ranking checks always run next.
OtherPlanDirectRule1_Label:
                                    End If

                                    ' With two or more elements at this end, the candidate is
                                    ' skipped as soon as any element in the list, itself included,
                                    ' has a third-slot value at or above girderHeight.
                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        ' The candidate has already passed the below-girderHeight
                                        ' test, so only another element in the list can clear this
                                        ' flag.
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        ' The candidate must not rank below any other non-parallel
                                        ' element in the same list. The third GetGriderHeight slot
                                        ' is compared first, and the fourth slot breaks a tie. For
                                        ' example, a candidate at (400, 250) loses to another at
                                        ' (400, 300) and is skipped, but beats one at (350, 500).
                                        ' On a full tie the candidate is kept, so the first such
                                        ' element in list order sets the point.
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                ' Elements parallel to the girder line are left out
                                                ' of the ranking, so a tall parallel element cannot
                                                ' outrank the candidate. Such an element can still
                                                ' block the candidate through the height flag above,
                                                ' which checks every entry.
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' A candidate outranked by a non-parallel element in the
                                        ' same list is dropped, and the loop tries the next one,
                                        ' with begNewPoint still unset.
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    ' The angle on the line above takes lineGraphyPt1 first and
                                    ' lineGraphyPt2 second, and GetExtendPt later moves
                                    ' lineGraphyPt1 at that angle. TransAreaobjToLineObj gives the
                                    ' candidate area's outline as separate pieces, so each side
                                    ' can be tested against the girder's area and the candidate's
                                    ' line.
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    ' Each outline edge of the crossing element that is not over
                                    ' the girder's area and is parallel to the crossing element's
                                    ' line overwrites maxDis with its distance from the end point.
                                    ' So the edge met last in collection order decides. When no
                                    ' edge matches, maxDis stays 0.
                                    For Each typicalEntity In areaObj1
                                        ' Sides lying over the girder's area are skipped. For a
                                        ' crossing element 300 wide whose near side lies over the
                                        ' girder's area, only the far side passes. With the end
                                        ' point on the near side, maxDis becomes 300.
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' maxDis is passed to GetExtendPt even when it is 0, so the
                                    ' end is always worked out by GetExtendPt rather than copied
                                    ' from lineGraphyPt1 in this branch.
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    ' In this branch too, a lone candidate must have the girder
                                    ' line over its area. An end that only touches the outline is
                                    ' not enough to go on.
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    ' The pairing check here is made at lineGraphyPt2, since that
                                    ' is the end point this branch matched.
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                ' The jump goes to OtherPlanDirectRule2_Label, the
                                                ' label for this branch, so the ranking block that
                                                ' follows still runs for the candidate.
                                                GoTo OtherPlanDirectRule2_Label
                                            Else
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
OtherPlanDirectRule2_Label:
                                    End If

                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    ' The angle on the line above takes the points in reverse
                                    ' order, and GetExtendPt moves lineGraphyPt2 rather than
                                    ' lineGraphyPt1. The outline pieces here come from the same
                                    ' candidate area as before.
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
' Every accepted candidate jumps here, so only the first candidate that completes the checks sets
' the point. If none did, the end stays at lineGraphyPt1.
OtherPlanDirectRuleOver_Label:
            ' Reached by every jump and also when the loop ends. If no candidate set a point, the
            ' first end stays where it was.
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                begNewPoint = lineGraphyPt1
            End If
        Else
            ' No crossing element was filed under the first end, so that end keeps its original
            ' point.
            begNewPoint = lineGraphyPt1
        End If

        ' The second end follows the same rules as the first, with lineGraphyPt2,
        ' colStartOrEndPreceptVisibleGirder and endNewPoint.
        If colStartOrEndPreceptVisibleGirder.Size > 0 Then
            ' Pole areas are now checked against lineGraphyPt2. A pole that holds or touches it
            ' fixes endNewPoint and skips the candidate search for this end.
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt2) = True Then
                        endNewPoint = lineGraphyPt2
                        Exit For
                    End If
                Next
            End If
            ' The search below runs only when no pole fixed the second end.
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                Dim elemGirder As Element
                ' The loop walks colStartOrEndPreceptVisibleGirder in list order, and the first
                ' accepted candidate decides the second end.
                For Each elemGirder In colStartOrEndPreceptVisibleGirder
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            ' Heights use the same slot positions as at the first end: the third
                            ' slot goes into begAbsoluteHeight and the fourth into
                            ' elemEndAbsoluteHeight.
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)
                            ' Same strict rule as at the first end: a crossing element at or above
                            ' girderHeight in its third slot cannot move the second end in this
                            ' overload.
                            If begAbsoluteHeight < girderHeight Then
                                Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)
                                ' As at the first end, this first branch tests lineGraphyPt1, even
                                ' though this list holds elements filed under lineGraphyPt2. An
                                ' element passes here only if lineGraphyPt1 also lies in or on its
                                ' area, and the result is written to endNewPoint.
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            ' Same pairing rule as at the first end, applied to
                                            ' this list's two entries and tested at lineGraphyPt1.
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                GoTo OtherPlanDirectRule3_Label
                                            Else
                                                endNewPoint = lineGraphyPt1
                                                ' Jumping to OtherPlanDirectRule3Over_Label ends the
                                                ' second end's search, with endNewPoint set to
                                                ' lineGraphyPt1.
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                endNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule3_Label:
                                    End If

                                    ' This ranking block matches the first end's, now run over
                                    ' colStartOrEndPreceptVisibleGirder.
                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' A candidate outranked in this list is dropped, and the
                                        ' loop goes on to the next entry.
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' In this branch endNewPoint is derived from lineGraphyPt1, so
                                    ' the second end is placed relative to the first end point
                                    ' when that point lies in the candidate's area.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            ' At lineGraphyPt2, a True pairing result keeps the
                                            ' second end at its own original point.
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                GoTo OtherPlanDirectRule4_Label
                                            Else
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule4_Label:
                                    End If

                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    ' The angle on the line above takes lineGraphyPt2 first, and
                                    ' lineGraphyPt2 is the point moved below. The outline pieces
                                    ' come from the candidate's area, as before.
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    ' The second end's new point is lineGraphyPt2 moved by the
                                    ' far-side distance. maxDis stays 0 when no outline side
                                    ' qualified.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
' If endNewPoint is still unset after the search, no candidate applied, so the second end keeps
' lineGraphyPt2.
OtherPlanDirectRule3Over_Label:
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                endNewPoint = lineGraphyPt2
            End If
        Else
            ' No crossing element was filed at the second end, so it keeps its original point.
            endNewPoint = lineGraphyPt2
        End If

        ' Both points are set on every path by this point, so the result always runs from the
        ' first end to the second in the input line's order.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(begNewPoint, endNewPoint)
    End Function
    ''' <summary>
    ''' Returns the distance from extendPt to the side edge of maxWidthGirder's area that is
    ''' parallel to its line and not over curAreaGraphy. Returns 0 when no edge matches, and the
    ''' last matching edge wins when several do. For example, with maxWidth 300 the area edges lie
    ''' 150 either side of the line. If extendPt lies on the near edge and that edge is the one over
    ''' curAreaGraphy, the far edge is 300 away and 300 is returned.
    ''' </summary>
    Public Shared Function GetGirderExtendLength(ByVal maxWidthGirder As Element, ByVal maxWidth As Double, ByVal curAreaGraphy As GraphicsBlock, ByVal extendPt As PointDouble) As Double
        '求屋面梁的延伸长度
        Dim extendLength As Double = 0
        ' The wider element's centre line is read from m_doc. Its area is rebuilt here from
        ' maxWidth rather than taken from the caller, so the width given decides where the sides
        ' lie.
        Dim lineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, maxWidthGirder)
        ' maxWidth / 2 is a Double division, so a width of 301 gives an offset of 150.5 on each
        ' side, with no rounding.
        Dim areaOfBigGirder As GraphicsBlock = BaseGraphy.GetAreaObj(lineObj, maxWidth / 2)
        Dim sideParallelLineObjs_Big As Collection = BaseGraphy.TransAreaobjToLineObj(areaOfBigGirder)
        Dim tmpGraphy As GraphicsBlock
        For Each tmpGraphy In sideParallelLineObjs_Big
            ' Both tests must hold. A side lying over the current girder's area is excluded, and
            ' so is any outline piece not parallel to the wider element's line, such as the end
            ' caps of a rectangular area.
            If OverlayClass.IsLineOverAreaGraphy(tmpGraphy, curAreaGraphy) = False AndAlso LayerObjectClass.IsParallelObj(tmpGraphy, lineObj) = True Then
                Dim startPoint As PointDouble = New PointDouble
                Dim endPoint As PointDouble = New PointDouble
                tmpGraphy.GetBegEndPoint(startPoint, endPoint)
                extendLength = ComponentMath.GetPtToLine(startPoint, endPoint, extendPt)
            End If
        Next
        Return extendLength
    End Function

    '根据距离询问元素是否相交
    Public Shared Function IsBoundingBoxCrossXY(ByVal bx1 As BoundingBoxXYZ, ByVal bx2 As BoundingBoxXYZ) As Boolean
        ' Only bx1 is widened, by 0.003 in Revit's internal feet (about 0.91 mm) on each side, so
        ' boxes that just touch or share a min coordinate still count. The tests use strict
        ' comparisons on X and Y only; Z is ignored. A Nothing box gives False.
        If bx1 Is Nothing OrElse bx2 Is Nothing Then
            Return False
        End If
        ' XYZ supports + and -, so one offset widens bx1 on all three axes, though only X and Y
        ' are compared below.
        Dim maxPt1 As XYZ = bx1.Max + New XYZ(0.003, 0.003, 0.003)
        Dim minPt1 As XYZ = bx1.Min - New XYZ(0.003, 0.003, 0.003)
        Dim maxPt2 As XYZ = bx2.Max
        Dim minPt2 As XYZ = bx2.Min
        ' Worked case on X: bx1 spans 0 to 1 and bx2 spans 1 to 2. Widening gives -0.003 to 1.003,
        ' and -0.003 < 1 < 1.003, so X passes. Without the widening, 1 < 1 would fail and the
        ' touching boxes would not count.
        If (minPt1.X < minPt2.X AndAlso minPt2.X < maxPt1.X) _
            OrElse (minPt2.X < minPt1.X AndAlso minPt1.X < maxPt2.X) Then
            ' Y is checked only after X passes, and both axes must overlap for True. With X
            ' overlapping, bx1 spanning 0 to 1 on Y and bx2 spanning 2 to 3 gives False, because 2
            ' is not below 1.003.
            If (minPt1.Y < minPt2.Y AndAlso minPt2.Y < maxPt1.Y) _
                OrElse (minPt2.Y < minPt1.Y AndAlso minPt1.Y < maxPt2.Y) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Works out both ends of the girder's plan line from the crossing elements passed in. An end
    ''' stays at its original point when a blocking host or a pole covers it. Otherwise the end is
    ''' carried to the far side of the crossing element with the largest fourth-slot value at that
    ''' end. Arcs, non-curve locations and an empty colCrossGirder return lineGraphy unchanged.
    ''' </summary>
    Public Shared Function ConstructBigGirderLocationGraphy(ByVal girder As Element, ByVal lineGraphy As GraphicsBlock, ByVal colCrossGirder As Collection, ByVal poleObjs() As GraphicsBlock, ByVal IsParallel As Boolean) As GraphicsBlock
        ' A missing or empty list returns the input line before any height lookup or geometry
        ' work.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return lineGraphy
        If TypeOf lineGraphy Is ArcBlock Then Return lineGraphy
        If Not TypeOf girder.Location Is LocationCurve Then Return lineGraphy
        'begNewPoint, endNewPoint 延伸后的第一个点，第二个点
        Dim begNewPoint As New PointDouble
        Dim endNewPoint As New PointDouble
        Dim lineGraphyPt1 As New PointDouble
        Dim lineGraphyPt2 As New PointDouble
        ' The two end points are fixed here. Every inside, on-outline and distance test below is
        ' made against them.
        lineGraphy.GetBegEndPoint(lineGraphyPt1, lineGraphyPt2)
        Dim girderHeight As Integer = 0 '用以布置的梁高
        Dim girderTopBottomHeight As Integer = 0 '用于计算第三道尺寸线位置
        ' girderHeight, the third slot, is the basis for the host comparisons.
        ' girderTopBottomHeight, the fourth slot, only sizes the girder's own area.
        MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderTopBottomHeight, m_app)
        Dim beginAbsoluteHeight As Integer = 0
        Dim endAbsoluteHeight As Integer = 0
        ' Same end-then-begin argument order as every other GetQFAbsoluteUDHeight call in this
        ' file, so the girder's bounds line up with each host's below.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, endAbsoluteHeight, beginAbsoluteHeight)
        '取得QFG区域
        Dim girderAreaObj As GraphicsBlock = BaseGraphy.GetAreaObj(lineGraphy, girderTopBottomHeight / 2)
        ' The girder's area, built on the line above, comes from the lineGraphy argument and half
        ' of girderTopBottomHeight. The other overloads build it from the element's stored line,
        ' so here a caller passing an already trimmed line gets an area that matches it.
        ' mJudgement is created once and reused for every IsLL call.
        Dim mJudgement As New Judgement
        ' isLL is read once for the girder. It is then paired with each host's IsLL in the loop
        ' below to decide whether that host fixes an end.
        Dim isLL As Boolean = mJudgement.IsLL(m_doc, girder)
        ' The box is taken in view V3D and may be Nothing. The filter below keeps a crossing
        ' element whenever either box is missing.
        Dim girderBoundBox As BoundingBoxXYZ = girder.BoundingBox(V3D)
        Dim colGirder As New Collection
        ' Only crossing elements that overlap in height and whose bounding boxes meet in plan take
        ' part in the rest of the method.
        For Each crossGirder1 As Element In colCrossGirder
            Dim girderHeight1 As Double = 0
            Dim girderBeginPositiveHeight1 As Double = 0
            ' GetComponentElevation fills two Double bounds for the crossing element. These go to
            ' IsCross as they are, with no margin.
            MemoryProperDataClass.GetComponentElevation(m_doc, crossGirder1, girderHeight1, girderBeginPositiveHeight1)
            'd50值是防止粗糙面过高，将本层梁误判为上层梁，
            If BaseGraphy.IsCross(beginAbsoluteHeight + 50, endAbsoluteHeight - 50, girderHeight1, girderBeginPositiveHeight1) = True Then            '两个元素在高度上相交
                ' A crossing element is kept when either bounding box is missing. Only two present
                ' boxes that fail the plan test exclude it.
                Dim girderBoundBox1 As BoundingBoxXYZ = crossGirder1.BoundingBox(V3D)
                '第一个条件是防止粗糙面过高误判为上层梁，如比如12层梁高600，11层梁高800，第12层表面比第11层的梁面高1000，如不访问不相交，则把11层的梁当做上层梁处理
                If girderBoundBox Is Nothing OrElse girderBoundBox1 Is Nothing OrElse IsBoundingBoxCrossXY(girderBoundBox, girderBoundBox1) Then
                    colGirder.Add(crossGirder1)
                End If
            End If
        Next
        Dim colEndPointVisibleGirder As New ElementArray
        Dim colStartOrEndPreceptVisibleGirder As New ElementArray
        ' Each flag stays True until a host is found that fixes its end. Once a flag is False,
        ' later hosts are no longer appended to that end's list.
        Dim OtherPlanDirectRule1Over As Boolean = True
        Dim OtherPlanDirectRule2Over As Boolean = True

        '找出整层梁中与屋面梁相交的非屋面梁，按照这些非屋面梁的实体的范围来确定屋面梁的范围
        Dim hostGirder As Element
        For Each hostGirder In colGirder
            ' Ids are compared as integers, so the girder itself is skipped if the caller left it
            ' in colCrossGirder. No list built below ever holds it.
            If hostGirder.Id.IntegerValue = girder.Id.IntegerValue Then
                Continue For
            End If
            ' The two flags only ever change from True to False. When both are False, both lists
            ' are cleared after the loop and lineGraphy is returned by the empty-list check, so
            ' returning here gives that same result without examining the remaining elements.
            If OtherPlanDirectRule1Over = False AndAlso OtherPlanDirectRule2Over = False Then
                Return lineGraphy
            End If
            Dim beginQFAbsoluteHeight As Integer = 0
            Dim endQFAbsoluteHeight As Integer = 0
            ' Host bounds are read in the same end-then-begin order as the girder's, so IsCross
            ' compares matching positions.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, hostGirder, endQFAbsoluteHeight, beginQFAbsoluteHeight)
            '暂时整个U型立梁
            If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, beginQFAbsoluteHeight, endQFAbsoluteHeight) = True Then            '两个元素在高度上相交
                Dim elemGirderHeight As Integer = 0
                ' Only the fourth output is needed here, to size the host's area by halving it.
                MemoryProperDataClass.GetGriderHeight(m_doc, hostGirder, 0, elemGirderHeight, m_app)
                Dim hostElemLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, hostGirder)
                ' Hosts with no line, or with an arc line, are skipped, since the host's area
                ' below is built by offsetting a straight line.
                If hostElemLineObj Is Nothing OrElse TypeOf hostElemLineObj Is ArcBlock Then
                    Continue For
                End If

                ' The host's area extends half its fourth slot on each side. A value of 400 gives
                ' an offset of 200 and a band 400 wide around the host's line.
                Dim hostElemAreaObj As GraphicsBlock = BaseGraphy.GetAreaObj(hostElemLineObj, elemGirderHeight / 2)
                '核心部分
                Dim spotPt1 As New PointDouble
                Dim spotPt2 As New PointDouble
                hostElemLineObj.GetBegEndPoint(spotPt1, spotPt2)
                Dim tmpIsLL As Boolean = mJudgement.IsLL(m_doc, hostGirder)
                ' An end stays fixed in three cases: this girder is LL and the host is not; the
                ' host is parallel while IsParallel is True; or the host's third GetGriderHeight
                ' output exceeds girderHeight. In each case only the end whose point lies inside
                ' or on the host's area is fixed. lineGraphyPt1 is tested first, so a host
                ' covering both ends fixes only the first end.
                If isLL AndAlso Not tmpIsLL Then
                    If LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt1) Then
                        OtherPlanDirectRule1Over = False
                    ElseIf LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt2) Then
                        OtherPlanDirectRule2Over = False
                    End If
                ElseIf GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, hostElemLineObj) AndAlso IsParallel <> False Then
                    ' This branch is reached only when the host is parallel to the girder line and
                    ' IsParallel is True, because IsParallel <> False means IsParallel = True. A
                    ' parallel host with IsParallel False falls through to the height test
                    ' instead.
                    If LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt1) Then
                        OtherPlanDirectRule1Over = False
                    ElseIf LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt2) Then
                        OtherPlanDirectRule2Over = False
                    End If
                Else
                    '平面上与屋面梁相交
                    Dim elemGirderHeight1 As Integer = 0
                    ' Only the third slot is wanted here. The literal 0 in the fourth position
                    ' discards that output.
                    MemoryProperDataClass.GetGriderHeight(m_doc, hostGirder, elemGirderHeight1, 0, m_app)
                    ' The test is strict. With girderHeight 500, a host at 600 fixes the end it
                    ' covers, while one at 500 or less goes on to the outline analysis below.
                    If elemGirderHeight1 > girderHeight Then
                        If LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt1) Then
                            OtherPlanDirectRule1Over = False
                        ElseIf LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt2) Then
                            OtherPlanDirectRule2Over = False
                        End If
                    Else
                        '将两条边定位线都穿过的构件绘制成U型立梁，因为画三道尺寸线需要一个围合图形来判断
                        Dim areaObj1 As GraphicsBlock() = CalcTransform.TransAreaobjToLineObj(hostElemAreaObj)
                        '10 areaObj elemAreaObj相交，产生一个小面
                        If OverlayClass.IsOverGraphy1(girderAreaObj, hostElemAreaObj) = False AndAlso (GraphicsMathLib.OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt1) OrElse _
                        OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt2)) Then
                            '找到过基点的一条线
                            Dim mSingleLine As GraphicsBlock = Nothing
                            ' A host is skipped here when three things hold: IsOverGraphy1 reports
                            ' no overlap with the girder's area, an end of lineGraphy lies on the
                            ' host's outline, and the outline piece through that end runs parallel
                            ' to the host's own centre line. Only polyline and arc pieces are
                            ' searched for that edge, and the first piece through either end is
                            ' taken.
                            For Each tmpGraphy As GraphicsBlock In areaObj1
                                If TypeOf tmpGraphy Is PolyLineBlock Then
                                    Dim pt1_b As PointDouble = New PointDouble
                                    Dim pt2_b As PointDouble = New PointDouble
                                    tmpGraphy.GetBegEndPoint(pt1_b, pt2_b)
                                    ' For a polyline piece, only its two end points are passed to
                                    ' IsOnLine, so the piece is treated as the straight segment
                                    ' between them.
                                    If ComponentMath.IsOnLine(lineGraphyPt1, pt1_b, pt2_b) = True OrElse ComponentMath.IsOnLine(lineGraphyPt2, pt1_b, pt2_b) = True Then
                                        mSingleLine = tmpGraphy
                                        Exit For
                                    End If
                                ElseIf TypeOf tmpGraphy Is ArcBlock Then
                                    If ComponentMath.IsOnArc(lineGraphyPt1, CType(tmpGraphy, ArcBlock)) = True OrElse ComponentMath.IsOnArc(lineGraphyPt2, CType(tmpGraphy, ArcBlock)) = True Then
                                        mSingleLine = tmpGraphy
                                        Exit For
                                    End If
                                End If
                            Next
                            ' When no outline piece passes through either end, mSingleLine stays
                            ' Nothing and the host is kept for the stick test below.
                            If mSingleLine IsNot Nothing Then
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(mSingleLine, hostElemLineObj) Then
                                    ' Continue For here moves to the next host in colGirder, not
                                    ' just past this check, so the host is neither appended nor
                                    ' able to clear a flag.
                                    Continue For
                                End If
                            End If
                        End If
                        '双穿构件暂时不考虑
                        '对穿构件必须是贯通墙  否则只允许单穿立梁存在
                        Dim isSticks As Boolean = True
                        ' isSticks turns False when some outline edge parallel to the host's
                        ' centre line is not over the girder's area. Only hosts for which that
                        ' happens are recorded for an end. A host whose parallel edges all lie
                        ' over the girder's area is left out.
                        For Each tmpGraphy As GraphicsBlock In areaObj1
                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpGraphy, hostElemLineObj) Then
                                If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(tmpGraphy, girderAreaObj) = False Then
                                    '窜了
                                    isSticks = False
                                    Exit For
                                End If
                            End If
                        Next
                        ' The end is chosen with on-outline tests before inside tests: on-path at
                        ' lineGraphyPt1, then on-path at lineGraphyPt2, then inside lineGraphyPt1,
                        ' then inside lineGraphyPt2. So a host touching the second end's outline
                        ' goes to the second list even if the first end lies inside it. A host is
                        ' appended only while its end's flag is still True.
                        If isSticks = False Then
                            If GraphicsMathLib.OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt1) Then
                                If OtherPlanDirectRule1Over = True Then
                                    colEndPointVisibleGirder.Append(hostGirder)
                                End If
                            ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(hostElemAreaObj, lineGraphyPt2) Then
                                If OtherPlanDirectRule2Over = True Then
                                    colStartOrEndPreceptVisibleGirder.Append(hostGirder)
                                End If
                            ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt1) Then
                                If OtherPlanDirectRule1Over = True Then
                                    colEndPointVisibleGirder.Append(hostGirder)
                                End If
                            ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(hostElemAreaObj, lineGraphyPt2) Then
                                If OtherPlanDirectRule2Over = True Then
                                    colStartOrEndPreceptVisibleGirder.Append(hostGirder)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' An end whose flag was cleared keeps its original point. Its list is emptied even if
        ' hosts were appended before the flag changed, and an empty list leads to the plain end
        ' point further down.
        If OtherPlanDirectRule1Over = False Then
            colEndPointVisibleGirder.Clear()
        End If
        If OtherPlanDirectRule2Over = False Then
            colStartOrEndPreceptVisibleGirder.Clear()
        End If
        ' Both lists are empty when no host qualified or when both flags were cleared. Either way
        ' the input line itself is returned, not a rebuilt copy.
        If colEndPointVisibleGirder.Size = 0 AndAlso colStartOrEndPreceptVisibleGirder.Size = 0 Then
            Return lineGraphy
        End If

        If colEndPointVisibleGirder.Size > 0 Then
            ' A pole area that holds or touches lineGraphyPt1 keeps that end. The remaining checks
            ' run only while begNewPoint is unset.
            If poleObjs IsNot Nothing AndAlso poleObjs.Length > 0 Then
                Dim tmpGraphy As GraphicsBlock
                ' poleObjs are areas supplied by the caller and are used as given. Unlike the pole
                ' lists in the other overloads, they are not filtered here by height or plan
                ' overlap.
                For Each tmpGraphy In poleObjs
                    If GraphicsMathLib.LayerObjectClass.IsVisible(tmpGraphy, lineGraphyPt1) = True OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(tmpGraphy, lineGraphyPt1) = True Then
                        begNewPoint = lineGraphyPt1
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                Dim MaxAbsoluteHeightElem As Element = Nothing
                ' Starting at Integer.MinValue lets the strict comparison below record the first
                ' element whose fourth slot is above that value, so some element is normally
                ' picked.
                Dim MaxAbsoluteHeight As Integer = Integer.MinValue
                Dim elemGirder As Element
                For Each elemGirder In colEndPointVisibleGirder
                    Dim elemGirderBeginAbsoluteHeight As Integer = 0
                    Dim elemGirderEndAbsoluteHeight As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, elemGirderEndAbsoluteHeight, elemGirderBeginAbsoluteHeight, m_app)
                    ' Here the third output of GetGriderHeight lands in
                    ' elemGirderEndAbsoluteHeight and the fourth in elemGirderBeginAbsoluteHeight.
                    ' So the equality compares the same output slot that filled girderHeight. The
                    ' maximum tracked below is the fourth slot, the same value that is later
                    ' halved to build the chosen element's area.
                    If girderHeight = elemGirderEndAbsoluteHeight AndAlso IsBigger(girder, elemGirder) Then '关键点，暂时用大小判断，或者从哪个构件过来？
                        ' A single element at this end that matches girderHeight, and for which
                        ' IsBigger(girder, elemGirder) is True, leaves the end unmoved. The
                        ' trackers are reset and the loop is left, so MaxAbsoluteHeightElem is
                        ' Nothing below.
                        If colEndPointVisibleGirder.Size = 1 Then
                            MaxAbsoluteHeightElem = Nothing
                            MaxAbsoluteHeight = Integer.MinValue
                            Exit For
                        Else
                            '小于两根梁,判断是否一根是墙
                            Dim atLeastAWall As Boolean = False
                            Dim tmpGirder As Element
                            ' Hosts with the girder's id were skipped when the lists were built.
                            ' So any other entry whose id differs from the current element's sets
                            ' the flag, and it stays False only when all other entries carry the
                            ' current element's id.
                            For Each tmpGirder In colEndPointVisibleGirder
                                If Not tmpGirder.Id.IntegerValue = girder.Id.IntegerValue _
                                   AndAlso Not tmpGirder.Id.IntegerValue = elemGirder.Id.IntegerValue Then
                                    Dim tmpGraphyRightSideParallelLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                    atLeastAWall = True
                                    Exit For
                                End If
                            Next
                            ' The reset clears any earlier pick. Because MaxAbsoluteHeight is back
                            ' at Integer.MinValue, the check below then records the current
                            ' element as the new maximum.
                            If atLeastAWall = False Then
                                MaxAbsoluteHeightElem = Nothing
                                MaxAbsoluteHeight = Integer.MinValue
                            End If
                        End If
                    End If
                    ' The strict comparison keeps the first of several elements with the same
                    ' fourth-slot value.
                    If MaxAbsoluteHeight < elemGirderBeginAbsoluteHeight Then
                        MaxAbsoluteHeight = elemGirderBeginAbsoluteHeight
                        MaxAbsoluteHeightElem = elemGirder
                    End If
                Next
                ' Nothing here comes either from the single-element rule above or from every
                ' element's fourth slot being Integer.MinValue. In both cases the first end keeps
                ' lineGraphyPt1.
                If MaxAbsoluteHeightElem Is Nothing Then
                    begNewPoint = lineGraphyPt1
                Else
                    'endElemLineGraphy 延伸线段的另外一个点
                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                    ' A probe segment runs from lineGraphyPt2 to the point GetExtendPt returns for
                    ' length 3000, and it is overlaid on the chosen element's area. If there is an
                    ' overlap piece, the first one decides the new end directly. Otherwise the
                    ' distance comes from GetGirderExtendLength.
                    Dim endElemLineGraphy As PointDouble = ComponentMath.GetExtendPt(lineGraphyPt2, lineGraphyPt1, 3000)
                    ' The angle taken above with lineGraphyPt2 first is used only if the distance
                    ' path below sets the point. An overlap piece sets begNewPoint directly,
                    ' without the angle.
                    Dim maxDis As Double = 0
                    If ComponentMath.IsPtDblNothing(endElemLineGraphy) = False Then
                        Dim extentObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(lineGraphyPt2, endElemLineGraphy)
                        If extentObj IsNot Nothing Then
                            ' The chosen element's area is rebuilt from its line with
                            ' MaxAbsoluteHeight / 2 as the offset. This is a Double division, so a
                            ' value of 301 gives 150.5 on each side.
                            Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, MaxAbsoluteHeightElem), MaxAbsoluteHeight / 2)
                            Dim overObj As GraphicsBlock() = Nothing
                            ' overObj goes in as Nothing and is expected to be filled with the
                            ' pieces where the probe overlaps the area. It is still Nothing when
                            ' the probe misses the area.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, extentObj, areaObj, overObj)
                            If overObj Is Nothing Then
                                ' With no overlap, the distance to the chosen element's far side
                                ' is measured from lineGraphyPt1 instead.
                                maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt1)
                            Else
                                Dim tmpGraphy As GraphicsBlock = overObj(0)
                                If tmpGraphy Is Nothing Then
                                    ' An overlap array whose first entry is Nothing is handled
                                    ' like no overlap, falling back to the far-side distance.
                                    maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt1)
                                Else
                                    Dim tmpPt1 As New PointDouble
                                    Dim tmpPt2 As New PointDouble
                                    tmpGraphy.GetBegEndPoint(tmpPt1, tmpPt2)
                                    ' Of the overlap piece's two ends, the one inside the girder's
                                    ' area or equal to lineGraphyPt1 is taken as the near side,
                                    ' and the other end becomes the new point.
                                    If LayerObjectClass.IsVisible(girderAreaObj, tmpPt1) OrElse ComponentMath.IsSamePoint(tmpPt1, lineGraphyPt1) Then
                                        ' tmpPt1 is the near end here, so the point at the other
                                        ' end of the overlap piece becomes the new first end.
                                        begNewPoint = tmpPt2
                                    Else
                                        begNewPoint = tmpPt1
                                    End If
                                End If
                            End If
                        Else
                            ' The probe segment could not be built, so only the far-side distance
                            ' is available.
                            maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt1)
                        End If
                    Else
                        ' GetExtendPt gave no probe end point, so again the far-side distance is
                        ' used.
                        maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt1)
                    End If
                    ' begNewPoint is still unset here only when no overlap piece was used. A zero
                    ' distance then keeps the original end.
                    If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                        If maxDis = 0 Then
                            begNewPoint = lineGraphyPt1
                        Else
                            ' The first end moves maxDis from lineGraphyPt1 at the angle taken
                            ' above. For example, with maxDis 300 it ends 300 along that
                            ' direction.
                            begNewPoint = ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                        End If
                    End If
                End If
            End If
        Else
            ' No host was filed at the first end, so it keeps its original point.
            begNewPoint = lineGraphyPt1
        End If

        ' The second end is worked out on its own. Its list can be non-empty even when the first
        ' end was fixed or moved, and the reverse also holds.
        If colStartOrEndPreceptVisibleGirder.Size > 0 Then
            If poleObjs IsNot Nothing AndAlso poleObjs.Length > 0 Then
                ' The second end follows the same rules as the first, with lineGraphyPt2,
                ' colStartOrEndPreceptVisibleGirder and endNewPoint.
                Dim tmpGraphy As GraphicsBlock
                For Each tmpGraphy In poleObjs
                    If GraphicsMathLib.LayerObjectClass.IsVisible(tmpGraphy, lineGraphyPt2) = True OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(tmpGraphy, lineGraphyPt2) = True Then
                        endNewPoint = lineGraphyPt2
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                Dim MaxAbsoluteHeightElem As Element = Nothing
                Dim MaxAbsoluteHeight As Integer = Integer.MinValue
                Dim elemGirder As Element
                For Each elemGirder In colStartOrEndPreceptVisibleGirder
                    Dim elemGirderBeginAbsoluteHeight As Integer = 0
                    Dim elemGirderEndAbsoluteHeight As Integer = 0
                    ' As at the first end, the third slot lands in elemGirderEndAbsoluteHeight for
                    ' the equality with girderHeight, and the fourth drives the maximum.
                    MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, elemGirderEndAbsoluteHeight, elemGirderBeginAbsoluteHeight, m_app)
                    If girderHeight = elemGirderEndAbsoluteHeight AndAlso IsBigger(girder, elemGirder) Then '关键点，暂时用大小判断，或者从哪个构件过来？
                        If colStartOrEndPreceptVisibleGirder.Size = 1 Then
                            MaxAbsoluteHeightElem = Nothing
                            MaxAbsoluteHeight = Integer.MinValue
                            Exit For
                        Else
                            '小于两根梁,判断是否一根是墙
                            Dim atLeastAWall As Boolean = False
                            Dim tmpGirder As Element
                            For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                If Not tmpGirder.Id.IntegerValue = girder.Id.IntegerValue _
                                   AndAlso Not tmpGirder.Id.IntegerValue = elemGirder.Id.IntegerValue Then
                                    Dim tmpGraphyRightSideParallelLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                    atLeastAWall = True
                                    Exit For
                                End If
                            Next
                            If atLeastAWall = False Then
                                MaxAbsoluteHeightElem = Nothing
                                MaxAbsoluteHeight = Integer.MinValue
                            End If
                        End If
                    End If
                    If MaxAbsoluteHeight < elemGirderBeginAbsoluteHeight Then
                        MaxAbsoluteHeight = elemGirderBeginAbsoluteHeight
                        MaxAbsoluteHeightElem = elemGirder
                    End If
                Next
                ' A Nothing pick keeps the second end at lineGraphyPt2, for the same reasons as at
                ' the first end.
                If MaxAbsoluteHeightElem Is Nothing Then
                    endNewPoint = lineGraphyPt2
                Else
                    'endElemLineGraphy 延伸线段的另外一个点
                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                    ' The probe for this end starts at lineGraphyPt1 and takes lineGraphyPt2 as
                    ' its second point, the reverse of the first end's probe, still with length
                    ' 3000.
                    Dim endElemLineGraphy As PointDouble = ComponentMath.GetExtendPt(lineGraphyPt1, lineGraphyPt2, 3000)
                    Dim maxDis As Double = 0
                    If ComponentMath.IsPtDblNothing(endElemLineGraphy) = False Then
                        Dim extentObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(lineGraphyPt1, endElemLineGraphy)
                        If extentObj IsNot Nothing Then
                            Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, MaxAbsoluteHeightElem), MaxAbsoluteHeight / 2)
                            Dim overObj As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, extentObj, areaObj, overObj)
                            If overObj Is Nothing Then
                                ' With no overlap, the far-side distance is measured from
                                ' lineGraphyPt2.
                                maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt2)
                            Else
                                Dim tmpGraphy As GraphicsBlock = overObj(0)
                                If tmpGraphy Is Nothing Then
                                    maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt2)
                                Else
                                    Dim tmpPt1 As New PointDouble
                                    Dim tmpPt2 As New PointDouble
                                    tmpGraphy.GetBegEndPoint(tmpPt1, tmpPt2)
                                    ' At this end, the near end of the overlap piece is the one
                                    ' inside the girder's area or equal to lineGraphyPt2. The
                                    ' other end becomes endNewPoint.
                                    If LayerObjectClass.IsVisible(girderAreaObj, tmpPt1) OrElse ComponentMath.IsSamePoint(tmpPt1, lineGraphyPt2) Then
                                        endNewPoint = tmpPt2
                                    Else
                                        endNewPoint = tmpPt1
                                    End If
                                End If
                            End If
                        Else
                            maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt2)
                        End If
                    Else
                        maxDis = GetGirderExtendLength(MaxAbsoluteHeightElem, MaxAbsoluteHeight, girderAreaObj, lineGraphyPt2)
                    End If
                    If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                        If maxDis = 0 Then
                            endNewPoint = lineGraphyPt2
                        Else
                            ' The second end moves maxDis from lineGraphyPt2, at the angle taken
                            ' with lineGraphyPt1 first.
                            endNewPoint = ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                        End If
                    End If
                End If
            End If
        Else
            endNewPoint = lineGraphyPt2
        End If
        ' Every path that reaches this line has set both points, and the result runs from the
        ' first end to the second in the input line's order.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(begNewPoint, endNewPoint)
    End Function

    ''' <summary>
    ''' Follows the same flow as ConstructBigGirderLocationGraphy_BackUp, with two differences. A
    ''' crossing element with no line graphy is skipped. The acceptance test for candidates also
    ''' weighs IsLL and shared end points.
    ''' </summary>
    Public Shared Function ConstructBigGirderLocationGraphy(ByVal girder As Element, ByVal lineGraphy As GraphicsBlock, ByRef colGirderInterParam As Collection) As GraphicsBlock
        ' m_doc is passed here, not a document argument. The caller's collection is replaced with
        ' the new buckets before any guard below can return.
        GetAllGirderInterElems(m_doc, girder, colGirderInterParam)
        If colGirderInterParam Is Nothing OrElse colGirderInterParam.Count = 0 Then Return lineGraphy
        If TypeOf lineGraphy Is ArcBlock Then Return lineGraphy
        If Not TypeOf girder.Location Is LocationCurve Then Return lineGraphy
        Dim girderIntersectionGirderList As Collection = CType(colGirderInterParam.Item("colCrossQFG"), Collection)
        ' Only the colCrossQFG bucket supplies end candidates. When it is empty, the line comes
        ' back with the buckets already filled for the caller.
        If girderIntersectionGirderList Is Nothing OrElse girderIntersectionGirderList.Count = 0 Then Return lineGraphy
        ' 柱体表示在层底标高与本层标高之间内的梁，不论梁顶、梁底标高是否高于层底标高。它的顶点与起点或终点一致将作为主参照点
        Dim lineGraphyPt1 As New PointDouble
        Dim lineGraphyPt2 As New PointDouble
        lineGraphy.GetBegEndPoint(lineGraphyPt1, lineGraphyPt2)
        Dim girderHeight As Integer = 0 '用以布置的梁高
        Dim girderTopBottomHeight As Integer = 0 '用于计算第三道尺寸线位置
        MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderTopBottomHeight, m_app)
        Dim beginAbsoluteHeight As Integer = 0
        Dim endAbsoluteHeight As Integer = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, endAbsoluteHeight, beginAbsoluteHeight)
        '取得QFG区域
        Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)
        ' The girder's area, built on the line above by BaseGraphy.ConstructGirderAreaObj, is
        ' shared by the pole filter, the filing step and the far-side test. mJudgement is created
        ' once and reused for every IsLL call in this method.
        Dim mJudgement As New Judgement
        ' isLL is read once for this girder and paired with each candidate's IsLL in both end
        ' searches.
        Dim isLL As Boolean = mJudgement.IsLL(m_doc, girder)
        Dim colCrossPole As Collection = CType(colGirderInterParam.Item("colCrossPole"), Collection)
        Dim colCrossPoleSolid As New Collection
        ' Poles are read from the colCrossPole bucket just filled. Only their areas end up in
        ' colCrossPoleSolid.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            Dim crossGirder1 As Element
            For Each crossGirder1 In colCrossPole
                Dim poleBeginAbsoluteHeight As Integer = 0
                Dim poleEndAbsoluteHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossGirder1, poleBeginAbsoluteHeight, poleEndAbsoluteHeight)
                If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, poleBeginAbsoluteHeight, poleEndAbsoluteHeight) Then
                    Dim colCrossPoleAreaObj As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossGirder1, colCrossPoleAreaObj)
                    If colCrossPoleAreaObj Is Nothing Then
                        Continue For
                    End If
                    If OverlayClass.IsOverGraphy(colCrossPoleAreaObj, girderAreaObj) = True Then
                        If LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt1) OrElse LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt2) Then
                            colCrossPoleSolid.Add(colCrossPoleAreaObj)
                        End If
                    End If
                End If
            Next
        End If

        Dim colEndPointVisibleGirder As New ElementArray
        Dim colStartOrEndPreceptVisibleGirder As New ElementArray
        '找出整层梁中与屋面梁相交的非屋面梁，按照这些非屋面梁的实体的范围来确定屋面梁的范围
        Dim qfg As Element
        ' The list is walked in the order GetAllGirderInterElems added to colCrossQFG, and that
        ' order fixes the order in which candidates are tried at each end.
        For Each qfg In girderIntersectionGirderList
            Dim qfgAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(qfg)
            Dim beginQFGAbsoluteHeight As Integer = 0
            Dim endQFGAbsoluteHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, qfg, endQFGAbsoluteHeight, beginQFGAbsoluteHeight)

            '相交关系运算
            If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, beginQFGAbsoluteHeight, endQFGAbsoluteHeight) = True Then '两个元素在高度上相交
                If OverlayClass.IsOverGraphy(girderAreaObj, qfgAreaObj) = True Then '平面上与屋面梁相交
                    Dim qfgLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, qfg)
                    ' A crossing element without a line graphy is dropped before it can be filed
                    ' under either end.
                    If qfgLineObj Is Nothing Then Continue For
                    If LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt1) = True Then
                        colEndPointVisibleGirder.Append(qfg)
                    ElseIf LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt2) = True Then
                        colStartOrEndPreceptVisibleGirder.Append(qfg)
                    End If
                End If
            End If
        Next
        'begNewPoint, endNewPoint 延伸后的第一个点，第二个点
        Dim begNewPoint As New PointDouble
        Dim endNewPoint As New PointDouble
        If colEndPointVisibleGirder.Size > 0 Then
            '关键点
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt1) = True Then
                        begNewPoint = lineGraphyPt1
                        Exit For
                    End If
                Next
            End If
            ' From here on, the candidate search matches ConstructBigGirderLocationGraphy_BackUp
            ' except for the acceptance test that follows the height read.
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                Dim elemGirder As Element
                For Each elemGirder In colEndPointVisibleGirder
                    ' Only family instances other than the girder are candidates. Walls, floors
                    ' and other system elements filed under an end are passed over here.
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            ' The third slot (begAbsoluteHeight) is tested against girderHeight in
                            ' the rule below, and the fourth (elemEndAbsoluteHeight) breaks ties
                            ' in the ranking.
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)

                            Dim hostElemIsLL As Boolean = False
                            ' The IsLL pair decides how the height rule applies. A crossing
                            ' element that is LL is skipped outright when this girder is not. When
                            ' this girder is LL and the crossing element is not, hostElemIsLL lets
                            ' it through regardless of height. When both or neither are LL, the
                            ' height test below decides alone.
                            If mJudgement.IsLL(m_doc, elemGirder) Then
                                If isLL = False Then
                                    Continue For
                                End If
                            Else
                                If isLL = True Then
                                    hostElemIsLL = True
                                End If
                            End If
                            ' This groups as hostElemIsLL OrElse (h <= girderHeight AndAlso (h <>
                            ' girderHeight OrElse (shared end AndAlso Not IsBigger))), where h is
                            ' elemGirder's third GetGriderHeight output. A lower crossing element
                            ' always qualifies. One with exactly girderHeight qualifies only when
                            ' one of its line ends coincides with an end of this girder's line and
                            ' IsBigger(girder, elemGirder) is False. A higher one gets through
                            ' only via hostElemIsLL. For example, with girderHeight 500, h 400
                            ' passes, h 500 needs a shared end, and h 600 is rejected.
                            If hostElemIsLL = True OrElse (begAbsoluteHeight <= girderHeight AndAlso (begAbsoluteHeight <> girderHeight OrElse (ComponentMath.IsSamePoint(lineGraphyPt1, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt1, endPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, endPt)) AndAlso IsBigger(girder, elemGirder) = False)) Then
                                ' The candidate's area comes from
                                ' BaseGraphy.ConstructGirderAreaObj and serves both the end-point
                                ' tests and the far-side distance.
                                Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)
                                ' Same grouping as elsewhere: IsVisible alone passes, and on-path
                                ' passes only together with the girder line lying over the area.
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    ' A lone candidate must have the girder line over its area.
                                    ' This also applies to a candidate let through by hostElemIsLL
                                    ' whose area only touches the end.
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            ' The pairing test uses this girder's height and the
                                            ' other element's third slot. A True result fixes the
                                            ' end, whatever the height rule above allowed for the
                                            ' candidate.
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                GoTo OtherPlanDirectRule1_Label
                                            Else
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
OtherPlanDirectRule1_Label:
                                    End If

                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            ' A candidate admitted through hostElemIsLL with a
                                            ' third slot at or above girderHeight trips this flag
                                            ' itself whenever the list holds two or more entries.
                                            ' So that candidate cannot set a moved point here;
                                            ' only the pairing check above can still fix the end.
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    ' Ranking is by third slot first. With girderHeight
                                                    ' 500 and two non-parallel candidates at 400 and
                                                    ' 450, the 400 one is skipped here and the 450 one
                                                    ' can set the point.
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    ' The angle on the line above takes lineGraphyPt1 first, and
                                    ' lineGraphyPt1 is the point moved. The candidate's outline
                                    ' pieces are tested one by one below.
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' maxDis is 0 when no outline side qualified, and that 0 is
                                    ' still passed to GetExtendPt.
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                GoTo OtherPlanDirectRule2_Label
                                            Else
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
OtherPlanDirectRule2_Label:
                                    End If

                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
OtherPlanDirectRuleOver_Label:
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                ' No candidate completed the checks, so the first end keeps lineGraphyPt1.
                begNewPoint = lineGraphyPt1
            End If
        Else
            begNewPoint = lineGraphyPt1
        End If

        ' The second end follows the same rules with lineGraphyPt2 and endNewPoint, and finishes
        ' at OtherPlanDirectRule3Over_Label.
        If colStartOrEndPreceptVisibleGirder.Size > 0 Then
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt2) = True Then
                        endNewPoint = lineGraphyPt2
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                Dim elemGirder As Element
                For Each elemGirder In colStartOrEndPreceptVisibleGirder
                    ' The same family-instance and non-parallel filters apply to candidates at the
                    ' second end.
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)

                            Dim hostElemIsLL As Boolean = False
                            ' The IsLL pairing is applied again for each candidate. An LL
                            ' candidate is skipped outright unless this girder is LL too.
                            If mJudgement.IsLL(m_doc, elemGirder) Then
                                If isLL = False Then
                                    Continue For
                                End If
                            Else
                                If isLL = True Then
                                    hostElemIsLL = True
                                End If
                            End If
                            ' Same height and shared-end rule as at the first end. The shared-end
                            ' test looks at both ends of this girder's line, not only at
                            ' lineGraphyPt2.
                            If hostElemIsLL = True OrElse (begAbsoluteHeight <= girderHeight AndAlso (begAbsoluteHeight <> girderHeight OrElse (ComponentMath.IsSamePoint(lineGraphyPt1, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt1, endPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, endPt)) AndAlso IsBigger(girder, elemGirder) = False)) Then
                                Dim areaGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elemGirder)
                                ' Here too the first branch is tested at lineGraphyPt1 before
                                ' lineGraphyPt2, and either branch writes endNewPoint.
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                GoTo OtherPlanDirectRule3_Label
                                            Else
                                                endNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                endNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule3_Label:
                                    End If

                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        ' As at the first end, an LL-admitted candidate at or
                                        ' above girderHeight is caught here when this end's list
                                        ' holds two or more entries.
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' In this branch endNewPoint is derived from lineGraphyPt1,
                                    ' moved at the angle of the pair lineGraphyPt1, lineGraphyPt2.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                GoTo OtherPlanDirectRule4_Label
                                            Else
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule4_Label:
                                    End If

                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    ' The second end moves from lineGraphyPt2 by maxDis, at the
                                    ' angle of the pair lineGraphyPt2, lineGraphyPt1.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
OtherPlanDirectRule3Over_Label:
            ' No accepted candidate leaves the second end at lineGraphyPt2.
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                endNewPoint = lineGraphyPt2
            End If
        Else
            endNewPoint = lineGraphyPt2
        End If
        ' Both points are set on every path here, so the line always runs from the first end to
        ' the second.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(begNewPoint, endNewPoint)
    End Function
    ''' <summary>
    ''' Builds an element's plan area by offsetting its centre line by half of the fourth
    ''' GetGriderHeight output, e.g. 400 gives 200. Only the fourth output is read; the third is
    ''' discarded.
    ''' </summary>
    Private Shared Function ConstructGirderAreaObj(ByVal girder As Element) As GraphicsBlock
        '构建屋面梁的面轮廓
        Dim girderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
        ' The line comes from m_doc and m_app, so the area is for the element as stored in that
        ' model.
        Dim girderHeight As Integer = 0
        ' The literal 0 fills the third slot and its output is discarded; only the fourth slot,
        ' written into girderHeight, is used.
        MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0, girderHeight, m_app)
        ' girderHeight / 2 is a Double division, so 401 gives 200.5 rather than a rounded whole
        ' number.
        Return BaseGraphy.GetAreaObj(girderLineObj, girderHeight / 2)
    End Function


    ''' <summary>
    ''' Uses the same end rules as the three-argument ConstructBigGirderLocationGraphy. The
    ''' difference is that crossing elements and poles come from the caller instead of
    ''' GetAllGirderInterElems, and areas are built with the private ConstructGirderAreaObj.
    ''' colGirder is read but not reassigned here.
    ''' </summary>
    Public Shared Function ConstructQFGGirderLocationGraphy(ByVal girder As Element, ByVal lineGraphy As GraphicsBlock, ByRef colGirder As Collection, ByVal colKQPole As Collection) As GraphicsBlock

        ' The shape and location guards run before the empty-list check here, the reverse of the
        ' five-argument overload; in every case the line comes back unchanged.
        If TypeOf lineGraphy Is ArcBlock Then Return lineGraphy
        If Not TypeOf girder.Location Is LocationCurve Then Return lineGraphy


        ' colGirder is used directly as the crossing list. This method makes no bucket lookup and
        ' no call to GetAllGirderInterElems.
        If colGirder Is Nothing OrElse colGirder.Count = 0 Then
            Return lineGraphy
        End If

        'begNewPoint, endNewPoint 延伸后的第一个点，第二个点
        Dim begNewPoint As New PointDouble
        Dim endNewPoint As New PointDouble
        Dim lineGraphyPt1 As New PointDouble
        Dim lineGraphyPt2 As New PointDouble
        lineGraphy.GetBegEndPoint(lineGraphyPt1, lineGraphyPt2)
        Dim girderHeight As Integer = 0 '用以布置的梁高
        Dim girderTopBottomHeight As Integer = 0 '用于计算第三道尺寸线位置
        MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderTopBottomHeight, m_app)
        Dim beginAbsoluteHeight As Integer = 0
        Dim endAbsoluteHeight As Integer = 0
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, endAbsoluteHeight, beginAbsoluteHeight)
        '取得QFG区域
        Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girder)
        ' Areas in this method, including the girder's on the line above, come from this class's
        ' private ConstructGirderAreaObj. mJudgement is created once and reused for every IsLL
        ' call.
        Dim mJudgement As New Judgement
        Dim isLL As Boolean = mJudgement.IsLL(m_doc, girder)
        Dim colCrossPoleSolid As New Collection
        ' Poles come from colKQPole. Each must overlap the girder in height and in plan and hold
        ' an end point strictly inside its area to be kept.
        If colKQPole IsNot Nothing AndAlso colKQPole.Count > 0 Then
            Dim crossGirder1 As Element
            ' The typed loop variable makes For Each convert each entry of colKQPole to Element,
            ' so the collection must hold Revit elements.
            For Each crossGirder1 In colKQPole
                Dim poleBeginAbsoluteHeight As Integer = 0
                Dim poleEndAbsoluteHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossGirder1, poleBeginAbsoluteHeight, poleEndAbsoluteHeight)
                If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, poleBeginAbsoluteHeight, poleEndAbsoluteHeight) Then
                    Dim colCrossPoleAreaObj As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossGirder1, colCrossPoleAreaObj)
                    If colCrossPoleAreaObj Is Nothing Then
                        Continue For
                    End If
                    If OverlayClass.IsOverGraphy(colCrossPoleAreaObj, girderAreaObj) = True Then
                        If LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt1) OrElse LayerObjectClass.IsVisible(colCrossPoleAreaObj, lineGraphyPt2) Then
                            colCrossPoleSolid.Add(colCrossPoleAreaObj)
                        End If
                    End If
                End If
            Next
        End If

        Dim colEndPointVisibleGirder As New ElementArray
        Dim colStartOrEndPreceptVisibleGirder As New ElementArray

        '找出整层梁中与屋面梁相交的非屋面梁，按照这些非屋面梁的实体的范围来确定屋面梁的范围
        Dim qfg As Element
        ' An element whose area holds neither end point is filed under no end and takes no further
        ' part.
        For Each qfg In colGirder
            ' The crossing element's area is built before the height test, as in the other
            ' overloads.
            Dim qfgAreaObj As GraphicsBlock = ConstructGirderAreaObj(qfg)
            Dim beginQFGAbsoluteHeight As Integer = 0
            Dim endQFGAbsoluteHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, qfg, endQFGAbsoluteHeight, beginQFGAbsoluteHeight)

            '相交关系运算
            If BaseGraphy.IsCross(beginAbsoluteHeight, endAbsoluteHeight, beginQFGAbsoluteHeight, endQFGAbsoluteHeight) = True Then '两个元素在高度上相交
                If OverlayClass.IsOverGraphy(girderAreaObj, qfgAreaObj) = True Then '平面上与屋面梁相交
                    Dim qfgLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, qfg)
                    ' Elements whose line graphy is Nothing never reach either end list.
                    If qfgLineObj Is Nothing Then
                        Continue For
                    End If
                    If LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt1) = True Then
                        colEndPointVisibleGirder.Append(qfg)
                    ElseIf LayerObjectClass.IsVisible(qfgAreaObj, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(qfgAreaObj, lineGraphyPt2) = True Then
                        colStartOrEndPreceptVisibleGirder.Append(qfg)
                    End If
                End If
            End If
        Next

        ' With something filed at the first end, poles are checked before the candidate search.
        If colEndPointVisibleGirder.Size > 0 Then
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt1) = True Then
                        begNewPoint = lineGraphyPt1
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                Dim elemGirder As Element
                For Each elemGirder In colEndPointVisibleGirder
                    ' Candidate filters are the same as in the three-argument overload: a family
                    ' instance, not the girder, and not parallel to it.
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)

                            Dim hostElemIsLL As Boolean = False
                            If mJudgement.IsLL(m_doc, elemGirder) Then
                                If isLL = False Then
                                    Continue For
                                End If
                            Else
                                If isLL = True Then
                                    hostElemIsLL = True
                                End If
                            End If
                            ' The grouping is the same as in the three-argument overload: a lower
                            ' element always passes, an equal one needs a shared end and IsBigger
                            ' False, and a higher one passes only via hostElemIsLL.
                            If hostElemIsLL = True OrElse (begAbsoluteHeight <= girderHeight AndAlso (begAbsoluteHeight <> girderHeight OrElse (ComponentMath.IsSamePoint(lineGraphyPt1, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt1, endPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, endPt)) AndAlso IsBigger(girder, elemGirder) = False)) Then
                                ' The candidate's area uses the private ConstructGirderAreaObj,
                                ' which offsets its line by half its fourth slot.
                                Dim areaGraphy As GraphicsBlock = ConstructGirderAreaObj(elemGirder)
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                GoTo OtherPlanDirectRule1_Label
                                            Else
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                begNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
OtherPlanDirectRule1_Label:
                                    End If

                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' The first end moves from lineGraphyPt1. maxDis is the
                                    ' distance from that point to the last qualifying outline side
                                    ' of the candidate.
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colEndPointVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colEndPointVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colEndPointVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colEndPointVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                GoTo OtherPlanDirectRule2_Label
                                            Else
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                begNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRuleOver_Label
                                            End If
                                        End If
OtherPlanDirectRule2_Label:
                                    End If

                                    If colEndPointVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colEndPointVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    begNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRuleOver_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
OtherPlanDirectRuleOver_Label:
            If ComponentMath.IsPtDblNothing(begNewPoint) = True Then
                begNewPoint = lineGraphyPt1
            End If
        Else
            begNewPoint = lineGraphyPt1
        End If
        ' The second end repeats the same search with lineGraphyPt2,
        ' colStartOrEndPreceptVisibleGirder and endNewPoint.
        If colStartOrEndPreceptVisibleGirder.Size > 0 Then
            If colCrossPoleSolid.Count > 0 Then
                Dim typicalEntity As GraphicsBlock
                For Each typicalEntity In colCrossPoleSolid
                    If LayerObjectClass.IsVisible(typicalEntity, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(typicalEntity, lineGraphyPt2) = True Then
                        endNewPoint = lineGraphyPt2
                        Exit For
                    End If
                Next
            End If
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                Dim elemGirder As Element
                For Each elemGirder In colStartOrEndPreceptVisibleGirder
                    If TypeOf elemGirder Is FamilyInstance = True AndAlso elemGirder.Id <> girder.Id Then
                        Dim tmpLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemGirder)
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = False Then
                            Dim begPt As New PointDouble
                            Dim endPt As New PointDouble
                            tmpLineObj.GetBegEndPoint(begPt, endPt)
                            Dim begAbsoluteHeight As Integer = 0
                            Dim elemEndAbsoluteHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, elemGirder, begAbsoluteHeight, elemEndAbsoluteHeight, m_app)

                            Dim hostElemIsLL As Boolean = False
                            If mJudgement.IsLL(m_doc, elemGirder) Then
                                If isLL = False Then
                                    Continue For
                                End If
                            Else
                                If isLL = True Then
                                    hostElemIsLL = True
                                End If
                            End If
                            ' Same admission rule as at the first end: a lower element passes, an
                            ' equal one needs a shared end and IsBigger False, and a higher one
                            ' needs hostElemIsLL.
                            If hostElemIsLL = True OrElse (begAbsoluteHeight <= girderHeight AndAlso (begAbsoluteHeight <> girderHeight OrElse (ComponentMath.IsSamePoint(lineGraphyPt1, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt1, endPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, begPt) OrElse ComponentMath.IsSamePoint(lineGraphyPt2, endPt)) AndAlso IsBigger(girder, elemGirder) = False)) Then
                                Dim areaGraphy As GraphicsBlock = ConstructGirderAreaObj(elemGirder)
                                If LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt1) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt1) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt1) = False Then
                                                GoTo OtherPlanDirectRule3_Label
                                            Else
                                                endNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt1) = True Then
                                                endNewPoint = lineGraphyPt1
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule3_Label:
                                    End If

                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt1, lineGraphyPt2)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt1)
                                            End If
                                        End If
                                    Next
                                    ' In this branch endNewPoint comes from lineGraphyPt1,
                                    ' matching the other overloads' second-end search.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt1, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                ElseIf LayerObjectClass.IsVisible(areaGraphy, lineGraphyPt2) = True OrElse OverlayClass.IsOnObjPath(areaGraphy, lineGraphyPt2) = True AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = True Then
                                    If colStartOrEndPreceptVisibleGirder.Size = 1 AndAlso OverlayClass.IsLineOverAreaGraphy(lineGraphy, areaGraphy) = False Then
                                        Continue For
                                    End If
                                    If colStartOrEndPreceptVisibleGirder.Size = 2 Then
                                        Dim elemGirder1 As Element = colStartOrEndPreceptVisibleGirder.Item(0)
                                        Dim elemGirder2 As Element = colStartOrEndPreceptVisibleGirder.Item(1)
                                        If elemGirder1.Id <> girder.Id AndAlso elemGirder1.Id <> elemGirder.Id Then
                                            If IsThreeGirderSameEndPoint(girder, elemGirder1, girderHeight, lineGraphyPt2) = False Then
                                                GoTo OtherPlanDirectRule4_Label
                                            Else
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        Else
                                            If IsThreeGirderSameEndPoint(girder, elemGirder2, girderHeight, lineGraphyPt2) = True Then
                                                endNewPoint = lineGraphyPt2
                                                GoTo OtherPlanDirectRule3Over_Label
                                            End If
                                        End If
OtherPlanDirectRule4_Label:
                                    End If

                                    If colStartOrEndPreceptVisibleGirder.Size >= 2 Then
                                        Dim allEndGirderHeightIsSmaller As Boolean = True
                                        Dim tmpGirder As Element
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            Dim tmpBeginAbsoluteHeight As Integer = 0
                                            Dim tmpEndAbsoluteHeight As Integer = 0
                                            MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpBeginAbsoluteHeight, tmpEndAbsoluteHeight, m_app)
                                            If tmpBeginAbsoluteHeight >= girderHeight Then
                                                allEndGirderHeightIsSmaller = False
                                                Exit For
                                            End If
                                        Next
                                        If allEndGirderHeightIsSmaller = False OrElse GraphicsMathLib.LayerObjectClass.IsParallelObj(tmpLineObj, lineGraphy) = True Then
                                            Continue For
                                        End If
                                        Dim isSmaller As Boolean = True
                                        For Each tmpGirder In colStartOrEndPreceptVisibleGirder
                                            If tmpGirder.Id <> elemGirder.Id Then
                                                Dim tmpGirderBeginAbsoluteHeight As Integer = 0
                                                Dim tmpGirderEndAbsoluteHeight As Integer = 0
                                                MemoryProperDataClass.GetGriderHeight(m_doc, tmpGirder, tmpGirderBeginAbsoluteHeight, tmpGirderEndAbsoluteHeight, m_app)
                                                Dim tmpGirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpGirder)
                                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(lineGraphy, tmpGirderLine) = False Then
                                                    If begAbsoluteHeight < tmpGirderBeginAbsoluteHeight Then
                                                        isSmaller = False
                                                        Exit For
                                                    ElseIf begAbsoluteHeight = tmpGirderBeginAbsoluteHeight Then
                                                        If elemEndAbsoluteHeight < tmpGirderEndAbsoluteHeight Then
                                                            isSmaller = False
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isSmaller = False Then
                                            Continue For
                                        End If
                                    End If
                                    ' 画受柱子挡住的部分
                                    Dim lineAngle As Double = ComponentMath.GetLineAngle(lineGraphyPt2, lineGraphyPt1)
                                    Dim areaObj1 As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                                    Dim maxDis As Double = 0
                                    Dim typicalEntity As GraphicsBlock
                                    For Each typicalEntity In areaObj1
                                        If OverlayClass.IsLineOverAreaGraphy(typicalEntity, girderAreaObj) = False Then
                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(typicalEntity, tmpLineObj) = True Then
                                                Dim tmpPt1 As New PointDouble
                                                Dim tmpPt2 As New PointDouble
                                                typicalEntity.GetBegEndPoint(tmpPt1, tmpPt2)
                                                maxDis = GraphicsMathLib.ComponentMath.GetPtToLine(tmpPt1, tmpPt2, lineGraphyPt2)
                                            End If
                                        End If
                                    Next
                                    ' The second end moves from lineGraphyPt2 by the far-side
                                    ' distance of the accepted candidate.
                                    endNewPoint = GraphicsMathLib.ComponentMath.GetExtendPt(lineGraphyPt2, lineAngle, maxDis)
                                    GoTo OtherPlanDirectRule3Over_Label
                                End If
                            End If
                        End If
                    End If
                Next
            End If
OtherPlanDirectRule3Over_Label:
            If ComponentMath.IsPtDblNothing(endNewPoint) = True Then
                endNewPoint = lineGraphyPt2
            End If
        Else
            endNewPoint = lineGraphyPt2
        End If
        ' The result runs from the first end to the second, each either kept or moved by the rules
        ' above.
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(begNewPoint, endNewPoint)
    End Function

    ''' <summary>
    ''' True only when curPt coincides with an end of crossGirder's line and crossGirder's third
    ''' GetGriderHeight output is at least girderHeight. A crossing girder that merely passes
    ''' through the point gives False.
    ''' </summary>
    Public Shared Function IsThreeGirderSameEndPoint(ByVal girder As Element, ByVal crossGirder As Element, ByVal girderHeight As Integer, ByVal curPt As PointDouble) As Boolean
        '这里需要考虑宽度相等
        Dim girderLineGraphyPt1 As New PointDouble
        Dim girderLineGraphyPt2 As New PointDouble
        ' Only crossGirder's line is read, and its two end points are compared with curPt by
        ' IsSamePoint.
        MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder).GetBegEndPoint(girderLineGraphyPt1, girderLineGraphyPt2)
        If ComponentMath.IsSamePoint(curPt, girderLineGraphyPt1) OrElse ComponentMath.IsSamePoint(curPt, girderLineGraphyPt2) Then
            Dim girderBeginAbsoluteHeight As Integer = 0
            Dim girderEndAbsoluteHeight As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, crossGirder, girderBeginAbsoluteHeight, girderEndAbsoluteHeight, m_app)
            ' For girderHeight 500, a crossing girder whose third slot is 500 or 600 gives True,
            ' and one at 450 gives False.
            If girderBeginAbsoluteHeight >= girderHeight Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' This compares the direction angles of the two elements' lines about their intersection
    ''' point, not their sizes. It is True only when curElem's folded angle is strictly larger. A
    ''' missing line on either side, or a line graphy that reports positive area, gives False.
    ''' </summary>
    Public Shared Function IsBigger(ByVal curElem As Element, ByVal otherElem As Element) As Boolean
        Dim singleElemParams As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curElem)
        If singleElemParams Is Nothing OrElse singleElemParams.CalcArea > 0 Then
            Return False
        End If
        Dim colLineParam1 As New PointDouble
        Dim colLineParam2 As New PointDouble
        singleElemParams.GetBegEndPoint(colLineParam1, colLineParam2)

        Dim singleElemParams1 As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, otherElem)
        If singleElemParams1 Is Nothing OrElse singleElemParams1.CalcArea > 0 Then
            Return False
        End If
        Dim colLineParam3 As New PointDouble
        Dim colLineParam4 As New PointDouble
        singleElemParams1.GetBegEndPoint(colLineParam3, colLineParam4)

        ' Each line's angle is taken between centerPt and whichever end of that line is not at
        ' centerPt, so an end lying on the intersection does not give a zero-length segment.
        Dim centerPt As PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(colLineParam1, colLineParam2, colLineParam3, colLineParam4)


        ' centerPt, from the line above, is where GetTowLineIntersecPt places the crossing of the
        ' two lines, and both angles below are measured against it.
        Dim angle1 As Double = 0
        If GraphicsMathLib.ComponentMath.IsSamePoint(colLineParam1, centerPt) = True Then
            ' The angles here come from MathClass.GetLineAngle, not ComponentMath.GetLineAngle,
            ' with the line's far end first and centerPt second.
            angle1 = MathClass.GetLineAngle(colLineParam2, centerPt)
        Else
            angle1 = MathClass.GetLineAngle(colLineParam1, centerPt)
        End If
        ' Angles are folded below 180 so a direction and its reverse compare equal: 250 becomes
        ' 70, and 400 becomes 40. Each fold is applied once.
        If angle1 >= 360 Then
            angle1 -= 360
        End If
        If angle1 >= 180 Then
            angle1 -= 180
        End If

        ' angle2 is derived for otherElem exactly as angle1 was for curElem, including the same
        ' folds.
        Dim angle2 As Double = 0
        If GraphicsMathLib.ComponentMath.IsSamePoint(colLineParam3, centerPt) = True Then
            angle2 = MathClass.GetLineAngle(colLineParam4, centerPt)
        Else
            angle2 = MathClass.GetLineAngle(colLineParam3, centerPt)
        End If
        If angle2 >= 360 Then
            angle2 -= 360
        End If
        If angle2 >= 180 Then
            angle2 -= 180
        End If

        ' Equal folded angles give False, so two collinear lines never count as bigger than each
        ' other.
        If angle1 > angle2 Then
            ' Worked cases: folded angles 150 and 120 give True; 30 and 120 give False; 90 and 90
            ' give False.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sorts every element found around the girder into named buckets by type and by the class name
    ''' from GetComponentClassName. The girder itself is never bucketed. An element can sit in more
    ''' than one bucket, and names that match no case are dropped.
    ''' </summary>
    Public Shared Sub GetAllGirderInterElems(ByVal doc As Document, ByVal girder As Element, ByRef colGirderInterParam As Collection)
        ' All candidates come from one box search around the girder in doc. The three False flags
        ' are passed as given.
        Dim colAllElem As List(Of Element) = CPTCalc.Intersect.GetAllIntersectElemInBox(doc, girder, False, False, False)
        ' The ByRef argument is replaced with a new Collection, so anything the caller held there
        ' before is dropped.
        colGirderInterParam = New Collection
        ' Forty-three bucket collections are created fresh on every call, and each is added to
        ' colGirderInterParam under its own key at the end.
        Dim colAPP3 As New Collection
        Dim colAPP2 As New Collection
        Dim colGT As New Collection
        Dim colCrossPole As New Collection
        Dim colCrossPlat As New Collection
        Dim colQiang As New Collection
        Dim colMS As New Collection
        Dim colAllBeam As New Collection
        Dim colBranchWall As New Collection
        Dim colTreadBoard As New Collection
        Dim colCrossQFG As New Collection
        Dim colWall As New Collection
        Dim colFloorEdge As New Collection
        Dim colRailing As New Collection
        Dim colCircularColumn As New Collection
        Dim colRailingFitting As New Collection
        Dim colRailingDetAndPanel As New Collection
        Dim colWindow As New Collection
        Dim colFloorPlateDrainage As New Collection
        Dim colPanel As New Collection
        Dim colUprightRod As New Collection
        Dim colRailingUprightRodAndPost As New Collection
        Dim colHandrailBracket As New Collection
        Dim colWaterDrainage As New Collection
        Dim colWHDB As New Collection
        Dim colICMS As New Collection
        Dim colYlG As New Collection
        Dim colPost As New Collection
        Dim colLtG As New Collection
        Dim colBjZbG As New Collection
        Dim colWtG As New Collection
        Dim colLtQxQdG As New Collection
        Dim colLtKpG As New Collection
        Dim colTLFsG As New Collection
        Dim colStairinSricDivision As New Collection
        Dim colCAD As New Collection
        Dim colTLG As New Collection
        Dim colSCTLG As New Collection
        Dim colDSG As New Collection
        Dim colSDG As New Collection
        Dim colZJG As New Collection
        Dim colZTG As New Collection
        Dim colZDG As New Collection

        Dim elem As Element
        ' When the intersect search returns Nothing, all buckets stay empty, but they are still
        ' added below.
        If colAllElem IsNot Nothing Then
            For Each elem In colAllElem
                ' Ids are compared as integers, so the girder never lands in any bucket.
                If elem.Id.IntegerValue = girder.Id.IntegerValue Then '屋面梁不能与本身相交
                    Continue For
                End If
                ' Stair landings and runs are bucketed by type before the name lookup and never
                ' reach it. Runs share colRailingFitting with elements whose name is
                ' colRailingFitting.
                If TypeOf elem Is StairsLanding = True Then
                    colStairinSricDivision.Add(elem)
                ElseIf TypeOf elem Is StairsRun = True Then
                    colRailingFitting.Add(elem)
                Else
                    ' A slab edge is dropped entirely when its parameter '标高起点/终点' is missing or
                    ' holds neither '起点' nor '终点'. One that passes is added here and still goes
                    ' through the name lookup below, so it can land in a second bucket.
                    If TypeOf elem Is SlabEdge = True Then
                        Dim startOrEndProperty As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, "标高起点/终点")
                        If startOrEndProperty Is Nothing Then
                            Continue For
                        End If
                        If startOrEndProperty <> "起点" AndAlso startOrEndProperty <> "终点" Then
                            Continue For
                        End If
                        colFloorPlateDrainage.Add(elem)
                    End If
                    ' The class name decides the bucket. A name that matches no Case adds the
                    ' element nowhere, apart from the slab-edge bucket above.
                    Dim elemName As String = MemoryProperDataClass.GetComponentClassName(elem, doc, "标高起点/终点")
                    ' Select Case compares strings exactly under VB's default Option Compare
                    ' Binary, so a name that differs in case or spacing matches no Case.
                    Select Case elemName
                        Case "楼板", "墙"
                            ' Names in this Case go into two buckets, colCrossPole and colGT. The
                            ' end searches read colCrossPole for pole areas.
                            colCrossPole.Add(elem)
                            colGT.Add(elem)
                        Case "colCrossPlat"
                            colGT.Add(elem)
                            colCrossPlat.Add(elem)
                        Case "楼板边"
                            colQiang.Add(elem)
                        ' Both names here add the element to colTreadBoard and colMS.
                        Case "顶部扶手", "圆形结构柱"
                            colTreadBoard.Add(elem)
                            colMS.Add(elem)
                        Case "扶手连接件", "扶手嵌板"
                            colTreadBoard.Add(elem)
                        Case "普通窗", "格栅窗", "嵌板", "常规-扶手立杆"
                            ' Elements in category -2000123 are left out of both colAllBeam and
                            ' colCrossQFG, even when the name matches.
                            If elem.Category IsNot Nothing AndAlso elem.Category.Id.IntegerValue = -2000123 Then
                                ' Continue For skips only the rest of this element. The Select is
                                ' the last statement in the loop body, so nothing else is lost for
                                ' it.
                                Continue For
                            End If
                            colAllBeam.Add(elem)
                            ' colCrossQFG, which the end searches read as their candidate list, is
                            ' filled from this Case and from the colWaterDrainage Case.
                            colCrossQFG.Add(elem)
                        Case "colWaterDrainage"
                            colWaterDrainage.Add(elem)
                            colCrossQFG.Add(elem)
                        Case "双柱"
                            ' colLtG receives every such element, but colBjZbG receives only those
                            ' whose host exists and is not this girder. The same host rule applies
                            ' to colLtQxQdG and to the colLtKpG case.
                            colLtG.Add(elem)
                            ' GetComponentHost resolves the host in m_doc, not in the doc
                            ' argument.
                            Dim hostElem As Element = GetComponentHost(elem)
                            If hostElem Is Nothing OrElse hostElem.Id = girder.Id Then
                                Continue For
                            End If
                            colBjZbG.Add(elem)
                        Case "常规-栏杆扶手"
                            ' The host is looked up before colWtG is added to, but colWtG takes
                            ' the element whatever the host check finds.
                            Dim hostElem As Element = GetComponentHost(elem)
                            colWtG.Add(elem)
                            If hostElem Is Nothing OrElse hostElem.Id = girder.Id Then
                                Continue For
                            End If
                            colLtQxQdG.Add(elem)
                        Case "扶手托架"
                            ' Filled regions are kept out of this bucket, and also out of
                            ' colRailingUprightRodAndPost.
                            If TypeOf elem Is FilledRegion Then
                                Continue For
                            End If
                            colBranchWall.Add(elem)
                        Case "colWindow"
                            colWindow.Add(elem)
                        Case "colPost"
                            colPost.Add(elem)
                        Case "B型-坡道挡板"
                            colPanel.Add(elem)
                        Case "colRailingUprightRodAndPost"
                            If TypeOf elem Is FilledRegion Then
                                Continue For
                            End If
                            colRailingUprightRodAndPost.Add(elem)
                        Case "AS型-立杆"
                            colHandrailBracket.Add(elem)
                        ' colWHDB elements also go into colLtKpG, without the host check that the
                        ' colLtKpG case applies.
                        Case "colWHDB"
                            colWHDB.Add(elem)
                            colLtKpG.Add(elem)
                        Case "colICMS"
                            colICMS.Add(elem)
                        Case "colYlG"
                            colYlG.Add(elem)
                        Case "colLtKpG"
                            Dim hostElem As Element = GetComponentHost(elem)
                            If hostElem Is Nothing OrElse hostElem.Id = girder.Id Then
                                Continue For
                            End If
                            colLtKpG.Add(elem)
                        Case "colWall"
                            colWall.Add(elem)
                        Case "colFloorEdge"
                            colFloorEdge.Add(elem)
                        Case "colRailing"
                            colRailing.Add(elem)
                        Case "colUprightRod"
                            colUprightRod.Add(elem)
                        Case "colAPP2"
                            colAPP2.Add(elem)
                        Case "colCircularColumn"
                            colCircularColumn.Add(elem)
                        Case "colAPP3"
                            colAPP3.Add(elem)
                        Case "colRailingFitting"
                            colRailingFitting.Add(elem)
                        Case "colTLFsG"
                            colTLFsG.Add(elem)
                        Case "colCAD"
                            colCAD.Add(elem)
                        Case "colTLG"
                            colTLG.Add(elem)
                        Case "填充墙", "踢脚"
                            colSCTLG.Add(elem)
                        Case "colDSG"
                            colDSG.Add(elem)
                        Case "colSDG"
                            colSDG.Add(elem)
                        Case "colZJG"
                            colZJG.Add(elem)
                        Case "colZTG"
                            colZTG.Add(elem)
                        Case "colZDG"
                            colZDG.Add(elem)
                        Case "墙底板", "老虎窗底板", "LT型-坡道栏杆", "BJ型-坡道保护带"
                            colRailingDetAndPanel.Add(elem)
                    End Select
                End If
            Next
        End If
        ' Every bucket is added under a fixed key on every call, even when nothing was found, so
        ' callers can read any of these keys with Item. Keys must stay unique, because
        ' Collection.Add throws on a duplicate key. They must also match the strings callers pass
        ' to Item, such as colCrossQFG and colCrossPole.
        colGirderInterParam.Add(colAPP3, "colAPP3")
        colGirderInterParam.Add(colAPP2, "colAPP2")
        colGirderInterParam.Add(colGT, "colGT")
        colGirderInterParam.Add(colCrossPole, "colCrossPole")
        colGirderInterParam.Add(colQiang, "colQiang")
        colGirderInterParam.Add(colMS, "colMS")
        colGirderInterParam.Add(colAllBeam, "colAllBeam")
        colGirderInterParam.Add(colBranchWall, "colBranchWall")
        colGirderInterParam.Add(colTreadBoard, "colTreadBoard")
        colGirderInterParam.Add(colCrossQFG, "colCrossQFG")
        colGirderInterParam.Add(colWaterDrainage, "colWaterDrainage")
        colGirderInterParam.Add(colCrossPlat, "colCrossPlat")
        colGirderInterParam.Add(colWall, "colWall")
        colGirderInterParam.Add(colFloorEdge, "colFloorEdge")
        colGirderInterParam.Add(colRailing, "colRailing")
        colGirderInterParam.Add(colCircularColumn, "colCircularColumn")
        colGirderInterParam.Add(colRailingFitting, "colRailingFitting")
        colGirderInterParam.Add(colRailingDetAndPanel, "colRailingDetAndPanel")
        colGirderInterParam.Add(colWindow, "colWindow")
        colGirderInterParam.Add(colFloorPlateDrainage, "colFloorPlateDrainage")
        colGirderInterParam.Add(colPanel, "colPanel")
        colGirderInterParam.Add(colUprightRod, "colUprightRod")
        colGirderInterParam.Add(colPost, "colPost")
        colGirderInterParam.Add(colRailingUprightRodAndPost, "colRailingUprightRodAndPost")
        colGirderInterParam.Add(colHandrailBracket, "colHandrailBracket")
        colGirderInterParam.Add(colWHDB, "colWHDB")
        colGirderInterParam.Add(colICMS, "colICMS")
        colGirderInterParam.Add(colTLFsG, "colTLFsG")
        colGirderInterParam.Add(colYlG, "colYlG")
        colGirderInterParam.Add(colLtG, "colLtG")
        colGirderInterParam.Add(colBjZbG, "colBjZbG")
        colGirderInterParam.Add(colWtG, "colWtG")
        colGirderInterParam.Add(colLtQxQdG, "colLtQxQdG")
        colGirderInterParam.Add(colLtKpG, "colLtKpG")
        colGirderInterParam.Add(colStairinSricDivision, "colStairinSricDivision")
        colGirderInterParam.Add(colCAD, "colCAD")
        colGirderInterParam.Add(colTLG, "colTLG")
        colGirderInterParam.Add(colSCTLG, "colSCTLG")
        colGirderInterParam.Add(colDSG, "colDSG")
        colGirderInterParam.Add(colSDG, "colSDG")
        colGirderInterParam.Add(colZTG, "colZTG")
        colGirderInterParam.Add(colZJG, "colZJG")
        colGirderInterParam.Add(colZDG, "colZDG")
    End Sub


    ''' <summary>
    ''' Reads the host id from the '主体' parameter and looks the element up in m_doc. A missing or
    ''' empty value gives Nothing.
    ''' </summary>
    Public Shared Function GetComponentHost(ByVal subElem As Element) As Element
        ' The '主体' parameter value is read as text through m_doc. Only a non-empty value goes on
        ' to be parsed as an id.
        Dim str As String = RevitDBOClass.GetProperValue(subElem, m_doc, "主体")
        If str Is Nothing OrElse str.Length = 0 Then
            Return Nothing
        End If
        ' CInt parses the text: a non-numeric value throws InvalidCastException, and fractional
        ' text is rounded to a whole id. GetElement returns Nothing for an id that is not in
        ' m_doc.
        Dim id As ElementId = New ElementId(CInt(str))
        Return m_doc.GetElement(id)
    End Function

End Class
