' Raises or reshapes picked columns, walls and beams so that their tops meet the floor slabs above
' them, inside a Revit external command. Execute sorts the picked elements into three lists by
' class-name lookups and hands each element to its Reset method. The column path only rewrites the
' top offset. The wall and beam paths call a recursive splitter that cuts the location curve by
' slab outlines into paired lower (D) and upper (U) curves, sort and merge those pairs, then
' delete the element and rebuild it per piece. All helpers rely on the document fields that
' Execute sets first.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports RevitGeometryLib

''' <summary>
''' Manual transaction mode: Execute opens no transaction of its own, so each Reset method starts
''' and commits its own, and every element's change is committed separately.
''' </summary>
<TransactionAttribute(TransactionMode.[Manual])>
<RegenerationAttribute(RegenerationOption.[Manual])>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class GJSBTGClass
    Implements IExternalCommand

    ''' <summary>
    ''' Kept so the selection API can be reached through the UI application; set at the start of
    ''' every Execute call.
    ''' </summary>
    Dim m_revit As ExternalCommandData = Nothing

    ''' <summary>
    ''' Passed to the face-extraction helpers that take the application object as well as the
    ''' document.
    ''' </summary>
    Dim m_app As Application

    ''' <summary>
    ''' Document every helper reads and edits; it must be assigned before any Reset or Get method
    ''' runs, because none of them take the document as a parameter except IsFloor.
    ''' </summary>
    Dim m_activeDoc As Document

    ''' <summary>
    ''' Collects the picked elements into column, wall and beam lists, then processes them in that
    ''' order. It returns Succeeded whether or not any element changed, and it also returns
    ''' Succeeded when the pick is cancelled.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData,
                            ByRef message As String,
                            elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        '选择梁柱墙
        Dim columns As New List(Of Element)
        Dim walls As New List(Of Element)
        Dim beams As New List(Of Element)


        Dim refers As IList(Of Reference) = Nothing
        ' PickObjects throws when the user cancels the pick. That case is caught and reported as
        ' success, so nothing is changed and no error is shown.
        Try
            refers = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
        Catch ex As Exception
            Return Result.Succeeded
        End Try
        ' Only the ids are kept; each class-name lookup below filters this same id list again.
        Dim eleIds As New List(Of ElementId)
        For Each refer In refers
            eleIds.Add(refer.ElementId)
        Next
        Dim ref_eles As IList(Of Element)
        ' Each lookup returns either Nothing or a list. Nothing is skipped and a list is appended,
        ' so the order of these calls sets the order in which elements of one kind are processed.
        ' The three column names feed columns, the next six feed walls, and the last five feed
        ' beams.
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "框架柱", eleIds)
        If ref_eles IsNot Nothing Then
            columns.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "构造柱", eleIds)
        If ref_eles IsNot Nothing Then
            columns.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "墙柱", eleIds)
        If ref_eles IsNot Nothing Then
            columns.AddRange(ref_eles)
        End If

        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "砌体内墙", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "砌体外墙", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "砼外墙", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "砼内墙", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "间壁墙", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "砖基础", eleIds)
        If ref_eles IsNot Nothing Then
            walls.AddRange(ref_eles)
        End If

        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "框架梁", eleIds)
        If ref_eles IsNot Nothing Then
            beams.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "独立梁", eleIds)
        If ref_eles IsNot Nothing Then
            beams.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "次梁", eleIds)
        If ref_eles IsNot Nothing Then
            beams.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "连梁", eleIds)
        If ref_eles IsNot Nothing Then
            beams.AddRange(ref_eles)
        End If
        ref_eles = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_activeDoc, "暗梁", eleIds)
        If ref_eles IsNot Nothing Then
            beams.AddRange(ref_eles)
        End If

        ' Columns run first, then walls, then beams. Every Reset call commits its own transaction,
        ' so later elements see earlier edits, and an exception midway leaves the earlier commits
        ' in place. The Boolean results are ignored.
        For Each eleColumn In columns
            ResetTopOffsetParam_Column(eleColumn, Nothing)
        Next
        For Each eleWall In walls
            ResetTopOffsetParam_Wall(eleWall)
        Next
        For Each eleBeam In beams
            ResetTopOffsetParam_Beam(eleBeam)
        Next

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Finds the highest slab surface crossed by the column's vertical axis and sets the top offset
    ''' so the column ends there. It returns False without editing when no qualifying slab is hit.
    ''' The level0 argument is not read. elem is narrowed implicitly to FamilyInstance, so any other
    ''' element type throws an invalid-cast exception here.
    ''' </summary>
    Private Function ResetTopOffsetParam_Column(ByVal elem As Element, ByVal level0 As Level) As Boolean
        Dim column As FamilyInstance = elem

        '位置线
        Dim lpt As XYZ = GeometryGraphy.GetLocationPoint(column)
        Dim topLevelId As ElementId = column.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId()
        Dim baseLevelId As ElementId = column.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId()
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim topOffset As Double = column.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble()
        Dim baseOffset As Double = column.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble()
        ' The probe axis runs from the base level elevation to 40.5 above the current top (top
        ' level + top offset). Example: top level 10, offset 0 gives an upper Z of 50.5, so slabs
        ' somewhat above the present top are also reached.
        Dim lowerPoint As New Autodesk.Revit.DB.XYZ(lpt.X, lpt.Y, baseLevel.Elevation)
        Dim upperPoint As New Autodesk.Revit.DB.XYZ(lpt.X, lpt.Y, topLevel.Elevation + topOffset + 40.5)
        ' The axis is built top-down; only segment endpoints are read later, so its direction does
        ' not affect the result.
        Dim centerLine As Line = Line.CreateBound(upperPoint, lowerPoint)

        '构建顶面形状
        Dim colSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormElem(m_activeDoc,
                                                                                       elem,
                                                                                       upperPoint.Z - lowerPoint.Z,
                                                                                       -1,
                                                                                       New XYZ(0, 0, 1))
        Dim intersects As IList(Of Element) = Nothing
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, colSolid, intersects, Nothing)


        ' No touching element means no candidate support; the column is left as it is.
        If intersects Is Nothing OrElse intersects.Count = 0 Then
            Return False
        End If

        '将板定义为柱底的支撑，唯一没有开孔的构件
        Dim maxElevation As Double = -9999

        For Each support As Element In intersects
            ' Only elements accepted by IsFloor relative to the column's base level count as
            ' supports; other touching elements, such as beams or walls, are skipped.
            If Not IsFloor(m_activeDoc,
                           support,
                           baseLevel) Then
                Continue For
            End If
            Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, support)
            Dim eleval As Double = -9999
            For Each sld As Solid In solids
                ' IntersectWithCurve yields the parts of the axis inside this solid. The higher
                ' endpoint of each part is the slab top where the column passes. Example: a slab
                ' spanning Z 9.5 to 10 gives a segment 9.5 to 10, so eleval becomes 10.
                Dim intersectCurves As SolidCurveIntersection = sld.IntersectWithCurve(centerLine, Nothing)
                If intersectCurves.SegmentCount = 0 Then
                    Continue For
                End If
                For Each segCurve As Curve In intersectCurves
                    Dim pt0 As XYZ = segCurve.GetEndPoint(0)
                    Dim pt1 As XYZ = segCurve.GetEndPoint(1)
                    eleval = Math.Max(eleval, Math.Max(pt0.Z, pt1.Z))
                Next
            Next
            ' Across all qualifying slabs the highest top wins, so with slabs at 10 and 13 on the
            ' axis the column is taken to 13.
            maxElevation = Math.Max(maxElevation, eleval)
        Next

        If maxElevation < -9000 Then
            Return False
        End If

        Dim t As New Transaction(m_activeDoc, "SBTG")
        t.Start()
        ' The offset is measured from the unchanged top level. Example: a slab top at 10.2 and a
        ' top level at 10 give a new top offset of 0.2, which can also be negative when the slab
        ' lies below the top level.
        Dim newoffset As Double = maxElevation - topLevel.Elevation
        column.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(newoffset)
        t.Commit()

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds a wall so its top follows the slabs above it. The steps are: record the door and
    ''' window inserts, split the location curve into D/U pairs, sort and merge them, stop if the
    ''' single result already matches the current height, then delete the wall, create one wall per
    ''' merged piece, and re-place the recorded inserts. It returns False without editing when there
    ''' is no piece or nothing to change.
    ''' </summary>
    Private Function ResetTopOffsetParam_Wall(ByVal elem As Element) As Boolean
        Dim wallElem As Wall = elem
        Dim wType As WallType = wallElem.WallType
        Dim baseLevelId As ElementId = wallElem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
        Dim topLevelId As ElementId = wallElem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId()
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseOffset As Double = wallElem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()
        Dim topOffset As Double = wallElem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble()

        Dim openingDatas As New List(Of OpeningData)
        Dim openingIds As New List(Of ElementId)
        ' The arguments ask for rectangular openings only, with no shadows and no embedded walls
        ' or their inserts; the loop then keeps only doors and windows by category id.
        openingIds = wallElem.FindInserts(True, False, False, False)
        For Each eleId As ElementId In openingIds
            Dim opening As Element = m_activeDoc.GetElement(eleId)
            '矩形洞口
            Dim opData As OpeningData = Nothing
            If opening.Category.Id.IntegerValue = BuiltInCategory.OST_Windows OrElse
                opening.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                ' Location point and type are stored before the wall is deleted, because the
                ' re-placed inserts later in this method are built from this data alone.
                opData.Point = GeometryGraphy.GetLocationPoint(opening)
                opData.TypeId = opening.GetTypeId()
                openingDatas.Add(opData)
            End If
        Next

        '在窗或门位置新建窗和门
        Dim t As New Transaction(m_activeDoc, "SBTG")


        Dim ocurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        Dim resetDCurves As New List(Of Curve)
        Dim resetUCurves As New List(Of Curve)
        ' After this call the two lists are parallel: entry n of resetDCurves is the bottom of a
        ' piece and entry n of resetUCurves is its top.
        GetTopOffsetWallCurves(elem, ocurve, resetDCurves, resetUCurves)
        ' The splitter exits without adding anything when no sweep solid can be built; then the
        ' wall is left untouched.
        If resetUCurves.Count = 0 Then
            Return False
        End If

        Dim mergedDCurves As New List(Of Curve)
        Dim mergedUCurves As New List(Of Curve)
        If resetDCurves.Count = 1 Then
            mergedUCurves.Add(resetUCurves(0))
            mergedDCurves.Add(resetDCurves(0))
        ElseIf resetDCurves.Count > 1 Then
            ' The pieces are put in order along the wall by insertion-sorting their indexes on the
            ' distance from the location curve's start to each D curve's midpoint. Example:
            ' distances 5, 2, 8 give [0], then [1,0] because 2 < 5, then [1,0,2] because 8 is not
            ' smaller than any.
            Dim spt = GeometryGraphy.GetLocationCurve(elem).GetEndPoint(0)
            Dim mvindex As New List(Of Integer)
            Dim i As Integer = 0
            For Each cur In resetDCurves
                If mvindex.Count = 0 Then
                    mvindex.Add(i)
                    i = i + 1
                    Continue For
                End If

                Dim center = GeometryGraphy.GetCenterPtForCurve(cur)

                Dim dist = spt.DistanceTo(center)
                Dim is_insert As Boolean = False
                Dim j As Integer = 0
                For Each m In mvindex

                    Dim center2 As XYZ = GeometryGraphy.GetCenterPtForCurve(resetDCurves(m))
                    Dim dist2 As Double = spt.DistanceTo(center2)
                    If dist < dist2 Then
                        is_insert = True
                        ' The list being enumerated is changed here, and Exit For immediately
                        ' follows, so the enumeration is not continued over a modified list.
                        mvindex.Insert(j, i)
                        Exit For
                    End If
                    j = j + 1
                Next
                If Not is_insert Then
                    mvindex.Add(i)
                End If
                i = i + 1
            Next
            ' Walks the pieces in sorted order and tries to join each one to the last kept piece.
            ' Joining is decided only by MergeTwoCurve on the upper curves; when it succeeds, the
            ' lower curves are merged too so that the two lists stay index-aligned.
            For idx As Integer = 0 To mvindex.Count - 1
                If idx = 0 Then
                    mergedUCurves.Add(resetUCurves(mvindex(0)))
                    mergedDCurves.Add(resetDCurves(mvindex(0)))
                    Continue For
                End If
                '判断与上一段能否合并

                Dim lastUCurve As Curve = mergedUCurves.Item(mergedUCurves.Count - 1)
                Dim lastDCurve As Curve = mergedDCurves.Item(mergedDCurves.Count - 1)
                Dim pre_ucurve = resetUCurves(mvindex(idx))
                Dim pre_dcurve = resetDCurves(mvindex(idx))
                Dim can_merge = ComponentFunctionLib.GeometryMath.MergeTwoCurve(lastUCurve, pre_ucurve)
                If can_merge Is Nothing Then
                    mergedUCurves.Add(pre_ucurve)
                    mergedDCurves.Add(pre_dcurve)
                Else
                    ' The last kept pair is replaced by the merged pair rather than added to, so
                    ' the lists keep one entry per merged piece.
                    mergedUCurves.RemoveAt(mergedUCurves.Count - 1)
                    mergedDCurves.RemoveAt(mergedDCurves.Count - 1)
                    mergedUCurves.Add(can_merge)
                    Dim can_merge_d = ComponentFunctionLib.GeometryMath.MergeTwoCurve(lastDCurve, pre_dcurve)
                    mergedDCurves.Add(can_merge_d)
                End If

            Next
        End If

        ' One merged piece with a level top whose height above its bottom equals the current top
        ' offset means the wall already fits. Example: D at Z 0, U at Z 3, top offset 3 returns
        ' False before anything is deleted.
        If mergedUCurves.Count = 1 Then
            If ComponentFunctionLib.GeometryMath.double_equals(mergedUCurves(0).GetEndPoint(0).Z, mergedUCurves(0).GetEndPoint(1).Z) Then
                Dim heightDiff As Double = mergedUCurves(0).GetEndPoint(0).Z - mergedDCurves(0).GetEndPoint(0).Z
                If ComponentFunctionLib.GeometryMath.double_equals(heightDiff, topOffset) Then
                    Return False
                End If
            End If
        End If

        '检查是否需要重新合并
        Dim resetDCurves_ As New List(Of Curve)
        ' A True result means resetDCurves_ holds one adjusted bottom line for each merged piece,
        ' in the same order, and those replace mergedDCurves as the wall bottoms below.
        Dim canmerge As Boolean = CalcNewResetDCurves(wallElem, mergedDCurves, resetDCurves_)

        Dim newwalls As New List(Of Wall)
        t.Start()
        ' The original is deleted inside the same transaction that creates its replacements, so a
        ' failed commit does not leave a wall missing.
        m_activeDoc.Delete(wallElem.Id)

        Dim k As Integer = 0

        ' When the wall type's property value is one of these four strings, every new wall gets
        ' WALL_KEY_REF_PARAM set to 0, which is the wall centerline location line.
        Dim walltypelist() As String = {"内墙面", "外墙面", "墙裙", "踢脚线"}
        Dim walltypeName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(wType, "构件类型", m_activeDoc)
        Dim is_cjb As Boolean = False
        If walltypelist.Contains(walltypeName) = True Then
            is_cjb = True
        End If
        ' k indexes the bottom-curve list in step with the upper curve being visited. It is
        ' advanced on every path, including the skipped-height path, so top and bottom stay
        ' paired.
        For Each eletemp In mergedUCurves
            If canmerge Then
                ' A closed profile pt1→pt2→pt3→pt4→pt1 is built. The bottom edge comes from the
                ' adjusted D line, and the top corners reuse its XY with the Z of the matching U
                ' curve ends, so a sloped top produces a trapezoid. Any edge for which CreateLine
                ' returns Nothing is left out of the loop.
                Dim elecuv As Curve = resetDCurves_(k)
                Dim tempC As New List(Of Curve)
                Dim pt1temp As New XYZ(elecuv.GetEndPoint(0).X, elecuv.GetEndPoint(0).Y, elecuv.GetEndPoint(0).Z)
                Dim pt2temp As New XYZ(elecuv.GetEndPoint(1).X, elecuv.GetEndPoint(1).Y, elecuv.GetEndPoint(1).Z)
                Dim pt3temp As New XYZ(pt2temp.X, pt2temp.Y, eletemp.GetEndPoint(1).Z)
                Dim pt4temp As New XYZ(pt1temp.X, pt1temp.Y, eletemp.GetEndPoint(0).Z)
                Dim line1temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt1temp, pt2temp)
                Dim line2temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt2temp, pt3temp)
                Dim line3temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt3temp, pt4temp)
                Dim line4temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt4temp, pt1temp)
                If line1temp IsNot Nothing Then
                    tempC.Add(line1temp)
                End If
                If line2temp IsNot Nothing Then
                    tempC.Add(line2temp)
                End If
                If line3temp IsNot Nothing Then
                    tempC.Add(line3temp)
                End If
                If line4temp IsNot Nothing Then
                    tempC.Add(line4temp)
                End If
                Dim newWall As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, tempC, wType.Id, baseLevel.Id, True)
                If is_cjb = True Then
                    newWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                End If
                newwalls.Add(newWall)
            Else

                Dim elecu As Curve = mergedDCurves(k)
                ' A level top allows an ordinary wall. Its height is measured from base level plus
                ' base offset. Example: a top at Z 12, a base level at 0 and a base offset of 0.5
                ' give 11.5; a non-positive height creates no wall for that piece.
                If ComponentFunctionLib.GeometryMath.double_equals(eletemp.GetEndPoint(0).Z, eletemp.GetEndPoint(1).Z) Then
                    Dim wallHeight As Double = eletemp.GetEndPoint(0).Z - (baseLevel.Elevation + baseOffset)
                    If wallHeight <= 0 Then
                        k = k + 1
                        Continue For
                    End If

                    Dim wallTmp As Wall = Wall.Create(m_activeDoc, elecu, wType.Id, baseLevel.Id, wallHeight, baseOffset, True, True)
                    If is_cjb = True Then
                        wallTmp.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                    End If
                    newwalls.Add(wallTmp)
                Else
                    ' A sloped top gets a profile wall only when the upper curve is a Line; a
                    ' sloped Arc piece produces no wall on this path.
                    If TypeOf eletemp Is Line Then
                        Dim tempC As New List(Of Curve)
                        Dim pt1temp As New XYZ(elecu.GetEndPoint(0).X, elecu.GetEndPoint(0).Y, elecu.GetEndPoint(0).Z)
                        Dim pt2temp As New XYZ(elecu.GetEndPoint(1).X, elecu.GetEndPoint(1).Y, elecu.GetEndPoint(1).Z)
                        Dim pt3temp As New XYZ(pt2temp.X, pt2temp.Y, eletemp.GetEndPoint(1).Z)
                        Dim pt4temp As New XYZ(pt1temp.X, pt1temp.Y, eletemp.GetEndPoint(0).Z)
                        Dim line1temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt1temp, pt2temp)
                        Dim line2temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt2temp, pt3temp)
                        Dim line3temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt3temp, pt4temp)
                        Dim line4temp As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt4temp, pt1temp)
                        If line1temp IsNot Nothing Then
                            tempC.Add(line1temp)
                        End If
                        If line2temp IsNot Nothing Then
                            tempC.Add(line2temp)
                        End If
                        If line3temp IsNot Nothing Then
                            tempC.Add(line3temp)
                        End If
                        If line4temp IsNot Nothing Then
                            tempC.Add(line4temp)
                        End If

                        Dim newWall As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, tempC, wType.Id, baseLevel.Id, True)
                        If is_cjb = True Then
                            newWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                        End If
                        newwalls.Add(newWall)
                    End If
                End If

            End If
            k = k + 1
        Next
        ' The wall changes are committed before the openings are placed, so the new walls'
        ' geometry can be read by the solid queries below.
        t.Commit()


        '新建洞口
        t.Start()
        For Each eleData In openingDatas
            Dim haveSupport As Element = Nothing
            For Each wallTmp In newwalls
                Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, wallTmp)
                If solids.Count > 0 Then
                    Dim lineTest As Line = Line.CreateBound(New XYZ(eleData.Point.X, eleData.Point.Y, eleData.Point.Z - 20),
                                                            New XYZ(eleData.Point.X, eleData.Point.Y, eleData.Point.Z + 20))
                    Dim interscure As SolidCurveIntersection = solids(0).IntersectWithCurve(lineTest, Nothing)
                    If interscure.SegmentCount > 0 Then
                        haveSupport = wallTmp
                    End If
                End If
            Next
            If Not haveSupport Is Nothing Then
                ' Placing a family instance needs an active symbol, so an inactive type is
                ' activated before use.
                Dim openingType As FamilySymbol = m_activeDoc.GetElement(eleData.TypeId)
                If openingType.IsActive = False Then
                    openingType.Activate()
                End If

                ' The stored Z has the base level elevation added, and the instance is placed on
                ' the chosen host wall at that wall's level; an insert whose probe hits no new
                ' wall is not recreated.
                Dim point As New XYZ(eleData.Point.X, eleData.Point.Y, eleData.Point.Z + baseLevel.Elevation)
                Dim newLevel As Level = m_activeDoc.GetElement(haveSupport.LevelId)
                m_activeDoc.Create.NewFamilyInstance(point,
                                                     openingType,
                                                     haveSupport,
                                                     newLevel,
                                                     StructuralType.NonStructural)
            End If
        Next
        t.Commit()

        Return True

    End Function

    ''' <summary>
    ''' Recursive splitter for walls. It finds qualifying slabs above the given curve, picks the
    ''' highest slab whose shifted outline cuts the curve, and appends one D/U pair for the cut
    ''' piece. It then recurses on each leftover piece with the same lists. The lists are Optional
    ''' but must be passed in, because this method calls Add on them.
    ''' </summary>
    Private Sub GetTopOffsetWallCurves(ByVal elem As Element,
                                       Optional ByRef InCurve As Curve = Nothing,
                                       Optional ByRef resetDCurves As List(Of Curve) = Nothing,
                                       Optional ByRef resetUCurves As List(Of Curve) = Nothing)

        Dim wallElem As Wall = elem
        Dim wType As WallType = wallElem.WallType
        Dim baseLevelId As ElementId = wallElem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId()
        Dim topLevelId As ElementId = wallElem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId()
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseOffset As Double = wallElem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()
        Dim topOffset As Double = wallElem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble()

        ' The wall's location curve is swept to the wall's width and upward through top offset +
        ' 40.5, so slabs a little above the current top are still found.
        Dim wallsolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(m_activeDoc,
                                                                                         InCurve,
                                                                                         wallElem.Width,
                                                                                         topOffset + 40.5,
                                                                                         New XYZ(0, 0, 1))
        If wallsolid Is Nothing Then
            Exit Sub
        End If
        Dim intersects As IList(Of Element) = Nothing
        ' Unlike the column search, intersecting elements are limited to the Floor class here.
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), wallsolid, intersects)
        Dim topSupportElevation As Double = -9999

        Dim supportFloors As New List(Of Element)
        For Each support As Element In intersects
            If Not IsFloor(m_activeDoc,
                            support,
                            baseLevel) Then
                Continue For
            End If
            ' Besides passing IsFloor, a support must carry one of these two property values.
            Dim supcatName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(support, "构件类型", m_activeDoc)
            If supcatName <> "现浇板" AndAlso supcatName <> "筏板基础" Then
                Continue For
            End If
            '仅选择上表面空洞
            Dim FaceUs As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, support)
            If FaceUs.Count = 0 Then
                Continue For
            End If
            Dim topFace As Face = FaceUs.Item(0)
            Dim valuezz As Double = topFace.Evaluate(New UV(0.5, 0.5)).Z
            ' supportFloors is kept sorted by top elevation, highest first: a new slab goes before
            ' the first entry whose top is lower or equal. Example: tops 3, 5, 4 arrive and give
            ' [3], then [5,3], then [5,4,3].
            If supportFloors.Count = 0 Then
                supportFloors.Add(support)
            Else
                Dim i As Integer = 0
                For Each eletemp In supportFloors
                    Dim FaceUs2 As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, eletemp)
                    If FaceUs2.Count = 0 Then
                        Continue For
                    Else
                        Dim topFace2 As Face = FaceUs2.Item(0)
                        Dim point2 As XYZ = topFace2.Evaluate(New UV(0.5, 0.5))
                        If valuezz >= point2.Z Then
                            supportFloors.Insert(i, support)
                            Exit For
                        End If

                    End If

                    i = i + 1
                Next
                ' After an insertion the Count has grown past i, so this append runs only when no
                ' existing entry was lower, placing the slab last.
                If i = supportFloors.Count Then
                    supportFloors.Add(support)
                End If
            End If
        Next

        ' With no qualifying slab the piece keeps its own footprint, and its top is the same curve
        ' raised by the current top offset.
        If supportFloors.Count = 0 Then
            '无定位板支撑
            Dim copyCur As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, topOffset)))
            resetUCurves.Add(copyCur)
            resetDCurves.Add(InCurve)
        Else
            '获取定位板
            Dim locFloor As Floor = Nothing
            Dim cutInCurve As Curve = InCurve
            Dim resCurves As List(Of Curve) = Nothing
            ' Slabs are tried from highest to lowest. The first one whose outline cuts the curve
            ' becomes locFloor, and the loop stops there.
            For Each elefloor In supportFloors
                Dim crvArray As CurveArray = New CurveArray()
                Dim delta_h As XYZ = Nothing
                If TypeOf elefloor Is Floor Then
                    '上面定位板起始界面
                    ComponentFunctionLib.GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, elefloor, crvArray, Nothing, 0, True)
                End If
                ' The outline is shifted vertically so that the start of its first curve lies at
                ' the Z of the input curve's start, which makes the planar cut possible. Example:
                ' an input start at Z 0 and an outline at Z 3.2 give a shift of −3.2.
                delta_h = New XYZ(0, 0, (InCurve.GetEndPoint(0).Z - crvArray(0).GetEndPoint(0).Z))
                '向上下定位板空洞的点延伸一段，看是否是一个定位板空洞形成的切割是否是一条线
                '如果是一条线则是被空洞切开为两段梁需要重新处理
                Dim curvearrayupper As CurveArray = New CurveArray()

                For Each crv As Curve In crvArray
                    Dim upper_curve As Curve = crv.CreateTransformed(Transform.CreateTranslation(delta_h))

                    curvearrayupper.Append(upper_curve)
                Next
                ' The loop treats cutInCurve being Nothing after this call as this slab not
                ' applying, and then restores it and clears resCurves. Otherwise cutInCurve is
                ' used as the piece under this slab and resCurves as the leftover pieces for
                ' recursion.
                resCurves = ComponentFunctionLib.GeometryMath.CutCurve(cutInCurve, curvearrayupper)
                If cutInCurve Is Nothing Then
                    cutInCurve = InCurve
                    resCurves = Nothing
                Else
                    locFloor = elefloor
                    Exit For
                End If
            Next

            ' No slab cut the curve, so the same fallback as having no slab is used: the bottom is
            ' the input curve and the top is the input curve raised by the top offset.
            If locFloor Is Nothing Then
                Dim copyCur As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, topOffset)))
                resetUCurves.Add(copyCur)
                resetDCurves.Add(InCurve)
            Else

                '向梁头尾点延伸到板上下面
                Dim move1pt As XYZ = New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, baseLevel.Elevation - 40.5)
                Dim move2pt As XYZ = New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, baseLevel.Elevation + baseOffset + topOffset + 40.5)
                Dim move1Line As Line = ComponentFunctionLib.GeometryClass.CreateLine(move2pt, move1pt)

                Dim move3pt As XYZ = New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, baseLevel.Elevation - 40.5)
                Dim move4pt As XYZ = New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, baseLevel.Elevation + baseOffset + topOffset + 40.5)
                Dim move2Line As Line = ComponentFunctionLib.GeometryClass.CreateLine(move4pt, move3pt)

                Dim topeleval As Double = -9999
                Dim lowerSupportElevation As Double = -9999
                Dim solidsG As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, locFloor)
                ' For each end, the highest Z where its probe passes through the slab solid is
                ' kept. topeleval belongs to the start and lowerSupportElevation to the end; both
                ' are maxima.
                For Each sld As Solid In solidsG
                    Dim intersectCurves1 As SolidCurveIntersection = sld.IntersectWithCurve(move1Line, Nothing)
                    If intersectCurves1.SegmentCount <> 0 Then
                        For Each segCurve As Curve In intersectCurves1
                            Dim pt0 As XYZ = segCurve.GetEndPoint(0)
                            Dim pt1 As XYZ = segCurve.GetEndPoint(1)
                            topeleval = Math.Max(topeleval, Math.Max(pt0.Z, pt1.Z))
                        Next
                    End If

                    Dim intersectCurves2 As SolidCurveIntersection = sld.IntersectWithCurve(move2Line, Nothing)
                    If intersectCurves2.SegmentCount <> 0 Then
                        For Each segCurve As Curve In intersectCurves2
                            Dim pt0 As XYZ = segCurve.GetEndPoint(0)
                            Dim pt1 As XYZ = segCurve.GetEndPoint(1)
                            lowerSupportElevation = Math.Max(lowerSupportElevation, Math.Max(pt0.Z, pt1.Z))
                        Next
                    End If


                Next
                ' An end whose probe misses the slab keeps the Z of the cut piece at that end, so
                ' the top there is not raised.
                If topeleval < -9000 Then
                    topeleval = cutInCurve.GetEndPoint(0).Z
                End If
                If lowerSupportElevation < -9000 Then
                    lowerSupportElevation = cutInCurve.GetEndPoint(1).Z
                End If
                Dim newcurve As Curve = Nothing
                ' A straight piece gets a top line from start to end at the two probed heights, so
                ' it may slope. An arc piece is instead lifted whole so that it sits at the lower
                ' of the two heights. Example: base level 0, base offset 0 and probed heights 3
                ' and 3.4 lift the arc by 3.
                If TypeOf cutInCurve Is Line Then
                    newcurve = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, topeleval),
                                                                             New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, lowerSupportElevation))
                ElseIf TypeOf cutInCurve Is Arc Then
                    Dim minelval As Double = Math.Min(topeleval, lowerSupportElevation)

                    Dim F_iSOffset As XYZ = New XYZ(0.0, 0.0, minelval - (baseLevel.Elevation + baseOffset))
                    newcurve = cutInCurve.CreateTransformed(Transform.CreateTranslation(F_iSOffset))
                End If
                ' Added as a pair at the same index, which keeps the parallel-list rule that the
                ' callers depend on.
                resetUCurves.Add(newcurve)
                resetDCurves.Add(cutInCurve)
                ' Every leftover piece is run through the whole search again, so each can be cut
                ' by a different slab and adds its own pair or pairs.
                If resCurves IsNot Nothing Then
                    For Each retcuve In resCurves
                        '判断顶部标高
                        GetTopOffsetWallCurves(elem, retcuve, resetDCurves, resetUCurves)
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 修改板下的墙构件
    ''' </summary>
    Private Function CalcNewResetDCurves(ByVal elem As Element,
                                          ByVal resetDCurves As List(Of Curve),
                                           ByRef resetDCurves_ As List(Of Curve)) As Boolean

        ' Set when the wall's actual lower edge is tilted against, or at a different height from,
        ' its location curve; the method's result is this flag.
        Dim is_horizontal_curve As Boolean = False               '是否是水平线
        Dim Ocurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        ' Arc walls are not adjusted: the bottoms are copied through unchanged and False tells the
        ' caller to keep using mergedDCurves.
        If TypeOf Ocurve Is Arc Then
            resetDCurves_.AddRange(resetDCurves)
            Return False
        End If

        Dim length As Double = 0.0
        Dim crvArray As New CurveArray
        ComponentFunctionLib.GeometryClass.GetCurveArrFromWall(m_activeDoc,
                                                               m_app,
                                                               elem, crvArray,
                                                               Nothing)

        Dim curveCurve As Curve = Nothing
        Dim minZ As Double = 9999.0
        ' Among the curves of the wall's outline, the one with the lowest midpoint Z is taken as
        ' the bottom edge. minZ is overwritten by the first curve, so its start value of 9999
        ' never decides anything.
        For Each wallCurve As Curve In crvArray
            Dim centpt As XYZ = GeometryGraphy.GetCenterPtForCurve(wallCurve)
            If curveCurve Is Nothing Then
                minZ = centpt.Z
                curveCurve = wallCurve
            Else
                If centpt.Z < minZ Then
                    minZ = centpt.Z
                    curveCurve = wallCurve
                End If
            End If
        Next

        Dim vector1 As XYZ = curveCurve.GetEndPoint(1) - curveCurve.GetEndPoint(0)
        Dim vector2 As XYZ = Ocurve.GetEndPoint(1) - Ocurve.GetEndPoint(0)
        Dim angle_radian As Double = vector1.AngleTo(vector2)
        ' An angle above 90° means the bottom edge runs opposite to the location curve, so it is
        ' reversed and its direction recomputed. This keeps the angle between 0 and 90° and makes
        ' the start points correspond.
        If angle_radian > Math.PI / 2 Then
            angle_radian = Math.PI - angle_radian
            curveCurve = ComponentFunctionLib.GeometryMath.ReverseCurve(curveCurve)
            vector1 = curveCurve.GetEndPoint(1) - curveCurve.GetEndPoint(0)
        End If


        '墙定位线旋转问题
        Dim pause_pt As XYZ = Ocurve.GetEndPoint(0)

        ' Deltaz is the full 3D distance between the two start points, not only their height gap,
        ' and it is made negative when the bottom edge starts lower than the location curve.
        Dim Deltaz As Double = Ocurve.GetEndPoint(0).DistanceTo(curveCurve.GetEndPoint(0))
        If curveCurve.GetEndPoint(0).Z < Ocurve.GetEndPoint(0).Z Then
            Deltaz = -Deltaz
        End If
        ' Adjusted lines are produced only when the bottom edge is tilted or its start height
        ' differs from the location curve start; otherwise resetDCurves_ stays empty and False is
        ' returned.
        If Not ComponentFunctionLib.GeometryMath.double_equals(angle_radian, 0) OrElse
            Not ComponentFunctionLib.GeometryMath.double_equals(curveCurve.GetEndPoint(0).Z, Ocurve.GetEndPoint(0).Z) Then
            '必要的判断原曲线与板轮廓构建间是否有高度差，以及是否有高度差，有唯一高度差
            is_horizontal_curve = True
        End If

        Dim flip As Integer = 1

        '根据起点的Z判断
        If vector1.Z >= 0 Then
            flip = 1
        Else
            flip = -1
        End If

        If is_horizontal_curve Then
            ' Each bottom curve is lifted by Deltaz plus the rise of the tilt over that point's
            ' distance from the location start. Example: an angle of 0.1 rad and a distance of 10
            ' add 10·tan(0.1) ≈ 1.003, times flip. The result is always a line, one per input
            ' curve in the same order.
            For Each dCurve In resetDCurves
                Dim s_point As XYZ = dCurve.GetEndPoint(0)
                Dim e_point As XYZ = dCurve.GetEndPoint(1)

                Dim distance_ As Double = pause_pt.DistanceTo(s_point)
                Dim e_distance As Double = pause_pt.DistanceTo(e_point)
                '计算z方向 长度
                Dim deltaszz As Double = distance_ * Math.Tan(angle_radian)
                Dim deltaeszz As Double = e_distance * Math.Tan(angle_radian)

                Dim new_curve As Curve = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(s_point.X, s_point.Y, s_point.Z + Deltaz + flip * deltaszz),
                                                                                       New XYZ(e_point.X, e_point.Y, e_point.Z + Deltaz + flip * deltaeszz))
                resetDCurves_.Add(new_curve)
            Next
        End If
        Return is_horizontal_curve
    End Function
    ''' <summary>
    ''' 包括梁头尾向下剪板的存在
    ''' </summary>
    Private Function ResetTopOffsetParam_Beam(ByVal elem As Element) As Boolean
        Dim beam As FamilyInstance = elem
        Dim beamType As FamilySymbol = m_activeDoc.GetElement(beam.GetTypeId())
        Dim sCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        Dim baseLevelId As ElementId = beam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId()
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        ' The level used for slab searching comes from the helper given the reference level;
        ' without it the method exits before any edit.
        Dim topLevel As Level = RevitLibIxreVik.RevitFloorClass.GetLastFloorLevel(m_activeDoc, baseLevel)
        Dim startZoffset As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble()
        Dim endZoffset As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble()

        Dim t As New Transaction(m_activeDoc, "SBTG")
        Dim curveCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        Dim resetDCurves As New List(Of Curve)
        Dim resetUCurves As New List(Of Curve)
        GetTopOffsetBeamCurves(elem, curveCurve, resetDCurves, resetUCurves)

        If resetDCurves.Count = 0 OrElse topLevel Is Nothing Then
            Return False
        End If

        ' Slot 0 holds bottom (location) curves and slot 1 holds top curves, kept index-aligned,
        ' filled by the same sort-by-distance-from-start and merge-on-upper-curve procedure as the
        ' wall path.
        Dim TestNewCurves(1) As List(Of Curve)
        TestNewCurves(0) = New List(Of Curve)
        TestNewCurves(1) = New List(Of Curve)
        If resetDCurves.Count = 1 Then
            TestNewCurves(1).Add(resetUCurves(0))
            TestNewCurves(0).Add(resetDCurves(0))
        ElseIf resetDCurves.Count > 1 Then
            Dim spt = GeometryGraphy.GetLocationCurve(elem).GetEndPoint(0)
            Dim mvindex As New List(Of Integer)
            Dim i As Integer = 0
            For Each cur In resetDCurves
                If mvindex.Count = 0 Then
                    mvindex.Add(i)
                    i = i + 1
                    Continue For
                End If

                Dim center = GeometryGraphy.GetCenterPtForCurve(cur)

                Dim dist = spt.DistanceTo(center)
                Dim is_insert As Boolean = False
                Dim j As Integer = 0
                For Each m In mvindex

                    Dim center2 As XYZ = GeometryGraphy.GetCenterPtForCurve(resetDCurves(m))
                    Dim dist2 As Double = spt.DistanceTo(center2)
                    ' Inserting into mvindex while enumerating it is followed at once by Exit For,
                    ' so the loop never continues over the changed list.
                    If dist < dist2 Then
                        is_insert = True
                        mvindex.Insert(j, i)
                        Exit For
                    End If
                    j = j + 1
                Next
                If Not is_insert Then
                    mvindex.Add(i)
                End If
                i = i + 1
            Next
            For k As Integer = 0 To mvindex.Count - 1
                If k = 0 Then
                    TestNewCurves(1).Add(resetUCurves(mvindex(0)))
                    TestNewCurves(0).Add(resetDCurves(mvindex(0)))
                    Continue For
                End If
                '判断与上一段能否合并

                Dim TestNewuCurves As Curve = TestNewCurves(1).Item(TestNewCurves(1).Count - 1)
                Dim TestNewDCurves As Curve = TestNewCurves(0).Item(TestNewCurves(0).Count - 1)
                Dim pre_ucurve = resetUCurves(mvindex(k))
                Dim pre_dcurve = resetDCurves(mvindex(k))
                Dim can_merge = ComponentFunctionLib.GeometryMath.MergeTwoCurve(TestNewuCurves, pre_ucurve)
                If can_merge Is Nothing Then
                    TestNewCurves(1).Add(pre_ucurve)
                    TestNewCurves(0).Add(pre_dcurve)
                Else
                    TestNewCurves(1).RemoveAt(TestNewCurves(1).Count - 1)
                    TestNewCurves(0).RemoveAt(TestNewCurves(0).Count - 1)
                    TestNewCurves(1).Add(can_merge)
                    Dim can_merge_d = ComponentFunctionLib.GeometryMath.MergeTwoCurve(TestNewDCurves, pre_dcurve)
                    TestNewCurves(0).Add(can_merge_d)
                End If

            Next
        End If
        t.Start()
        ' The original beam is deleted inside the transaction that creates its replacements.
        m_activeDoc.Delete(beam.Id)
        Dim ii As Integer = 0
        For Each eletemp In TestNewCurves(1)
            Dim elecu As Curve = TestNewCurves(0)(ii)

            ' Each new beam uses the merged bottom curve as its location at the base level. Its
            ' end offsets are then set from the matching top curve relative to the base level.
            ' Example: a top start at Z 12.3 and a base level at 9 give a start offset of 3.3.
            Dim newbeam As FamilyInstance = m_activeDoc.GetElement(ComponentFunctionLib.GeometryClass.NewBeam(m_activeDoc,
                                                               beamType,
                                                               elecu,
                                                               baseLevel))
            '直接按照 z轴方向
            newbeam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).Set(eletemp.GetEndPoint(0).Z - baseLevel.Elevation)
            newbeam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).Set(eletemp.GetEndPoint(1).Z - baseLevel.Elevation)

            ii = ii + 1
        Next
        t.Commit()

        Return True

    End Function

    ''' <summary>
    ''' Recursive splitter for beams. It searches slabs on the upper level, cuts the curve by the
    ''' highest applicable slab outline, probes that slab at both ends of the cut piece for a sloped
    ''' top line, and recurses on the leftovers. The lists must be non-Nothing, because Add is
    ''' called on them.
    ''' </summary>
    Private Sub GetTopOffsetBeamCurves(ByVal elem As Element,
                                       Optional ByRef InCurve As Curve = Nothing,
                                       Optional ByRef resetDCurves As List(Of Curve) = Nothing,
                                       Optional ByRef resetUCurves As List(Of Curve) = Nothing)

        Dim beam As FamilyInstance = elem
        Dim beamType As FamilySymbol = m_activeDoc.GetElement(beam.GetTypeId())
        Dim sCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        Dim baseLevelId As ElementId = beam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId()
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim topLevel As Level = RevitLibIxreVik.RevitFloorClass.GetLastFloorLevel(m_activeDoc, baseLevel)
        Dim startZoffset As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble()
        Dim endZoffset As Double = beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble()

        '对曲线向下延迟
        Dim lineC As Curve = sCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -15)))

        '获取特定梁的支座图元
        Dim beamsolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(m_activeDoc,
                                                                                lineC,
                                                                                0.5,
                                                                                40.5 + 15,
                                                                                New XYZ(0, 0, 1))
        ' With no solid or no upper level nothing is added, so this piece contributes no pair; on
        ' the first call the caller then sees empty lists.
        If beamsolid Is Nothing OrElse topLevel Is Nothing Then
            Exit Sub
        End If
        Dim intersects As IList(Of Element) = Nothing
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), beamsolid, intersects)
        Dim topSupportElevation As Double = -9999

        Dim supportFloors As New List(Of Element)
        For Each support As Element In intersects
            ' Slabs are judged against the upper level, not the beam's reference level as in the
            ' wall path.
            If Not IsFloor(m_activeDoc,
                            support,
                            topLevel) Then
                Continue For
            End If
            Dim supcatName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(support, "构件类型", m_activeDoc)
            If supcatName <> "现浇板" AndAlso supcatName <> "筏板基础" Then
                Continue For
            End If
            '仅选择上表面空洞
            Dim FaceUs As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, support)
            If FaceUs.Count = 0 Then
                Continue For
            End If
            Dim topFace As Face = FaceUs.Item(0)
            Dim valuezz As Double = topFace.Evaluate(New UV(0.5, 0.5)).Z
            ' The same highest-top-first insertion order is used as in the wall splitter, so the
            ' highest slab that cuts the beam is chosen.
            If supportFloors.Count = 0 Then
                supportFloors.Add(support)
            Else
                Dim i As Integer = 0
                For Each eletemp In supportFloors
                    Dim FaceUs2 As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, eletemp)
                    If FaceUs2.Count = 0 Then
                        Continue For
                    Else
                        Dim topFace2 As Face = FaceUs2.Item(0)
                        Dim point2 As XYZ = topFace2.Evaluate(New UV(0.5, 0.5))
                        If valuezz >= point2.Z Then
                            supportFloors.Insert(i, support)
                            Exit For
                        End If

                    End If

                    i = i + 1
                Next
                If i = supportFloors.Count Then
                    supportFloors.Add(support)

                End If
            End If
        Next

        ' Without a qualifying slab the top equals the bottom, so the rebuilt beam keeps its own
        ' location heights.
        If supportFloors.Count = 0 Then
            '无定位板支撑
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
        Else
            '获取定位板
            Dim locFloor As Floor = Nothing
            Dim cutInCurve As Curve = InCurve
            Dim resCurves As List(Of Curve) = Nothing
            For Each elefloor In supportFloors
                Dim crvArray As CurveArray = New CurveArray()
                Dim delta_h As XYZ = Nothing
                If TypeOf elefloor Is Floor Then
                    '上面定位板起始界面
                    ComponentFunctionLib.GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, elefloor, crvArray, Nothing, 0, True)
                End If
                ' The outline is shifted so that the start of its first curve lies at the Z of the
                ' beam curve's start; the CutCurve result is read through cutInCurve and
                ' resCurves, as in the wall splitter.
                delta_h = New XYZ(0, 0, (InCurve.GetEndPoint(0).Z - crvArray(0).GetEndPoint(0).Z))
                '向上下定位板空洞的点延伸一段，看是否是一个定位板空洞形成的切割是否是一条线
                '如果是一条线则是被空洞切开为两段梁需要重新处理
                Dim curvearrayupper As CurveArray = New CurveArray()

                For Each crv As Curve In crvArray
                    Dim upper_curve As Curve = crv.CreateTransformed(Transform.CreateTranslation(delta_h))

                    curvearrayupper.Append(upper_curve)
                Next
                resCurves = ComponentFunctionLib.GeometryMath.CutCurve(cutInCurve, curvearrayupper)
                If cutInCurve Is Nothing Then
                    cutInCurve = InCurve
                    resCurves = Nothing
                Else
                    locFloor = elefloor
                    Exit For
                End If
            Next

            If locFloor Is Nothing Then
                resetUCurves.Add(InCurve)
                resetDCurves.Add(InCurve)
            Else
                '向梁头尾点延伸到板上下面
                Dim move1pt As XYZ = New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, topLevel.Elevation - 40.5)
                Dim move2pt As XYZ = New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, topLevel.Elevation + 40.5)
                Dim move1Line As Line = ComponentFunctionLib.GeometryClass.CreateLine(move2pt, move1pt)

                Dim move3pt As XYZ = New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, topLevel.Elevation - 40.5)
                Dim move4pt As XYZ = New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, topLevel.Elevation + 40.5)
                Dim move2Line As Line = ComponentFunctionLib.GeometryClass.CreateLine(move4pt, move3pt)

                Dim maxElevation As Double = -9999
                Dim lowerSupportElevation As Double = -9999
                Dim solidG As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, locFloor)
                For Each sld As Solid In solidG
                    Dim intersectCurves1 As SolidCurveIntersection
                    ' A failing intersection for one solid is swallowed, so that solid adds no
                    ' height. If every solid fails, the sentinel stays and the fallback below
                    ' applies.
                    Try
                        intersectCurves1 = sld.IntersectWithCurve(move1Line, Nothing)
                        If intersectCurves1.SegmentCount <> 0 Then
                            For Each segCurve As Curve In intersectCurves1
                                Dim pt0 As XYZ = segCurve.GetEndPoint(0)
                                Dim pt1 As XYZ = segCurve.GetEndPoint(1)
                                maxElevation = Math.Max(maxElevation, Math.Max(pt0.Z, pt1.Z))
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    Dim intersectCurves2 As SolidCurveIntersection
                    Try
                        intersectCurves2 = sld.IntersectWithCurve(move2Line, Nothing)
                        If intersectCurves2.SegmentCount <> 0 Then
                            For Each segCurve As Curve In intersectCurves2
                                Dim pt0 As XYZ = segCurve.GetEndPoint(0)
                                Dim pt1 As XYZ = segCurve.GetEndPoint(1)
                                lowerSupportElevation = Math.Max(lowerSupportElevation, Math.Max(pt0.Z, pt1.Z))
                            Next
                        End If
                    Catch ex As Exception

                    End Try
                Next
                ' An end that misses the slab keeps the cut piece's own Z at that end.
                If maxElevation < -9000 Then
                    maxElevation = cutInCurve.GetEndPoint(0).Z
                End If
                If lowerSupportElevation < -9000 Then
                    lowerSupportElevation = cutInCurve.GetEndPoint(1).Z
                End If

                Dim newcurve As Curve = Nothing
                ' The beam's top is always built as a straight line between the two probed end
                ' heights, even for a curved location.
                newcurve = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(cutInCurve.GetEndPoint(0).X, cutInCurve.GetEndPoint(0).Y, maxElevation),
                                                                         New XYZ(cutInCurve.GetEndPoint(1).X, cutInCurve.GetEndPoint(1).Y, lowerSupportElevation))

                resetUCurves.Add(newcurve)
                resetDCurves.Add(cutInCurve)
                If resCurves IsNot Nothing Then
                    For Each retcuve In resCurves
                        '判断顶部标高
                        GetTopOffsetBeamCurves(elem, retcuve, resetDCurves, resetUCurves)
                    Next
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Accepts an element as a supporting slab when three things hold. Its property value must
    ''' equal one fixed string, its category must be Floors or Structural Foundation, and its
    ''' level's elevation must lie above refLevel and at or below the next floor level. When there
    ''' is no next level, the upper limit is refLevel + 50.
    ''' </summary>
    Private Function IsFloor(ByVal doc As Document,
                             ByVal elem As Element,
                             Optional ByVal refLevel As Level = Nothing) As Boolean

        Dim catName As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If catName Is Nothing OrElse catName <> "现浇板" Then
            Return False
        End If
        ' refLevel is read here before any other use, so callers must pass a level even though the
        ' parameter is Optional.
        Dim lowerElevation As Double = refLevel.Elevation
        Dim nextFloorLevel As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, refLevel)
        Dim upperElevation As Double = 0

        If nextFloorLevel Is Nothing Then
            upperElevation = lowerElevation + 50
        Else
            upperElevation = nextFloorLevel.Elevation
        End If
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors OrElse
            elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            If refLevel Is Nothing Then
                Return True
            Else
                Dim baseLevel As Level = doc.GetElement(elem.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId())
                ' The lower bound is exclusive and the upper one inclusive. Example: refLevel at 0
                ' and the next level at 3.5 accept a slab on a level at 3.5 but reject one on a
                ' level at 0.
                If baseLevel.Elevation > lowerElevation AndAlso
                    baseLevel.Elevation <= upperElevation Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function


End Class
