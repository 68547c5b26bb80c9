' Works out how much of one stair element's plan area is covered by the elements in five crossing
' collections (Zm, pole, TWall, girder, floor), and adds the result to separate per-kind totals.
' GetProjectionSubArea first finds the stair's vertical range in millimetres. It then keeps each
' candidate whose height range passes IsCross and whose plan outline overlaps the stair's area
' graphic, and collects these as OverObjClass entries tagged with a priority. The entries go to
' GetOverObjWithoutRepeat together with the stair's own area. The pieces it returns are measured,
' added to the ByRef totals by component class name, and their ids are recorded in a shared check
' collection. IsUserDefineStair is a separate test on a family type parameter.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports ComponentLib
Imports CptLib.NumClass
Imports CptLib.SPTable.SPTableRow
Imports GraphicsMath
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib
Imports CptLib
Imports MathLib
Imports TKModelData

Partial Public Class StairClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns True only when the element is a family instance and its type, found through
    ''' GetTypeId, carries the parameter named in the string. Any other element gives False.
    ''' </summary>
    Private Function IsUserDefineStair(ByVal doc As Document, ByVal elem As Element) As Boolean
        If TypeOf elem Is FamilyInstance AndAlso RevitVersionClass.GetElemParameter(doc.GetElement(elem.GetTypeId()), "老栏杆截面宽度") IsNot Nothing Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Adds to the five ByRef totals rather than setting them, so the caller must start them at
    ''' zero and can call this repeatedly to sum over several areas. The height range comes from
    ''' elem, but the solid-intersection tests and the reference id use the class member curEle.
    ''' col3DCheckId must be non-null whenever any piece is found.
    ''' </summary>
    Private Sub GetProjectionSubArea(ByVal elem As Element, ByVal areaGraphy As GraphicsBlock, ByVal colCrossZm As Collection, ByVal colCrossPole As Collection,
                                     ByVal colCrossTWall As Collection, ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection,
                                     ByRef subZMArea As Double, ByRef subPoleArea As Double, ByRef subTWallArea As Double, ByRef subGirderArea As Double, ByRef subFloorArea As Double,
                                     ByVal col3DCheckId As Collection)
        ' Nothing is computed, and the totals stay untouched, unless at least one collection is
        ' non-null and non-empty. Null collections are allowed and are simply skipped.
        If (Not colCrossZm Is Nothing AndAlso colCrossZm.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse (Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count <> 0) Then
            ' Priorities given below: 1 Zm, 2 pole, 3 TWall, 4 girder, 5 floor hole, 6 floor.
            Dim col As New List(Of OverObjClass)
            ' The fine-detail solids of elem are merged into one solid, so a single bounding box
            ' covers the whole stair.
            Dim boundingBox = GraphicsMathLib.Intersect.GetUnionSolid(ComponentLib.CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)).GetBoundingBox()
            ' The box has its own transform, so the origin's Z is added to get an absolute
            ' elevation. Revit's internal feet become millimetres by 304.8: a box top of 10 ft
            ' with origin Z 2 ft gives 3657.6 mm.
            Dim upHeight = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
            Dim downHeight = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8
            If (Not colCrossZm Is Nothing) AndAlso colCrossZm.Count > 0 Then
                For Each elemCrossZm As Element In colCrossZm
                    Dim tmpHeight1 As Integer = 0
                    Dim tmpHeight2 As Integer = 0
                    ' The elevation helper fills both heights as whole millimetre integers. They
                    ' go to IsCross in the order returned, right after the stair's top and bottom.
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elemCrossZm, tmpHeight1, tmpHeight2)
                    Dim flag1 As Integer = 0
                    If IsCross(upHeight, downHeight, tmpHeight1, tmpHeight2, flag1) Then
                        Dim elemGraphy As GraphicsBlock = Nothing
                        ' The stored component area outline is preferred; only when none comes
                        ' back is the top-view outline from GetUpGraphy used instead.
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elemCrossZm, elemGraphy)
                        If elemGraphy Is Nothing Then
                            elemGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, elemCrossZm)
                        End If

                        If Not elemGraphy Is Nothing Then
                            ' The whole outline is kept, not just the part inside the stair area,
                            ' unlike the walls and girders below, which are clipped first.
                            If (OverlayClass.IsOverGraphy1(areaGraphy, elemGraphy) = True) Then
                                Dim pOver = New OverObjClass()
                                pOver.obj = elemGraphy
                                pOver.id = elemCrossZm.Id.IntegerValue
                                pOver.upHeight = tmpHeight1
                                pOver.downHeight = tmpHeight2
                                pOver.priority = 1
                                col.Add(pOver)
                            End If
                        End If
                    End If
                Next
            End If
            If (Not colCrossPole Is Nothing) AndAlso colCrossPole.Count > 0 Then
                For Each elemCrossPole As Element In colCrossPole
                    Dim tmpHeight1 As Integer = 0
                    Dim tmpHeight2 As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elemCrossPole, tmpHeight1, tmpHeight2)
                    ' Despite the names, heightDown carries tmpHeight1 and heightUp carries
                    ' tmpHeight2. IsCross and the stored heights therefore get the same order as
                    ' in the Zm loop.
                    Dim heightUp As Integer = tmpHeight2
                    Dim heightDown As Integer = tmpHeight1
                    Dim flag2 As Integer = 0
                    If IsCross(upHeight, downHeight, heightDown, heightUp, flag2) Then
                        Dim elemGraphy As GraphicsBlock = Nothing
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elemCrossPole, elemGraphy)
                        If elemGraphy Is Nothing Then
                            elemGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, elemCrossPole)
                        End If

                        If Not elemGraphy Is Nothing Then
                            If (OverlayClass.IsOverGraphy1(areaGraphy, elemGraphy) = True) Then
                                Dim pOver = New OverObjClass()
                                pOver.obj = elemGraphy
                                pOver.id = elemCrossPole.Id.IntegerValue
                                pOver.upHeight = heightDown
                                pOver.downHeight = heightUp
                                pOver.priority = 2
                                col.Add(pOver)
                            End If
                        End If
                    End If
                Next
            End If
            If (Not colCrossTWall Is Nothing) AndAlso colCrossTWall.Count > 0 Then
                For Each elemCrossTWall As Element In colCrossTWall
                    ' Real walls get an outline built from their centreline. Any other element in
                    ' this collection goes to the else branch and is handled like a pole.
                    If TypeOf elemCrossTWall Is Wall Then
                        Dim tmpHeight1 As Integer = 0
                        Dim tmpHeight2 As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elemCrossTWall, tmpHeight1, tmpHeight2)
                        Dim heightUp As Integer = tmpHeight2
                        Dim heightDown As Integer = tmpHeight1
                        ' tmpHeight1 is shifted up by 5 mm before the crossing test and is stored
                        ' shifted as well, which narrows the wall's range at that end; for
                        ' example, 3000 becomes 3005.
                        heightDown = heightDown + 5
                        Dim flag3 As Integer = 0
                        If IsCross(upHeight, downHeight, heightDown, heightUp, flag3) Then
                            ' This outline is overwritten a few lines down, so only the result
                            ' built from the extended centreline is used.
                            Dim elemGraphy = BaseGraphy.GetWallGraphy(elemCrossTWall)
                            Dim middleWallCurveArray = BaseGraphy.GetWallMidlineObj(elemCrossTWall)
                            Dim dWallPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, elemCrossTWall)
                            ' The centreline is extended against the other members of
                            ' colCrossTWall before the band is built.
                            middleWallCurveArray = GetExtendWallLocation(middleWallCurveArray, elemCrossTWall, colCrossTWall)
                            ' GetAreaObj receives half the type thickness, for example 100 for a
                            ' 200 mm wall.
                            elemGraphy = BaseGraphy.GetAreaObj(middleWallCurveArray, dWallPly / 2)
                            If (Not elemGraphy Is Nothing) AndAlso OverlayClass.IsOverGraphy1(areaGraphy, elemGraphy) Then
                                Dim outGrphy() As GraphicsBlock = Nothing
                                ' GetOverGraphy clips the wall outline to the stair area. Each
                                ' resulting piece becomes its own entry sharing the wall's id and
                                ' heights, and a null or empty result adds nothing.
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaGraphy, elemGraphy, outGrphy)
                                If Not outGrphy Is Nothing AndAlso outGrphy.Length <> 0 Then
                                    For Each blockInfo As GraphicsBlock In outGrphy
                                        Dim pOver = New OverObjClass()
                                        pOver.obj = blockInfo
                                        pOver.id = elemCrossTWall.Id.IntegerValue
                                        pOver.upHeight = heightDown
                                        pOver.downHeight = heightUp
                                        pOver.priority = 3
                                        col.Add(pOver)
                                    Next
                                End If
                            End If
                        End If
                    Else
                        Dim tmpHeight1 As Integer = 0
                        Dim tmpHeight2 As Integer = 0
                        ' Non-wall members use pole heights and the same outline lookup as the Zm
                        ' loop. No IsOverGraphy1 check comes first here, so clipping alone decides
                        ' whether anything is added.
                        ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elemCrossTWall, tmpHeight1, tmpHeight2)
                        Dim heightUp = tmpHeight2
                        Dim heightDown = tmpHeight1
                        Dim flag4 As Integer = 0
                        If IsCross(upHeight, downHeight, heightDown, heightUp, flag4) Then
                            Dim elemGraphy As GraphicsBlock = Nothing
                            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elemCrossTWall, elemGraphy)
                            If elemGraphy Is Nothing Then
                                elemGraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, elemCrossTWall)
                            End If

                            If Not elemGraphy Is Nothing Then
                                Dim outGrphy() As GraphicsBlock = Nothing
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaGraphy, elemGraphy, outGrphy)
                                If Not outGrphy Is Nothing AndAlso outGrphy.Length <> 0 Then
                                    For Each blockInfo As GraphicsBlock In outGrphy
                                        Dim pOver = New OverObjClass()
                                        pOver.obj = blockInfo
                                        pOver.id = elemCrossTWall.Id.IntegerValue
                                        pOver.upHeight = heightDown
                                        pOver.downHeight = heightUp
                                        pOver.priority = 3
                                        col.Add(pOver)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            If (Not colCrossGirder Is Nothing) AndAlso colCrossGirder.Count > 0 Then
                For Each elemCrossGirder As Element In colCrossGirder
                    Dim tmpHeight1 As Integer = 0 ' 底
                    Dim tmpHeight2 As Integer = 0 ' 顶
                    ' Per the inline notes, tmpHeight1 is the bottom and tmpHeight2 the top. The
                    ' top is raised by 5 mm and passed first to IsCross, so a girder from 2600 to
                    ' 3000 is tested and stored as 3005 over 2600.
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemCrossGirder, tmpHeight1, tmpHeight2)
                    Dim heightDown = tmpHeight1
                    Dim heightUp = tmpHeight2
                    heightUp = heightUp + 5
                    Dim flag5 As Integer = 0
                    If IsCross(upHeight, downHeight, heightUp, heightDown, flag5) Then
                        ' The girder's plan outline is built from the element itself, then clipped
                        ' to the stair area the same way as a wall.
                        Dim elemGraphy = BaseGraphy.ConstructGirderAreaObj(elemCrossGirder)
                        If Not elemGraphy Is Nothing Then
                            If OverlayClass.IsOverGraphy1(areaGraphy, elemGraphy) Then
                                Dim outGrphy() As GraphicsBlock = Nothing
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaGraphy, elemGraphy, outGrphy)
                                If Not outGrphy Is Nothing AndAlso outGrphy.Length <> 0 Then
                                    For Each blockInfo As GraphicsBlock In outGrphy
                                        Dim pOver = New OverObjClass()
                                        pOver.obj = blockInfo
                                        pOver.id = elemCrossGirder.Id.IntegerValue
                                        pOver.upHeight = heightUp
                                        pOver.downHeight = heightDown
                                        pOver.priority = 4
                                        col.Add(pOver)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            If (Not colCrossFloor Is Nothing) AndAlso colCrossFloor.Count > 0 Then
                ' One GriderClass instance serves every floor for the hole lookup.
                Dim girderClass As New GriderClass
                For Each elemCrossFloor As Element In colCrossFloor
                    ' dBoardXS stays 1 for family instances, so they always take the stored-height
                    ' branch, and they are skipped early unless their solid intersects curEle.
                    Dim dBoardXS As Double = 1
                    If TypeOf elemCrossFloor Is FamilyInstance Then
                        If Not GraphicsMathLib.Intersect.IsSolidIntersect(curEle, elemCrossFloor) Then Continue For
                    Else
                        ' For other elements this factor picks the branch: a value within 0.0001
                        ' of 1 reads stored heights, and any other value derives them from
                        ' geometry.
                        dBoardXS = BoardClass.GetBoardXS(elemCrossFloor.Document, m_app, elemCrossFloor, False)
                    End If

                    Dim tmpHeight1 As Integer = 0 ' 顶
                    Dim tmpHeight2 As Integer = 0 ' 底
                    If Math.Abs(dBoardXS - 1) < 0.0001 Then
                        If TypeOf elemCrossFloor Is Floor Then
                            ' For a Floor, the helper fills the top then the bottom, matching the
                            ' inline notes.
                            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elemCrossFloor, tmpHeight1, tmpHeight2)
                        ElseIf elemCrossFloor.Category.Id.IntegerValue = -2001320 Then
                            ' For the category with this id, the girder helper's bottom and top
                            ' outputs are swapped so that tmpHeight1 still ends up as the top. An
                            ' element matching neither test keeps 0 for both heights.
                            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elemCrossFloor, tmpHeight2, tmpHeight1)
                        End If
                    Else
                        ' Elements on the geometry path must actually intersect curEle before
                        ' their heights are worked out.
                        If Not Intersect.IsSolidIntersect(curEle, elemCrossFloor) Then Continue For

                        Dim dply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, elemCrossFloor)
                        ' The bounding box is requested for the element's owner view, and its Z
                        ' values are converted from feet to millimetres.
                        Dim floorBoundingBox = elemCrossFloor.BoundingBox(m_doc.GetElement(elemCrossFloor.OwnerViewId))
                        Dim tmpup As Double = floorBoundingBox.Max.Z * 304.8
                        Dim tmpdown As Double = floorBoundingBox.Min.Z * 304.8
                        ' A zero thickness falls back to the raw box top and bottom.
                        If dply = 0 Then
                            tmpHeight1 = tmpup
                            tmpHeight2 = tmpdown
                        Else
                            ' With a known thickness, the range is centred on the box's
                            ' mid-height. Top 3000, bottom 2800 and thickness 120 give
                            ' (5800+120)/2 = 2960 and (5800-120)/2 = 2840. The results go into
                            ' Integers, so fractional millimetres are rounded.
                            tmpHeight1 = (tmpup + tmpdown + dply) / 2
                            tmpHeight2 = (tmpup + tmpdown - dply) / 2
                        End If
                    End If

                    Dim flag6 As Integer = 0
                    If IsCross(upHeight, downHeight, tmpHeight1, tmpHeight2, flag6) Then
                        ' The bottom-face outline is used and kept whole, without clipping.
                        Dim elemGraphy = BaseGraphy.GetBoardBottomAreaObj(elemCrossFloor)
                        If Not elemGraphy Is Nothing Then
                            If OverlayClass.IsOverGraphy1(areaGraphy, elemGraphy) Then
                                Dim pOver As New OverObjClass
                                pOver.obj = elemGraphy
                                pOver.id = elemCrossFloor.Id.IntegerValue
                                pOver.upHeight = tmpHeight1
                                pOver.downHeight = tmpHeight2
                                pOver.priority = 6
                                col.Add(pOver)

                                ' Holes are looked up only when the floor itself overlapped. Each
                                ' hole that also overlaps the stair area becomes a separate
                                ' priority 5 entry with the floor's id and heights.
                                Dim colHoleGraphy = girderClass.GetHoleObj(m_doc, m_app, elemCrossFloor)
                                If (Not colHoleGraphy Is Nothing) AndAlso colHoleGraphy.Count > 0 Then
                                    For Each holeGraphy As GraphicsBlock In colHoleGraphy
                                        If OverlayClass.IsOverGraphy1(areaGraphy, holeGraphy) Then
                                            Dim pHoleOver As New OverObjClass
                                            pHoleOver.obj = holeGraphy
                                            pHoleOver.upHeight = tmpHeight1
                                            pHoleOver.downHeight = tmpHeight2
                                            pHoleOver.id = elemCrossFloor.Id.IntegerValue
                                            pHoleOver.priority = 5
                                            col.Add(pHoleOver)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' 区域内组件信息
            Dim compAreaInfo = New OverObjClass()
            ' The stair's own area, its id from curEle and its height range form the reference
            ' entry handed to GetOverObjWithoutRepeat along with every candidate.
            compAreaInfo.obj = areaGraphy
            compAreaInfo.id = curEle.Id.IntegerValue
            compAreaInfo.upHeight = upHeight
            compAreaInfo.downHeight = downHeight

            Dim colCompSortInfoWithoutRepeat As List(Of OverObjClass) = Nothing
            ' Only what GetOverObjWithoutRepeat returns is measured. The priorities and heights
            ' set above are what it receives to work with.
            GetOverObjWithoutRepeat(compAreaInfo, col, colCompSortInfoWithoutRepeat)
            If Not colCompSortInfoWithoutRepeat Is Nothing AndAlso colCompSortInfoWithoutRepeat.Count > 0 Then
                For Each subObj As OverObjClass In colCompSortInfoWithoutRepeat
                    ' Entries with id 0 are ignored. Every other entry is classified by its
                    ' element's component class name, looked up from the document.
                    If Not IsDBNull(subObj.id) AndAlso subObj.id <> 0 Then
                        Dim compDefName = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(subObj.id)), m_doc)
                        ' Branches are tested in order and the first match wins, so the name
                        ' groups take precedence over priority. A priority 6 entry adds to the
                        ' floor total only when its name matches none of them, and hole entries
                        ' (priority 5) are counted only if their name matches a group.
                        If compDefName = NumClass.Ssgj OrElse compDefName = NumClass.Ssgz OrElse compDefName = NumClass.Ssgj2 OrElse compDefName = NumClass.Ssgz2 Then
                            subGirderArea += subObj.obj.CalcArea()
                        ElseIf compDefName = NumClass.Sszz OrElse compDefName = NumClass.Sszz2 OrElse compDefName = NumClass.Sszz3 OrElse compDefName = NumClass.Sszz4 OrElse compDefName = "" Then
                            subPoleArea += subObj.obj.CalcArea()
                        ElseIf compDefName = "塔身" OrElse compDefName = "塔身2" Then
                            subTWallArea += subObj.obj.CalcArea()
                        ElseIf compDefName = NumClass.Sszz4 Then
                            subZMArea += subObj.obj.CalcArea()
                        ElseIf subObj.priority = 6 Then
                            subFloorArea += subObj.obj.CalcArea()
                        End If

                        ' col3DCheckId is keyed by the id string, so an element that contributes
                        ' several pieces is recorded once, and ids already present from earlier
                        ' calls are not added again.
                        If Not col3DCheckId.Contains(subObj.id.ToString) Then
                            col3DCheckId.Add(subObj.id, subObj.id.ToString)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
End Class
