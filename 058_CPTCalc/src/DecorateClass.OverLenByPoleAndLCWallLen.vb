' Measures where a girder's lines meet nearby columns, walls and other girders. CalcOverLenByPole
' sums the length of girder line cut by each column outline, using GetOverLenByPole. It also
' collects those outlines as an array of the kind CalcLCWallLen takes as Poleobjs, where they are
' used to drop wall crossings that lie wholly inside a column. CalcLCWallLen totals the lengths
' where the current element's line crosses wall outlines. CalcPoleWallGirderArea clips a girder
' side line against column, wall and girder footprints, groups the pieces by elevation and adds
' their weighted lengths into three totals. Each routine records the Id of every element it counts
' in col3DCheckId, keyed by the Id's string, so an Id is stored once across calls that share the
' collection.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Imports GraphicsMathLib
Imports ComponentLib
Imports CadLib

Imports CadLib.CADCommonDll
Imports CadLib.CADGeometry
Imports CadLib.Draw2DHelper
Imports CadLib.Point
Imports CadLib.DrawBasicHelper
Imports CadLib.DrawMathHelper
Imports CadLib.MathAlg
Imports CadLib.CadDraw
Imports CadLib.TypeAndShape

Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass

Imports System.Math
Imports ElevationLib.ElevaltionDimensions
Imports ElevationLib.ElevationConstruct
Imports ElevationLib.MemoryProperDataClass

Imports CptLib.Judgement


