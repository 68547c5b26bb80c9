' Computes, for one wall, the volume of stair landings that overlap it in plan and in height,
' returning that volume while also adding up a separate volume for OtherComponentType12 components
' and recording the ids of the overlapping elements. GetWallOverStairsLanding reads the wall's
' absolute top and bottom elevations and asks GetLevelAreaGraphy for the plan areas that cross the
' wall's plan graphic. These come from landings, hosted openings, doors, windows and handrails,
' and from caller-supplied area collections. It then groups these by elevation and resolves
' overlaps group by group with GetOverObjWithoutRepeat. Each remaining solid contributes its plan
' area multiplied by a height value from IsCross.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CadLib
Imports CPTCalc.PubModule
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class WallClass
  Inherits BaoWenDecorateBase

  ''' <summary>
  ''' 计算墙上碰撞楼梯等平台的体积。
  ''' </summary>
  ''' <param name="colCrossStairsLanding">待计算墙上碰撞的楼梯平台集合</param>
  Public Function GetWallOverStairsLanding(ByVal wall As Element,ByVal isUltra As Boolean,
                                           ByVal colCrossStairsLanding As Collection,
                                           ByVal colCrossMCD As Collection,
                                           ByVal colGZZMYCParam As Collection,
                                           ByVal poleWallGirderAreaParam As Collection,
                                           ByVal GirderBoardAreaParam As Collection,
                                           ByRef GZZMYCVol As Double,
                                           ByRef col3DCheckId As Collection) As Double
      ' Without a plan graphic for the wall nothing can overlap it, so the volume is 0.
      Dim wallGraphy As GraphicsBlock = GetWallGraphy(wall)
      If wallGraphy Is Nothing Then
          Return 0
      End If
      Dim totalArea As Double = 0
      Dim wallupElevation As Double = 0
      Dim walldownElevation As Double = 0
      ' Both elevations are filled through ByRef arguments and are used as the vertical range
      ' every candidate is tested against.
      MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallupElevation, walldownElevation)

      ' In ultra mode only the part of the wall above CGCondition counts. If CGCondition were 3600
      ' and the wall spanned 0 to 3000, then 3000 <= 3600 and the result is 0; for a wall spanning
      ' 0 to 4000 the tested range becomes 3600 to 4000.
      If isUltra Then
          If wallupElevation <= walldownElevation + CGCondition Then
              Return 0
          End If
          walldownElevation += CGCondition
      End If
      ' Class names passed to GetOverObjWithoutRepeat, each added with itself as key, so the
      ' constants must all differ or Collection.Add throws on a duplicate key.
      Dim colOverClass As New Collection
      colOverClass.Add(OtherComponentType3, OtherComponentType3, Nothing, Nothing)
      colOverClass.Add(OtherComponentType15, OtherComponentType15, Nothing, Nothing)
      colOverClass.Add(OtherComponentType17_, OtherComponentType17_, Nothing, Nothing)
      colOverClass.Add(OtherComponentType16, OtherComponentType16, Nothing, Nothing)
      colOverClass.Add(OtherComponentType_NCG1, OtherComponentType_NCG1, Nothing, Nothing)

      colOverClass.Add(C30PartialType_stairhole, C30PartialType_stairhole, Nothing, Nothing)
      colOverClass.Add(C30PartialType_outerflooring, C30PartialType_outerflooring, Nothing, Nothing)
      colOverClass.Add(C30PartialType_skylight, C30PartialType_skylight, Nothing, Nothing)
      colOverClass.Add(C30PartialType_waterwell, C30PartialType_waterwell, Nothing, Nothing)
      colOverClass.Add(C30PartialType_holeinwall, C30PartialType_holeinwall, Nothing, Nothing)
      colOverClass.Add(C30PartialType_opening, C30PartialType_opening, Nothing, Nothing)
      colOverClass.Add(C30PartialType_other5, C30PartialType_other5, Nothing, Nothing)
      colOverClass.Add(C30PartialType_other6, C30PartialType_other6, Nothing, Nothing)

      colOverClass.Add(otherComponentType37, otherComponentType37, Nothing, Nothing)
      colOverClass.Add(otherComponentType21, otherComponentType21, Nothing, Nothing)
      colOverClass.Add(otherComponentType23, otherComponentType23, Nothing, Nothing)
      colOverClass.Add(otherComponentType25, otherComponentType25, Nothing, Nothing)
      colOverClass.Add(otherComponentType27, otherComponentType27, Nothing, Nothing)
      colOverClass.Add(otherComponentType29, otherComponentType29, Nothing, Nothing)
      colOverClass.Add(otherComponentType31, otherComponentType31, Nothing, Nothing)
      colOverClass.Add(otherComponentType33, otherComponentType33, Nothing, Nothing)
      colOverClass.Add(otherComponentType35, otherComponentType35, Nothing, Nothing)
      colOverClass.Add(otherComponentType39, otherComponentType39, Nothing, Nothing)

      colOverClass.Add(NOtherComponentType_MJBHC_hole, NOtherComponentType_MJBHC_hole, Nothing, Nothing)

      ' colDel holds only OtherComponentType12, the class whose volume is added to GZZMYCVol
      ' below.
      Dim colDel As New Collection
      colDel.Add(OtherComponentType12, OtherComponentType12, Nothing, Nothing)

      Dim colLevelAreaGraphys As Collection = GetLevelAreaGraphy(wall, wallGraphy, poleWallGirderAreaParam, GirderBoardAreaParam,
                                                                 colCrossStairsLanding, colCrossMCD, colGZZMYCParam)

      ' The areas are grouped by elevation; with no groups there is nothing to intersect, so the
      ' result is 0.
      Dim colAreaRange As Collection = OrderAreaGraphysByElevation(colLevelAreaGraphys)
      If colAreaRange Is Nothing OrElse colAreaRange.Count <= 0 Then
          Return 0
      End If
      ' The wall is wrapped in the same OverObjClass shape as the areas; CInt rounds the
      ' elevations to the nearest integer.
      Dim wallOverObj As New CptLib.OverObjClass()
      wallOverObj.obj = wallGraphy
      wallOverObj.upheight = CInt(wallupElevation)
      wallOverObj.downheight = CInt(walldownElevation)
      wallOverObj.id = wall.Id.IntegerValue
      Dim judgment As New Judgement
      ' Each elevation group is resolved on its own, so overlap removal happens only among areas
      ' of the same group.
      For Each colArea As Collection In colAreaRange
          If colArea.Count = 0 Then
              Continue For
          End If

          Dim colOverWallObjs As New Collection
          For Each element As Object In colArea
              Dim areaObj As LevelAreaGraphy = element
              Dim overObj As New CptLib.OverObjClass
              overObj.obj = areaObj.areaGraphy
              overObj.upheight = CInt(areaObj.upheight)
              overObj.downheight = CInt(areaObj.downheight)
              ' Entries from the caller-supplied collections may carry no element, and these get
              ' id 0.
              If areaObj.elem Is Nothing Then
                  overObj.id = 0
              Else
                  overObj.id = areaObj.elem.Id.IntegerValue
              End If
              colOverWallObjs.Add(overObj)
          Next
          Dim colSolidObjs As Collection = Nothing
          ' colSolidObjs is returned through the ByRef argument; an empty result means nothing in
          ' this group survives against the wall.
          GetOverObjWithoutRepeat(wallOverObj, colOverClass, colDel, colOverWallObjs, colSolidObjs)
          If colSolidObjs Is Nothing OrElse colSolidObjs.Count <= 0 Then
              Continue For
          End If

          For i As Integer = 1 To colSolidObjs.Count
              Dim solidobj As CptLib.OverObjClass = colSolidObjs(i)
              If IsDBNull(solidobj.id) Then
                  Continue For
              End If
              Dim downValue As Integer = 0
              ' The value IsCross returns through downValue is the height each plan area is
              ' multiplied by. For example, an area of 2,000,000 with downValue 150 adds
              ' 300,000,000.
              If BaseGraphy.IsCross(wallupElevation, walldownElevation, solidobj.upHeight, solidobj.downHeight, downValue) = True Then
                  ' GZZMYCVol is never reset here, so it keeps adding across calls for different
                  ' walls.
                  If MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(solidobj.id)), m_doc, ComponentCString_GZZMYC) = OtherComponentType12 Then
                      GZZMYCVol += solidobj.obj.CalcArea() * downValue
                  End If

                  ' Only landings add to the returned volume; other solids shape the overlap
                  ' resolution and are recorded for the 3D check but add nothing here.
                  If TypeOf m_doc.GetElement(New ElementId(solidobj.id)) Is StairsLanding Then
                      totalArea += solidobj.obj.CalcArea * downValue
                  End If

                  ' The id string is the key, so each element is recorded once even when it
                  ' crosses several walls or groups.
                  If Not col3DCheckId.Contains(solidobj.id.ToString()) Then
                      col3DCheckId.Add(solidobj.id, solidobj.id.ToString)
                  End If
              End If
          Next
      Next
      ' The sum covers landings only, over all elevation groups.
      Return totalArea
  End Function

  ' 获取指定墙平面内指定的墙体构件扣减面集合
  Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal areaGraphy As GraphicsBlock,
                                      ByVal poleWallGirderAreaParam As Collection,
                                      ByVal GirderBoardAreaParam As Collection,
                                      ByVal colCrossStairsLanding As Collection,
                                      ByVal colCrossMCD As Collection,
                                      ByVal colGZZMYCParam As Collection) As Collection
      ' When neither landings nor colGZZMYCParam entries are given, the result is empty even if
      ' the other collections hold entries.
      Dim colresult As New Collection
      If (colCrossStairsLanding Is Nothing OrElse colCrossStairsLanding.Count = 0) Then
          If colGZZMYCParam Is Nothing OrElse colGZZMYCParam.Count = 0 Then
              Return colresult
          End If
      End If
      Dim wupheight As Double = 0
      Dim wdheight As Double = 0
      ' The wall's absolute top and bottom are the range each landing and opening height is tested
      ' against.
      ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wupheight, wdheight)
      Dim midLineObj As GraphicsBlock = GetWallMidlineObj(wall)
      Dim wallObj As GraphicsBlock = GetWallGraphy(wall)
      Dim wallPL As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
      If wallPL = 0 Then
          Dim wallBoardWidth As Double = CType(wall, Wall).Width
      End If
      ' Without a midline or plan graphic nothing can be tested for overlap, so an empty
      ' collection is returned.
      If midLineObj Is Nothing OrElse wallObj Is Nothing Then
          Return colresult
      End If
      Dim wTWall As Boolean = IsTWall(wall)
      '需要排除如下几种情况
      '(9)    各种墙平面内  楼梯:如果此部分蒙皮层在吊顶施工范围内，此时不扣减，如果不在吊顶施工范围内，则扣减
      If Not colCrossStairsLanding Is Nothing AndAlso colCrossStairsLanding.Count <> 0 Then
          ' Each landing's top is the stair's bounding-box bottom plus the landing base elevation,
          ' and its bottom is that top minus the landing thickness. Both are converted from feet
          ' to millimetres by 304.8. With min Z 0, base 5 ft and thickness 0.5 ft, this gives a
          ' top of 1524 and a bottom of 1371.6.
          For Each stairlanding As Architecture.StairsLanding In colCrossStairsLanding
              Dim stair As Architecture.Stairs = stairlanding.GetStairs()
              Dim stairbb As BoundingBoxXYZ = stair.BoundingBox(m_doc.GetElement(stair.OwnerViewId))

              Dim landuplevel As Double = stairlanding.Parameter(BuiltInParameter.STAIRS_LANDING_BASE_ELEVATION).AsDouble * 304.8
              Dim landdownlevel As Double = stairlanding.Parameter(BuiltInParameter.STAIRS_LANDING_THICKNESS).AsDouble * 304.8
              Dim ldupEl As Double = stairbb.Min.Z * 304.8 + landuplevel
              Dim lddownEl As Double = ldupEl - landdownlevel
              ' Heights are rounded to integers before the vertical test, and landings that miss
              ' the wall's range are skipped.
              If IsCross(CInt(ldupEl), CInt(lddownEl), CInt(wupheight), CInt(wdheight), 0) = True Then
                  Dim stairObj As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, stairlanding)
                  If Not stairObj Is Nothing Then
                      ' A landing is kept only when its plan area overlaps the wall's plan
                      ' graphic, and it carries its own top and bottom for the later grouping.
                      If OverlayClass.IsOverGraphy1(areaGraphy, stairObj) Then
                          Dim objClass As New LevelAreaGraphy
                          objClass.areaGraphy = stairObj
                          objClass.upheight = ldupEl
                          objClass.downheight = lddownEl
                          objClass.elem = stairlanding
                          colresult.Add(objClass)
                      End If
                  End If
              End If
          Next
      End If
      If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
          ' Only FamilyInstance and Opening elements have a host read here; for any other element
          ' the host stays Nothing and the element is skipped.
          For Each element As Element In colCrossMCD
              Dim wallwidth As Integer = 0
              Dim host44 As Element = Nothing
              If TypeOf element Is FamilyInstance Then
                  host44 = CType(element, FamilyInstance).Host
              ElseIf TypeOf element Is [Opening] Then
                  host44 = CType(element, [Opening]).Host
              End If
              If Not host44 Is Nothing Then
                  ' The host's thickness is halved to give the offset GetAreaObj uses to widen a
                  ' line into an area.
                  wallwidth = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, host44))
                  Dim mcdupheight As Double = 0
                  Dim mcddownlevel As Double = 0
                  ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(m_doc, element, mcdupheight, mcddownlevel)
                  If IsCross(CInt(mcdupheight), CInt(mcddownlevel), CInt(wupheight), CInt(wdheight), 0) = True Then
                      ' Handrails take their heights from each segment returned by
                      ' ConstructMLCLocation, not from the element's overall heights.
                      If ElevationLib.MemoryProperDataClass.GetComponentClassName(element, element.Document,
                                                                                   ComponentCString_MLC) = NOtherComponentType_MJBHC_handrail Then
                          '(11)    各种墙平面内  栏杆:如果此部分蒙皮层在吊顶施工范围内，此时不扣减，如果不在吊顶施工范围内，则扣减
                          Dim colml As Collection = ConstructMLCLocation(m_doc, element)
                          For Each element2 As Object In colml
                              Dim lvlObj As LevelLineGraphy = element2
                              Dim handLineObj As GraphicsBlock = GetAreaObj(lvlObj.lineGraphy, CInt(wallwidth / 2))
                              If handLineObj Is Nothing = False Then
                                  If OverlayClass.IsOverGraphy1(areaGraphy, handLineObj) Then
                                      Dim objClass As New LevelAreaGraphy
                                      objClass.areaGraphy = handLineObj
                                      objClass.upheight = lvlObj.upheight
                                      objClass.downheight = lvlObj.downheight
                                      objClass.elem = element
                                      colresult.Add(objClass)
                                  End If
                              End If
                          Next
                      Else
                          '(10)    各种墙三维体   安装孔洞,排除孔洞与墙的交集 
                          Dim holeLineObj As GraphicsBlock = Nothing
                          ' Openings and doors or windows use different location builders; either
                          ' result is widened by half the host thickness and kept only if it
                          ' overlaps the wall plan.
                          If TypeOf element Is [Opening] Then
                              holeLineObj = ConstructHoleLocation(m_doc, element)
                          Else
                              holeLineObj = ConstructDoorWindowLocation(m_doc, element)
                          End If
                          If Not holeLineObj Is Nothing Then
                              Dim holeAreaObj As GraphicsBlock = GetAreaObj(holeLineObj, CInt(wallwidth / 2))
                              If Not holeAreaObj Is Nothing Then
                                  If OverlayClass.IsOverGraphy1(areaGraphy, holeAreaObj) Then
                                      Dim objClass As New LevelAreaGraphy
                                      objClass.areaGraphy = holeAreaObj
                                      objClass.upheight = mcdupheight
                                      objClass.downheight = mcddownlevel
                                      objClass.elem = element
                                      colresult.Add(objClass)
                                  End If
                              End If
                          End If
                      End If
                  End If
              End If
          Next

      End If
      ' Entries from colGZZMYCParam and GirderBoardAreaParam are added unchanged, with no plan or
      ' height filtering here.
      If Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count > 0 Then
          For Each element As LevelAreaGraphy In colGZZMYCParam
              colresult.Add(element)
          Next
      End If

      If Not GirderBoardAreaParam Is Nothing AndAlso GirderBoardAreaParam.Count > 0 Then
          For Each element As LevelAreaGraphy In GirderBoardAreaParam
              colresult.Add(element)
          Next
      End If

      If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
          ' OverObjClass entries are converted to LevelAreaGraphy, and the element is looked up
          ' again from the stored integer id.
          For Each lvlObj As CptLib.OverObjClass In poleWallGirderAreaParam
              Dim newlvlObj As New LevelAreaGraphy
              newlvlObj.areaGraphy = lvlObj.obj
              newlvlObj.upheight = lvlObj.upHeight
              newlvlObj.downheight = lvlObj.downHeight
              newlvlObj.elem = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(lvlObj.id))
              colresult.Add(newlvlObj)
          Next
      End If
      Return colresult
  End Function

End Class
