' Computes how much of a girder-like element's plan area is left after subtracting overlapping
' components, and provides helpers that find a windowsill's host wall thickness, test whether a
' wall encloses the current element, and forward door and window length calculation. CalcWallArea
' builds the current element's area graph from curEle and its absolute bottom and top heights. It
' then gathers overlapping cross girders, boards, side girders, walls, load-transfer elements and
' supplied pole objects into OverObjClass records holding a graph, up and down heights and an
' element id. Those records are de-duplicated against the element itself, and each qualifying
' record's area is subtracted. Several steps read the shared fields curEle, upHeight, downHeight
' and colWall.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass


Partial Public Class QFGGirderClass
  Inherits BaseGraphy

  ''' <summary>
  ''' Returns the plan area of curEle minus the areas of components that overlap it in plan and
  ''' whose height span contains curEle's bottom height bh1. Any of the collections except
  ''' colCrossLB may be Nothing or empty, in which case that category is skipped.
  ''' </summary>
  Private Function CalcWallArea(poleAreaObjParam As Collection, colCrossGirder As Collection, colCrossBoard As Collection, colSideGirder As Collection, colCrossWall As Collection, colCrossLB As Collection) As Double
    ' With no area graph for the element there is nothing to measure, so the result is 0.
    Dim curGraph As GraphicsBlock = ConstructGirderAreaObj(curEle)
    If curGraph Is Nothing Then Return 0
    Dim bh1 As Double = 0 '高
    Dim uh As Double = 0 '上口高
    ' The fourth argument receives the bottom height and the fifth the top height, so bh1 is the
    ' bottom and uh is the top, matching objs further down.
    Call GetQFAbsoluteUDHeight(m_doc, m_app, curEle, bh1, uh)

    '获取构建的实体
    Dim bottomFace As Face = CalcGeometry3D.GetBottomFace(curEle, False)
    ' The element's solids are merged once here so that each load-transfer element below can be
    ' intersected with and subtracted from a single solid.
    Dim unionSolidGirder As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
    Dim overCol As New Collection
    ' objs describes the element itself and is handed to GetOverObjWithoutRepeat as the reference
    ' record for de-duplication.
    Dim objs As OverObjClass = New OverObjClass
    objs.obj = curGraph
    objs.upHeight = uh
    objs.downHeight = bh1
    objs.id = curEle.Id.IntegerValue
    ' Gross area before any deduction; each accepted overlap lowers it at the end.
    Dim area As Double = curGraph.CalcArea()

    If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
      For Each element As Element In colCrossGirder
        Dim curUpHeight As Integer = 0 '高
        Dim curDownHeight As Integer = 0 '上口高
        Dim curGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, element)
        If Not curGraphy Is Nothing Then
          ' A factor within 0.0001 of 1 uses the absolute heights directly; any other factor
          ' derives the height span from the bounding box instead.
          If Math.Abs(GriderClass.GetGirderXS(curGraphy, element) - 1) < 0.0001 Then
            Call GetQFAbsoluteUDHeight(m_doc, m_app, element, curDownHeight, curUpHeight)
          Else
            ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres, the unit of
            ' uh and bh1.
            Dim bound As BoundingBoxXYZ = element.get_BoundingBox(m_doc.GetElement(element.OwnerViewId))
            Dim topPtZ As Double = bound.Max.Z * 304.8 '构件的模型标高高度
            Dim relHeight As Double = bound.Min.Z * 304.8 '构件的模型标高高度
            Dim centerHeight As Double = (topPtZ + relHeight) / 2 '中点高度

            Dim normGirderHeight As Integer = 0 '原始高度
            Call GetGriderHeight(m_doc, element, normGirderHeight, 0, m_app)
            ' The span is the centre plus or minus half the nominal girder height; assigning to an
            ' Integer rounds the result.
            curUpHeight = centerHeight + normGirderHeight / 2 '起始高度
            curDownHeight = centerHeight - normGirderHeight / 2 '终止高度


            ' The span is shifted so that its top lines up with uh. Example: centre 3000 and
            ' height 600 give 3300 over 2700, and with uh 3500 the shift of 200 gives 3500 over
            ' 2900.
            Dim dis As Double = uh - curUpHeight '门窗比天花板高
            curUpHeight += dis
            curDownHeight += dis
          End If

          ' A cross girder is kept only if its span crosses the element's span and its bottom is
          ' at or below bh1, allowing a 1 mm tolerance.
          If IsCross(uh, bh1, curUpHeight, curDownHeight) Then
            If curDownHeight <= bh1 OrElse Math.Abs(curDownHeight - bh1) < 1 Then
              Dim curGral As GraphicsBlock = ConstructGirderAreaObj(element)
              If Not curGral Is Nothing AndAlso OverlayClass.IsOverGraphy(curGraph, curGral) Then
                ' The final test requires bh1 to lie inside the component's span, and the same
                ' test is applied to every category below.
                If bh1 <= curUpHeight AndAlso bh1 >= curDownHeight Then
                  Dim curBWObj As New OverObjClass
                  curBWObj.obj = curGral
                  curBWObj.upHeight = curUpHeight
                  curBWObj.downHeight = curDownHeight
                  curBWObj.id = element.Id.IntegerValue
                  overCol.Add(curBWObj)
                End If
              End If
            End If
          End If
        End If
      Next
    End If


    If Not colCrossBoard Is Nothing AndAlso colCrossBoard.Count > 0 Then
      For Each element As Element In colCrossBoard
        ' GetBoardXS is called only for boards that are not family instances, before their heights
        ' are read.
        If Not TypeOf (element) Is FamilyInstance Then
          Call BoardClass.GetBoardXS(element.Document, m_app, element, False)
        End If
        Dim curUpHeight As Integer = 0 '高
        Dim curDownHeight As Integer = 0 '上口高
        ' Note the order of the height arguments here: top first, then bottom, the reverse of the
        ' girder height calls.
        Call GetBoardAbsoluteUDHeight(m_doc, element, curUpHeight, curDownHeight)
        If IsCross(uh, bh1, curUpHeight, curDownHeight) Then
          Dim curGraph1 As GraphicsBlock = GetBoardBottomAreaObj(element)
          ' Boards are tested against their bottom face area graph, using IsOverGraphy1 rather
          ' than IsOverGraphy.
          If Not curGraph1 Is Nothing AndAlso OverlayClass.IsOverGraphy1(curGraph, curGraph1) Then
            If bh1 <= curUpHeight AndAlso bh1 >= curDownHeight Then
              Dim boardObjs As New OverObjClass
              boardObjs.obj = curGraph1
              boardObjs.upHeight = curUpHeight
              boardObjs.downHeight = curDownHeight
              boardObjs.id = element.Id.IntegerValue
              overCol.Add(boardObjs)
            End If
          End If
        End If
      Next
    End If

    If Not colSideGirder Is Nothing AndAlso colSideGirder.Count > 0 Then
      For Each element As Element In colSideGirder
        If Not element.Id = curEle.Id Then
          ' Besides curEle itself, only side girders whose Id is greater than curEle's are
          ' considered.
          If element.Id.IntegerValue < curEle.Id.IntegerValue Then Continue For
          Dim curUpHeight As Integer = 0 '高
          Dim curDownHeight As Integer = 0 '上口高
          Dim curGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, element)
          ' colW holds every other side girder plus curEle, and ConstructQFGGirderLocationGraphy
          ' adjusts this girder's location graph against them.
          Dim colW As New Collection
          For Each ele1 As Element In colSideGirder
            If Not ele1.Id.IntegerValue = element.Id.IntegerValue Then
              colW.Add(ele1)
            End If
          Next
          colW.Add(curEle)
          curGraphy = GirderBase.ConstructQFGGirderLocationGraphy(element, curGraphy, colW, Nothing)
          If Not curGraphy Is Nothing Then
            If Math.Abs(GriderClass.GetGirderXS(curGraphy, element) - 1) < 0.0001 Then
              Call GetQFAbsoluteUDHeight(m_doc, m_app, element, curDownHeight, curUpHeight)
            Else
              Dim bound As BoundingBoxXYZ = element.get_BoundingBox(m_doc.GetElement(element.OwnerViewId))
              Dim topPtZ As Double = bound.Max.Z * 304.8 '构件的模型标高高度
              Dim relHeight As Double = bound.Min.Z * 304.8 '构件的模型标高高度
              Dim centerHeight As Double = (topPtZ + relHeight) / 2 '中点高度

              Dim normGirderHeight As Integer = 0 '原始高度
              Call GetGriderHeight(m_doc, element, normGirderHeight, 0, m_app)
              curUpHeight = centerHeight + normGirderHeight / 2 '起始高度
              curDownHeight = centerHeight - normGirderHeight / 2 '终止高度


              Dim dis As Double = uh - curUpHeight '门窗比天花板高
              curUpHeight += dis
              curDownHeight += dis
            End If

            If IsCross(uh, bh1, curUpHeight, curDownHeight) Then
              If curDownHeight <= bh1 OrElse Math.Abs(curDownHeight - bh1) < 1 Then
                Dim curGraphy1 As GraphicsBlock
                Dim wallHeight As Double = 0
                Dim bottomHeight As Double = 0
                Call GetGriderHeight(m_doc, element, bottomHeight, wallHeight, Nothing)
                ' The side girder's area graph is built from its location graph using half of the
                ' wallHeight value returned by GetGriderHeight.
                curGraphy1 = GetAreaObj(curGraphy, wallHeight / 2)

                If Not curGraphy1 Is Nothing AndAlso OverlayClass.IsOverGraphy(curGraph, curGraphy1) Then
                  If bh1 <= curUpHeight AndAlso bh1 >= curDownHeight Then
                    Dim girderObjs As New OverObjClass
                    girderObjs.obj = curGraphy1
                    girderObjs.upHeight = curUpHeight
                    girderObjs.downHeight = curDownHeight
                    girderObjs.id = element.Id.IntegerValue
                    overCol.Add(girderObjs)
                  End If
                End If
              End If
            End If
          End If
        End If
      Next
    End If


    If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
      For Each element As Element In colCrossWall
        Dim curUpHeight As Double = 0
        Dim curDownHeight As Double = 0
        Call GetWallAbsoluteUDHeight(m_doc, element, curUpHeight, curDownHeight)
        ' Walls are tested against the class fields upHeight and downHeight rather than uh and
        ' bh1, and their heights are converted with CInt for IsCross.
        If IsCross(upHeight, downHeight, CInt(curUpHeight), CInt(curDownHeight)) Then
          Dim curWallObj As GraphicsBlock = GetWallGraphy(element)
          If Not curWallObj Is Nothing AndAlso OverlayClass.IsOverGraphy(curGraph, curWallObj) Then
            If bh1 <= curUpHeight AndAlso bh1 >= curDownHeight Then
              Dim wallObjs As New OverObjClass
              wallObjs.obj = curWallObj
              wallObjs.upHeight = curUpHeight
              wallObjs.downHeight = curDownHeight
              wallObjs.id = element.Id.IntegerValue
              overCol.Add(wallObjs)
            End If
          End If
        End If
      Next
    End If

    ' Walls in this collection are handled exactly like cross walls. Any other element is split
    ' into the part inside the girder solid and the part outside it, and the qualifying faces of
    ' each part are converted into area graphs.
    For Each lbEle As Element In colCrossLB
      If TypeOf (lbEle) Is Wall Then '导荷楼板
        Dim curUpHeight As Double = 0
        Dim curDownHeight As Double = 0
        Call GetWallAbsoluteUDHeight(m_doc, lbEle, curUpHeight, curDownHeight)
        If IsCross(upHeight, downHeight, CInt(curUpHeight), CInt(curDownHeight)) Then
          Dim curWallObj As GraphicsBlock = GetWallGraphy(lbEle)
          If Not curWallObj Is Nothing AndAlso OverlayClass.IsOverGraphy(curGraph, curWallObj) Then
            If bh1 <= curUpHeight AndAlso bh1 >= curDownHeight Then
              Dim wallObjs As New OverObjClass
              wallObjs.obj = curWallObj
              wallObjs.upHeight = curUpHeight
              wallObjs.downHeight = curDownHeight
              wallObjs.id = lbEle.Id.IntegerValue
              overCol.Add(wallObjs)
            End If
          End If
        End If
      Else
        ' Merges the load-transfer element's solids into one, which is then used for both the
        ' intersection and the difference below.
        Dim lbSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(lbEle, False, ViewDetailLevel.Fine))
        '交集实体
        Dim insectSolid As Solid = Intersect.GetIntersectSolid(lbSolid, unionSolidGirder)
        ' A null intersection means the solids do not meet, so no faces are taken from this part.
        If Not insectSolid Is Nothing Then
          Dim facesCol As Collection = GetNeedDedctionFace1(bottomFace, insectSolid)
          For Each curFace As Face In facesCol
            Dim polyLines As List(Of GraphicsBlock) = CalcTransform.TransformFaceToAreaGraphy(curFace.EdgeLoops)
            If Not polyLines Is Nothing Then
              For Each areaGraphy As GraphicsBlock In polyLines
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraph) Then
                  ' These records take the class fields upHeight and downHeight as their span, not
                  ' the element's own heights.
                  If bh1 <= upHeight AndAlso bh1 >= downHeight Then
                    Dim containLBObj As New OverObjClass
                    containLBObj.obj = areaGraphy
                    containLBObj.upHeight = upHeight
                    containLBObj.downHeight = downHeight
                    containLBObj.id = lbEle.Id.IntegerValue
                    overCol.Add(containLBObj)
                  End If
                End If
              Next
            End If
          Next
        End If

        '想减实体
        Dim differentSolid As Solid = Intersect.GetDifferenceSolid(lbSolid, unionSolidGirder)
        ' The difference part is handled the same way as the intersection part, so faces from both
        ' parts can be added for one element.
        If Not differentSolid Is Nothing Then
          Dim facesCol As Collection = GetNeedDedctionFace1(bottomFace, differentSolid)
          For Each curFace As Face In facesCol
            Dim polyLines As List(Of GraphicsBlock) = CalcTransform.TransformFaceToAreaGraphy(curFace.EdgeLoops)
            If Not polyLines Is Nothing Then
              For Each areaGraphy As GraphicsBlock In polyLines
                If OverlayClass.IsOverGraphy1(areaGraphy, curGraph) Then
                  If bh1 <= upHeight AndAlso bh1 >= downHeight Then
                    Dim containLBObj As New OverObjClass
                    containLBObj.obj = areaGraphy
                    containLBObj.upHeight = upHeight
                    containLBObj.downHeight = downHeight
                    containLBObj.id = lbEle.Id.IntegerValue
                    overCol.Add(containLBObj)
                  End If
                End If
              Next
            End If
          Next
        End If
      End If
    Next

    ' Pole records are appended unchanged, with no height or overlap test of their own.
    If Not poleAreaObjParam Is Nothing AndAlso poleAreaObjParam.Count > 0 Then
      For Each polObj As OverObjClass In poleAreaObjParam
        overCol.Add(polObj)
      Next

    End If

    Dim col As Collection = Nothing
    ' GetOverObjWithoutRepeat fills col from overCol using objs as the reference, and only col is
    ' used for deduction.
    Call GetOverObjWithoutRepeat(objs, Nothing, Nothing, overCol, col)
    Dim judge11 As New Judgement
    If Not col Is Nothing AndAlso col.Count > 0 Then
      ' VB Collection indexes start at 1.
      For i As Integer = 1 To col.Count
        Dim curCptOverobj As OverObjClass = col.Item(i)
        If Not IsDBNull(curCptOverobj.id) Then
          ' Records with id 0 are never deducted, because they name no element for the class
          ' lookup.
          If Not curCptOverobj.id = 0 Then
            Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(curCptOverobj.id)), m_doc, BaoWeiImageClass.EnumProjectClass.kAllowanceCoatClass)
            Dim judNum As Integer = 0
            ' A record is subtracted only if its rounded span still crosses uh and bh1 and its
            ' element has a non-empty class name under the allowance-coat project class.
            If IsCross(uh, bh1, CInt(curCptOverobj.upHeight), CInt(curCptOverobj.downHeight), judNum) AndAlso Not className = "" Then
              area -= curCptOverobj.obj.CalcArea
            End If
          End If

        End If

      Next
    End If

    Return area

  End Function

  ''' <summary>
  ''' Returns the thickness of the first crossing wall whose location line runs parallel to the
  ''' windowsill's line and whose wall area the sill line lies over, and sets hostWall to that wall.
  ''' Returns 0 when there are no walls, the sill has no location curve or line graph, or no wall
  ''' matches; hostWall is then left unchanged.
  ''' </summary>
  Private Function GetWindowsillHostWallWidth(windowsill As Element, colCrossQWall As Collection, ByRef hostWall As Element) As Double
    If colCrossQWall Is Nothing OrElse colCrossQWall.Count = 0 Then Return 0
    If windowsill.Location Is Nothing OrElse Not TypeOf (windowsill.Location) Is LocationCurve Then Return 0
    Dim dr As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, windowsill)
    If dr Is Nothing Then Return 0
    Dim bh1 As Double = 0 '高
    Dim uh As Double = 0 '上口高
    Call GetQFAbsoluteUDHeight(m_doc, m_app, windowsill, bh1, uh)
    Dim wallWidth As Double = 0
    For Each element As Element In colCrossQWall
      Dim downpt As Double = 0 '底标高
      Dim uppt As Double = 0 '顶标高
      Call GetWallAbsoluteUDHeight(element.Document, element, downpt, uppt)
      ' Only walls whose height span crosses the sill's span are examined further.
      If IsCross(uh, bh1, downpt, uppt) Then
        Dim curGraphy As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, element)
        '//location line，方向是否一致
        If Not curGraphy Is Nothing AndAlso LayerObjectClass.IsParallelObj(curGraphy, dr) Then
          Dim walElemGraphy As GraphicsBlock = GetWallGraphy(element)
          If Not walElemGraphy Is Nothing AndAlso OverlayClass.IsLineOverAreaGraphy(dr, walElemGraphy) Then
            ' The first match stops the search, so when several walls qualify the order of
            ' colCrossQWall decides which one is used.
            wallWidth = GetWallPlyByType(m_doc, element)
            hostWall = element
            Exit For
          End If
        End If
      End If
    Next

    Return wallWidth

  End Function

  ''' <summary>
  ''' Returns True when a wall in colWall whose span crosses the upHeight and downHeight fields
  ''' fully encloses curEle's girder area polygon and has a larger area. Returns False for an empty
  ''' or missing colWall.
  ''' </summary>
  Private Function IsHaveWall(curElem As Element) As Boolean
    If colWall Is Nothing OrElse colWall.Count = 0 Then Return False
    Dim dr As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curElem)
    For Each ele As Element In colWall
      Dim downpt As Integer = 0 '底标高
      Dim uppt As Integer = 0 '顶标高
      Call GetWallAbsoluteUDHeight(ele.Document, ele, downpt, uppt)
      If IsCross(upHeight, downHeight, downpt, uppt) Then
        Dim curDr As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, ele)
        Dim polyGrap As GraphicsBlock = ConstructGirderAreaObj(curEle)
        Dim wallPolygraph As GraphicsBlock = ConstructWallAreaObj(ele)
        Dim wallArea As Double = 0
        Dim grapArea As Double = 0
        ' Containment alone is not enough; the area comparison follows.
        If LayerObjectClass.IsAreaFullContain(wallPolygraph, polyGrap) Then
          CalcArea(wallPolygraph, 0, 0, wallArea)
          CalcArea(polyGrap, 0, 0, grapArea)

          ' The comparison is strict. For example, a wall area of 2.0 against a girder area of 1.5
          ' returns True, but equal areas do not.
          If wallArea > grapArea Then
            Return True
          End If
        End If
      End If
    Next

    Return False

  End Function

  ''' <summary>
  ''' Delegates to GetGLDoorWindow for curEle, passing 0 in the fifth position and forwarding
  ''' col3DCheckId and area by reference, so their updates reach the caller.
  ''' </summary>
  Private Function CalcDoorLen(colCrossMCD As Collection, ByRef col3DCheckId As Collection, ByRef area As Double, ByRef toparea As Double, waiArea As Collection) As Double
    Return GetGLDoorWindow(curEle, colCrossMCD, col3DCheckId, area, 0, waiArea)

  End Function

End Class