Partial Public Class DecorateClass
 Inherits BaoWenDecorateBase

 ''' <summary>
 ''' 计算柱子与梁相交的长度
 ''' </summary>
 Private Function CalcOverLenByPole(colCrossPole As Collection, girderElem As Element, upheight As Double, downheight As Double, ByRef PoleObj() As GraphicsBlock, ByRef col3DCheckId As Collection) As Double
  ' Either guard returns zero and leaves PoleObj and col3DCheckId untouched.
  If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
   Return 0
  End If

  If girderElem Is Nothing Then
   Return 0
  End If

  Dim totalLen As Integer = 0
  GetComponentLineGraphy(m_doc, m_app, girderElem)

  Dim judge As New Judgement
  For Each poleElem As Element In colCrossPole
   '构造柱不计算
   If judge.IsGZZ(m_doc, poleElem) Then
    Continue For
   End If

   ' Each overlap is measured against CurGraphy. A column that does not reach it yields 0 and adds
   ' neither an Id nor an outline.
   Dim overLen As Integer = GetOverLenByPole(poleElem, CurGraphy)
   If overLen = 0 Then
    Continue For
   End If

   ' VB Collection.Add throws on a duplicate key, so the key is checked first. The Id is stored as
   ' an Integer item under its string key.
   If Not col3DCheckId.Contains(poleElem.Id.IntegerValue.ToString) Then
    col3DCheckId.Add(poleElem.Id.IntegerValue, poleElem.Id.IntegerValue.ToString)
   End If

   totalLen = totalLen + overLen

   ' PoleObj grows by one slot per counted column. Nothing becomes a one-element array, and an
   ' array of length 2 is re-dimensioned to upper bound 2, giving length 3 with the old entries
   ' kept.
   If PoleObj Is Nothing Then
    ReDim PoleObj(0)
   Else
    ReDim Preserve PoleObj(PoleObj.Length)
   End If

   Dim poleGraphy As GraphicsBlock = Nothing
   GetComponentAreaGraphy(m_doc, m_app, poleElem, poleGraphy)
   ' The new last slot receives this column's outline, which is fetched again here.
   PoleObj(PoleObj.Length - 1) = poleGraphy
  Next

  Return totalLen
 End Function

 ''' <summary>
 ''' 计算单个柱子与线段相交的长度
 ''' </summary>
 Private Function GetOverLenByPole(pelm As Element, obj As GraphicsBlock) As Integer
  ' The column outline is intersected with obj. LineArea writes the crossing coordinates into
  ' colPoints as x1, y1, x2, y2 at one-based positions 1 to 4.
  Dim poleGraphy As GraphicsBlock = Nothing
  GetComponentAreaGraphy(m_doc, m_app, pelm, poleGraphy)

  Dim colPoints As New Collection
  Dim crossType As Integer = ComponentMath.LineArea(obj, poleGraphy, colPoints)
  ' A result of 0 means no crossing, so the column contributes nothing.
  If crossType = 0 Then
   Return 0
  ElseIf crossType = 1 Then
   ' For a single crossing, the length is the distance between the two points, rounded by CInt;
   ' for example, (0,0) and (300,400) give 500.
   Return CInt(CadLib.MathClass.CalcDistance(CDbl(colPoints(1)), CDbl(colPoints(2)), CDbl(colPoints(3)), CDbl(colPoints(4))))
  ElseIf TypeOf poleGraphy Is EllipseBlock Then
   ' For other crossing kinds, an elliptical column counts its full bounding-box width along X, so
   ' an ellipse whose box spans 400 in X yields 400 whatever the crossing points are.
   Return CInt(poleGraphy.DblMbr.XMax - poleGraphy.DblMbr.XMin)
  Else
   ' Any other outline falls back to the distance between the first two recorded points.
   Return CInt(CadLib.MathClass.CalcDistance(CDbl(colPoints(1)), CDbl(colPoints(2)), CDbl(colPoints(3)), CDbl(colPoints(4))))
  End If
 End Function

 ''' <summary>
 ''' 计算与梁相交的墙的长度
 ''' </summary>
 Public Sub CalcLCWallLen(colCrossWall As Collection, girderElem As Element, ByRef TWallLen As Integer, Poleobjs() As GraphicsBlock, ByRef col3DCheckId As Collection)
  ' On these early exits TWallLen keeps whatever value the caller passed in; past them it is reset
  ' to 0.
  If girderElem Is Nothing OrElse colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
   Exit Sub
  End If

  TWallLen = 0
  Dim girderLine As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girderElem)
  Dim girderWidth As Double = 0
  Dim girderHeight As Integer = 0
  ' Only the girder width is used below, as the band width when testing whether a parallel wall
  ' sits under the girder.
  GetGriderHeight(m_doc, girderElem, girderHeight, girderWidth, m_app)

  Dim colPoints As New Collection
  Dim elevationX As Double = 0
  Dim elevationY As Double = 0
  ' The elevation range of curEle, not of girderElem, decides which walls are vertically in reach.
  GetComponentElevation(m_doc, curEle, elevationX, elevationY)

  Dim girderAreaGraphy As GraphicsBlock = ConstructGirderAreaObj(girderElem)
  ' Without a girder footprint no overlap test is possible, so nothing is counted.
  If girderAreaGraphy Is Nothing Then
   Exit Sub
  End If

  Dim curLine As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curEle)

  For Each wallElem As Element In colCrossWall
   Dim wallUp As Double = 0
   Dim wallDown As Double = 0
   GetWallAbsoluteUDHeight(m_doc, wallElem, wallUp, wallDown)

   Dim mutilPlyNums As Integer = 0
   '如果不相交，则跳过
   If Not IsCross(elevationX, elevationY, wallUp, wallDown, mutilPlyNums) Then
    ' Walls whose absolute top and bottom do not meet curEle's elevation range are ignored.
    Continue For
   End If

   Dim wallAreaGraphy As GraphicsBlock = ConstructWallAreaObj(wallElem)
   Dim wallLocation As GraphicsBlock = Nothing
   GetLocationGraphy(m_doc, m_app, wallElem, wallLocation)

   ' A wall running parallel to CurGraphy is skipped before any geometry is built.
   If LayerObjectClass.IsParallelObj(wallLocation, CurGraphy) Then
    Continue For
   End If

   '平行且在梁下的墙不计算
   If TypeOf girderLine Is PolyLineBlock Then
    ' Parallelism is judged on the first segment of each polyline. If IsAnGirder then places the
    ' wall, with its type thickness, within the girder width band, the wall is skipped; the arc
    ' branch does the same for parallel arcs.
    If TypeOf wallLocation Is PolyLineBlock AndAlso ComponentMath.IsParallel(CType(girderLine, PolyLineBlock).ps(0), CType(girderLine, PolyLineBlock).ps(1), CType(wallLocation, PolyLineBlock).ps(0), CType(wallLocation, PolyLineBlock).ps(1)) Then
     Dim wallPly As Integer = CInt(GetWallPlyByType(m_doc, wallElem))
     If IsAnGirder(wallLocation, wallPly, girderLine, CInt(girderWidth)) Then
      Continue For
     End If
    End If
   ElseIf TypeOf wallLocation Is ArcBlock AndAlso ComponentMath.IsArcParallel(CType(girderLine, ArcBlock), CType(wallLocation, ArcBlock)) Then
    Dim wallPly As Integer = CInt(GetWallPlyByType(m_doc, wallElem))
    If IsAnGirder(wallLocation, wallPly, girderLine, CInt(girderWidth)) Then
     Continue For
    End If
   End If

   ' From here on, wallLocation holds the graphic from GetWallGraphy rather than the location
   ' line, and the crossing is taken against it.
   wallLocation = GetWallGraphy(wallElem)
   If wallLocation Is Nothing Then
    Continue For
   End If

   colPoints.Clear()
   ' Four coordinates are needed to form the two crossing end points used below.
   If ComponentMath.LineArea(curLine, wallLocation, colPoints) > 0 AndAlso colPoints.Count >= 4 Then
    Dim crossGraphy As GraphicsBlock = Nothing
    If TypeOf curLine Is PolyLineBlock Then
     ' A straight current line gives a straight crossing piece between the two points.
     crossGraphy = LayerObjectClass.ConstructGraphy(New PointDouble(CDbl(colPoints(1)), CDbl(colPoints(2))), New PointDouble(CDbl(colPoints(3)), CDbl(colPoints(4))))
    ElseIf TypeOf curLine Is ArcBlock Then
     Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(curLine.DblMbr)
     Dim radius As Double = ComponentMath.GetRadiusByMbr(curLine.DblMbr)
     Dim begAngle As Double = 0
     Dim endAngle As Double = 4
     ' For an arc, the piece lies on the circle derived from curLine's bounding box. Its start and
     ' end angles come from the two crossing points, truncated to integers here, measured with
     ' girderLine.
     LayerObjectClass.GetBegEndPtAngle(New PointDouble(CInt(colPoints(1)), CInt(colPoints(2))), New PointDouble(CInt(colPoints(3)), CInt(colPoints(4))), girderLine, begAngle, endAngle)
     crossGraphy = LayerObjectClass.ConstructGraphy1(originPt, radius, begAngle, endAngle)
    End If

    ' The crossing counts only when the girder and wall footprints overlap, and then only when
    ' IsOverGraphy1 fails for them or the crossing piece does not lie on the wall outline's path.
    If Not crossGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy(girderAreaGraphy, wallAreaGraphy) Then
     If Not OverlayClass.IsOverGraphy1(girderAreaGraphy, wallAreaGraphy) OrElse Not OverlayClass.IsOnObjPath(wallAreaGraphy, crossGraphy) Then
      Dim poleIndex As Integer = 0
      '被柱子包含的部分不计算
      If Not Poleobjs Is Nothing Then
       ' The loop exits at the first column outline that fully contains the crossing piece; if
       ' none does, poleIndex ends equal to the array length.
       For poleIndex = 0 To Poleobjs.Length - 1
        If LayerObjectClass.IsFullContain(Poleobjs(poleIndex), crossGraphy) Then
         Exit For
        End If
       Next
       ' A poleIndex below the length therefore means a containing column was found. With an empty
       ' array the loop never runs, poleIndex stays 0 and nothing is skipped.
       If poleIndex < Poleobjs.Length Then
        Continue For
       End If
      End If

      ' The length is the straight distance between the end points, even for arcs, and is rounded
      ' by CInt before being stored as a Double.
      Dim crossLen As Double = CInt(ComponentMath.CalcDistance(CDbl(colPoints(1)), CDbl(colPoints(2)), CDbl(colPoints(3)), CDbl(colPoints(4))))
      ' Crossings that round to 0, such as 0.4, are dropped, while 240.6 becomes 241 and is added.
      If Not crossLen < 1 Then
       TWallLen = CInt(TWallLen + crossLen)
       If Not col3DCheckId.Contains(wallElem.Id.IntegerValue.ToString) Then
        col3DCheckId.Add(wallElem.Id.IntegerValue, wallElem.Id.IntegerValue.ToString)
       End If
      End If
     End If
    End If
   End If
  Next
 End Sub

 ''' <summary>
 ''' 计算与梁侧线相交的柱、墙和梁的面积
 ''' </summary>
 Private Sub CalcPoleWallGirderArea(girderElem As Element, girderSideLine As GraphicsBlock, colCrossPole As Collection, colCrossWall As Collection, colCrossGirder As Collection, ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, ByRef col3DCheckId As Collection)
  ' The routine runs if at least one of the three collections has items.
  If Not ((Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0)) Then
   Exit Sub
  End If

  Dim elevationX As Double
  Dim elevationY As Double
  GetComponentElevation(m_doc, curEle, elevationX, elevationY)

  ' Each entry pairs one clipped piece of girderSideLine with the heights and element it came
  ' from, so pieces can be grouped by elevation later.
  Dim colGraphies As New List(Of LevelLineGraphy)

  '处理柱子，柱子的处理方式就是将相交部分都计算上
  If (Not colCrossPole Is Nothing) AndAlso (colCrossPole.Count > 0) Then

   For Each elem As Element In colCrossPole
    Dim upheight As Integer = 0
    Dim downheight As Integer = 0
    GetPoleAbsoluteUDHeight(m_doc, elem, upheight, downheight)

    '构件高差
    Dim deltXZ As Double = 0.0

    '如果不相交，则跳过
    If Not IsCross(upheight, downheight, elevationX, elevationY, deltXZ) Then
     ' Here the column heights are passed before the current element's elevations, the reverse of
     ' the order used in the wall and girder calls.
     Continue For
    End If

    '柱子外轮廓
    Dim polegraphy As GraphicsBlock = Nothing
    GetComponentAreaGraphy(m_doc, m_app, elem, polegraphy)
    If Not polegraphy Is Nothing Then
     '相交
     Dim obj2() As GraphicsBlock = Nothing
     ' GetOverObj1Graphy returns in obj2 the parts of girderSideLine that overlap the column
     ' outline, and each part becomes its own entry.
     GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, polegraphy, obj2)
     If Not obj2 Is Nothing Then
      For Each eachGraphy As GraphicsBlock In obj2
       Dim levelGraphy As New LevelLineGraphy
       levelGraphy.lineGraphy = eachGraphy
       levelGraphy.upheight = upheight
       levelGraphy.downheight = downheight
       levelGraphy.elem = elem
       colGraphies.Add(levelGraphy)
      Next
     End If
    End If
   Next

  End If

  Dim judge As New Judgement

  '处理墙
  If (Not colCrossWall Is Nothing) AndAlso (colCrossWall.Count > 0) Then

   For Each wallElem As Element In colCrossWall
    If Not TypeOf wallElem Is Wall Then
     Continue For
    End If

    Dim upheight As Integer = 0
    Dim downheight As Integer = 0
    GetWallAbsoluteUDHeight(wallElem.Document, wallElem, upheight, downheight)

    Dim mutilPlyNums As Integer = 0
    '如果不相交，则跳过
    If Not IsCross(elevationX, elevationY, upheight, downheight, mutilPlyNums) Then
     Continue For
    End If

    Dim wallLine As GraphicsBlock = GetWallMidlineObj(wallElem)
    Dim colTWall As New Collection
    Dim colIntersect As List(Of Element) = Nothing
    ' For single or selected-component runs, only walls directly intersecting this one are
    ' fetched. Otherwise every element in its bounding box is fetched, and only those judged
    ' IsTWall are kept for extending the midline.
    If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
     colIntersect = Intersect.GetIntersectElementWithoutExpend(m_doc, wallElem, GetType(Wall), BuiltInCategory.OST_Walls)
    Else
     colIntersect = Intersect.GetAllIntersectElemInBox(wallElem.Document, wallElem, False, False, False)
    End If

    If Not colIntersect Is Nothing Then
     For Each interElem As Element In colIntersect
      If judge.IsTWall(m_doc, interElem) Then
       colTWall.Add(interElem)
      End If
     Next
    End If

    '延伸墙的定位线
    wallLine = GetExtendWallLocation(wallLine, wallElem, colTWall)
    ' A null extended line means the wall cannot be placed, so it adds nothing.
    If wallLine Is Nothing Then
     Continue For
    End If

    Dim wallPly As Double = GetWallPlyByType(m_doc, wallElem)
    ' The wall footprint is built around the extended midline using half the type thickness,
    ' rounded to an integer; a thickness of 250 gives 125.
    Dim wallAreaGraphy As GraphicsBlock = GetAreaObj(wallLine, CInt(wallPly / 2))
    If wallAreaGraphy Is Nothing Then
     Continue For
    End If

    '相交
    Dim obj2() As GraphicsBlock = Nothing
    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, wallAreaGraphy, obj2)
    If Not obj2 Is Nothing Then
     For Each eachGraphy As GraphicsBlock In obj2
      Dim levelGraphy As New LevelLineGraphy
      levelGraphy.lineGraphy = eachGraphy
      levelGraphy.upheight = upheight
      levelGraphy.downheight = downheight
      levelGraphy.elem = wallElem
      colGraphies.Add(levelGraphy)
     Next
    End If
   Next

  End If

  '处理梁
  If (Not colCrossGirder Is Nothing) AndAlso (colCrossGirder.Count > 0) AndAlso (Not girderElem Is Nothing) Then

   For Each otherGirder As Element In colCrossGirder
    ' The girder being processed may appear among its own crossings, so it is compared by Id and
    ' left out.
    If otherGirder.Id.IntegerValue = girderElem.Id.IntegerValue Then
     Continue For
    End If

    Dim upheight As Integer = 0
    Dim downheight As Integer = 0
    ' This helper takes the bottom height before the top, so downheight is passed first.
    GetQFAbsoluteUDHeight(m_doc, m_app, otherGirder, downheight, upheight)

    Dim mutilPlyNums As Integer = 0
    '如果不相交，则跳过
    If Not IsCross(elevationX, elevationY, upheight, downheight, mutilPlyNums) Then
     Continue For
    End If

    Dim girderGraphy As GraphicsBlock = ConstructGirderAreaObj(otherGirder)
    If girderGraphy Is Nothing Then
     Continue For
    End If

    '相交
    Dim obj2() As GraphicsBlock = Nothing
    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine, girderGraphy, obj2)
    If Not obj2 Is Nothing Then
     For Each eachGraphy As GraphicsBlock In obj2
      Dim levelGraphy As New LevelLineGraphy
      levelGraphy.lineGraphy = eachGraphy
      levelGraphy.upheight = upheight
      levelGraphy.downheight = downheight
      levelGraphy.elem = otherGirder
      colGraphies.Add(levelGraphy)
     Next
    End If
   Next

  End If

  '所有的墙柱图层按照楼层进行分组排序
  '未定高层与指定高层分组排序
  Dim newcolGraphiesOrderByLevel As List(Of List(Of LevelLineGraphy)) = OrderLineGraphysByElevation(colGraphies)

  ' Each parameter code is stored with itself as key, and the four groups are passed together to
  ' GetOrderObjParamWithoutRepeat.
  Dim colLevelParam As New Collection
  colLevelParam.Add(AN(6850), AN(6850)) '台阶面积
  colLevelParam.Add(AN(6860), AN(6860)) '台阶外表面积
  colLevelParam.Add(AN(3334), AN(3334)) '墙体面积

  Dim colGirderParam As New Collection
  colGirderParam.Add(AN(4468), AN(4468)) 'ElementPropEnum.HunningTuMuLiang  全翻模梁侧模
  colGirderParam.Add(AN(4478), AN(4478)) 'ElementPropEnum.HunningTuMuLiangWB  全翻模梁外侧模

  Dim colPoleWallParam As New Collection
  colPoleWallParam.Add(AN(3206), AN(3206)) '柱子面积
  colPoleWallParam.Add(AN(6780), AN(6780)) '剪力墙侧立面模板
  colPoleWallParam.Add(AN(6788), AN(6788)) '剪力墙侧面粗砂面模板
  colPoleWallParam.Add(AN(6798), AN(6798)) '剪力墙单侧面粗砂面模板

  Dim colSheQiangParam As New Collection
  colSheQiangParam.Add(AN(4488), AN(4488)) '生墙模板-侧立面模板  露台挡板侧模
  colSheQiangParam.Add(AN(4500), AN(4500)) '露台挡板外侧模


  '处理墙柱
  If Not newcolGraphiesOrderByLevel Is Nothing Then
   For Each eachcolGraphiesOrderByLevel As List(Of LevelLineGraphy) In newcolGraphiesOrderByLevel
    If eachcolGraphiesOrderByLevel.Count = 0 Then
     Continue For
    End If

    '相同高差的构件线段
    Dim eachcolGraphy As New Collection
    ' Each piece is flattened into four consecutive items: graphic, top, bottom and element Id,
    ' the layout GetOrderObjParamWithoutRepeat receives.
    For Each eachGraphy As LevelLineGraphy In eachcolGraphiesOrderByLevel
     eachcolGraphy.Add(eachGraphy.lineGraphy)
     eachcolGraphy.Add(eachGraphy.upheight)
     eachcolGraphy.Add(eachGraphy.downheight)
     eachcolGraphy.Add(eachGraphy.elem.Id.IntegerValue)
    Next

    Dim obj As Collection = Nothing
    '对一组构件的平板进行计算
    GetOrderObjParamWithoutRepeat(girderSideLine, colLevelParam, colGirderParam, colPoleWallParam, colSheQiangParam, eachcolGraphy, obj)

    '构件类型，表示标记，对象
    If Not obj Is Nothing AndAlso obj.Count > 0 Then
     ' The result is read with the same stride of four: graphic at index, top and bottom at
     ' index+1 and index+2, and element Id at index+3.
     For index As Integer = 1 To obj.Count Step 4
      ' An Id of 0 or a missing graphic leaves nothing to classify, so the entry is skipped.
      If obj(index + 3) = 0 Then
       Continue For
      End If

      If obj.Item(index) Is Nothing Then
       Continue For
      End If

      Dim elemType As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(obj.Item(index + 3)))), m_doc, KeyStr.ChengQiang)
      Dim mutilPlyNums As Integer = 0
      ' IsCross also yields mutilPlyNums, which multiplies the piece length; a piece 600 long with
      ' mutilPlyNums 2 adds 1200.
      If Not (IsCross(elevationX, elevationY, obj.Item(index + 1), obj.Item(index + 2), mutilPlyNums)) Then
       Continue For
      End If

      ' The pole test comes before main girder and wall, so a type matching several of them counts
      ' once, and other types add no area. The ByRef totals are added to, not reset, so any
      ' starting value carries through.
      If judge.IsPole(elemType) = True Then
       poleArea = poleArea + CType(obj.Item(index), GraphicsBlock).CalcLen * mutilPlyNums
      ElseIf judge.IsMainGirder(elemType) = True Then
       girderArea = girderArea + CType(obj.Item(index), GraphicsBlock).CalcLen * mutilPlyNums
      ElseIf judge.IsWall(elemType) = True Then
       wallArea = wallArea + CType(obj.Item(index), GraphicsBlock).CalcLen * mutilPlyNums
      End If

      ' The Id is recorded even when the type matched none of the three kinds.
      If Not col3DCheckId.Contains(obj.Item(index + 3).ToString) Then
       col3DCheckId.Add(obj.Item(index + 3), obj.Item(index + 3).ToString)
      End If
     Next
    End If

   Next
  End If
 End Sub
End Class
