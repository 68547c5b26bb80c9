' Lets the user pick elements, then moves the bottoms of the chosen columns and walls down to the
' top of the foundation elements found beneath them. For columns, a prism under the column's
' footprint collects intersecting elements. The base offset is then set from where the column's
' vertical axis meets those that IsBase accepts. For walls, the location curve is split where raft
' foundations or foundation beams lie below, and the pieces are sorted and merged. The wall is
' then deleted, rebuilt as one wall per piece, and its doors and windows are placed again in
' whichever new wall contains their point. Execute fills the document and application fields that
' every helper reads, so it must run first. Each element commits its own transactions, so changes
' made to earlier elements stay if a later one fails.
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports System
Imports System.Collections.Generic
Imports System.Collections
Imports RevitDevHelper
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitWinFrmClass
Imports RevitLibIxreVik
Imports System.Windows.Forms
Imports ComponentFunctionLib
Imports ComponentFunctionLib.Elem
Imports RevitGeometryLib

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
 Public Class GJZQSJCClass
    Implements IExternalCommand
    ''' <summary>
    ''' Set at the start of Execute and read by all the private helpers; they hold nothing between
    ''' commands beyond the last run.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    ''' <summary>
    ''' Collects the picked elements into a column list and a wall list, then adjusts all columns
    ''' before any wall. Each adjustment's Boolean result is ignored, so an element with no
    ''' foundation below is silently left as it was.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' Only the first entry is used, as the reference level passed to every column adjustment.
        Dim levels As List(Of Level) = RevitFloorClass.GetFloorLevels(m_activeDoc)
        Dim columnList As New List(Of Element)
        Dim wallList As New List(Of Element)
        Dim eleRefs As IList(Of Reference)
        ' PickObjects throws when the user cancels the pick. Catching it and returning Succeeded
        ' ends the command quietly with no changes.
        Try
            eleRefs = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
        Catch ex As Exception
            Return Result.Succeeded
        End Try
        For Each eleRef As Reference In eleRefs
            Dim ele As Element = m_activeDoc.GetElement(eleRef.ElementId)
            ' Both lists match the component-type value exactly and case-sensitively. A Nothing
            ' value matches no entry, so such elements are dropped.
            Dim gtlx As String = RevitDBOClass.GetProperValue(ele, m_activeDoc, "构件类型")
            Dim columnTypes() As String = {"框架柱", "墙柱", "构造柱"}
            Dim wallTypes() As String = {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "砖基础", "间壁墙"}
            ' The category and the component type must both match. Elements of any other category
            ' are ignored even if their type name is listed.
            If ele.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns OrElse ele.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Then
                ' Casting the array to IList exposes Contains, which compares each entry with
                ' Equals.
                If CType(columnTypes, IList).Contains(gtlx) Then
                    columnList.Add(ele)
                End If
            ElseIf ele.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                If CType(wallTypes, IList).Contains(gtlx) Then
                    wallList.Add(ele)
                End If
            End If
        Next
        For Each eleObj As Element In columnList
            '把框架构件的底部偏移设置为楼层的底到基础顶部的距离
            ResetBaseOffsetParam_Column(eleObj, levels(0))
        Next
        For Each eleObj As Element In wallList
            ResetBaseOffsetParam_Wall(eleObj)
        Next
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Sets a column's base offset so its bottom sits on the lowest foundation top found under its
    ''' axis. Returns False without opening a transaction when nothing suitable lies below.
    ''' </summary>
    Private Function ResetBaseOffsetParam_Column(ByVal elem As Element, ByVal level0 As Level) As Boolean

        ' Relies on implicit conversion, so the element must be a FamilyInstance with top and base
        ' level parameters.
        Dim columnInst As FamilyInstance = elem
        Dim topPt As XYZ = GeometryGraphy.GetLocationPoint(columnInst)
        Dim topLevelId As ElementId = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
        Dim baseLevelId As ElementId = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim topOff As Double = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble
        Dim bottomOff As Double = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble
        ' The probe line runs from the column's top down to 40.5 units below the reference level.
        ' Only the foundation tops it crosses count.
        Dim bottomPt As New XYZ(topPt.X, topPt.Y, (level0.Elevation - 40.5))
        Dim topPt1 As New XYZ(topPt.X, topPt.Y, topLevel.Elevation + topOff)
        Dim l1 As Line = Line.CreateBound(topPt1, bottomPt)
        ' Current column height. Example: top level 10, top offset 0, base level 0 and base offset
        ' 1 give h = 9.
        Dim h As Double = topLevel.Elevation + topOff - (baseLevel.Elevation + bottomOff)
        ' The column's outline edges are shifted up by h, then extruded downward by the probe's
        ' length, giving the search prism for nearby elements.
        Dim edgearr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_activeDoc.Application, elem, -1)
        Dim crvArr As CurveArray = GeometryClass.EdgeArrToCurveArrEx(edgearr)
        Dim newArr As New CurveArray
        For Each crv As Curve In crvArr
            Dim crv1 As Curve = crv.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, h)))
            newArr.Append(crv1)
        Next
        Dim searchSolid As Solid = GeometryClass.CreateSolidFormCurveArr(m_activeDoc, newArr, topPt1.Z - bottomPt.Z, New XYZ(0, 0, -1))
        Dim elems As IList(Of Element) = Nothing
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, searchSolid, elems, Nothing)
        ' An empty or missing result means nothing lies below, so the column stays unchanged.
        If elems Is Nothing OrElse elems.Count = 0 Then Return False
        ' 9999 marks "no foundation yet". The loop keeps the smallest per-foundation top, so the
        ' lowest of several foundations wins. Example: tops at 2 and 3 give zmax = 2.
        Dim zmax As Double = 9999
        For Each e As Element In elems
            If Not GeometryClassOther.IsBase(m_activeDoc, e) Then Continue For
            '获得基础的最高点所在的Z值
            Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, e)

            ' -9999 marks "probe did not touch this element". Otherwise tmpz becomes the highest
            ' endpoint of the probe's overlap with the solids, which is that element's top along
            ' the axis.
            Dim tmpz As Double = -9999
            For Each s As Solid In solids
                Dim interSection As SolidCurveIntersection = s.IntersectWithCurve(l1, Nothing)
                If interSection.SegmentCount = 0 Then Continue For
                For Each crv As Curve In interSection
                    Dim endPt0 As XYZ = crv.GetEndPoint(0)
                    Dim endPt1 As XYZ = crv.GetEndPoint(1)
                    tmpz = Math.Max(tmpz, Math.Max(endPt0.Z, endPt1.Z))
                Next
            Next
            If tmpz <= -9000 Then
                Continue For
            End If
            zmax = Math.Min(zmax, tmpz)
        Next
        ' Still at the sentinel: no accepted element met the probe.
        If zmax > 9000 Then
            Return False
        End If
        ' The transaction opens only once the new value is known, so early returns leave the model
        ' untouched.
        Dim tran As New Transaction(m_activeDoc, "ZQSJC")
        tran.Start()
        ' The offset is measured from the column's own base level, not the reference level.
        ' Example: zmax -1.5 with base level at 0 gives an offset of -1.5.
        Dim resetValue2 As Double = zmax - baseLevel.Elevation
        elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).Set(resetValue2)
        tran.Commit()
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds a wall so that each part sits on the foundation below it. It returns False when
    ''' there is nothing to change, and otherwise deletes the wall and creates replacements with
    ''' their doors and windows.
    ''' </summary>
    Private Function ResetBaseOffsetParam_Wall(ByVal elem As Element) As Boolean
        Dim wallInst As Wall = elem
        Dim curWallType As WallType = wallInst.WallType
        Dim topLevelId As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim baseLevelId As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim bottomOff As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        Dim userHeight As Double = elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
        ' Doors and windows are recorded by point and type before the wall is deleted, because
        ' deleting a host removes the instances it hosts.
        Dim openDatas As New List(Of OpeningData)
        ' FindInserts returns rectangular openings as well as family inserts. Only doors and
        ' windows are kept here.
        Dim openingIds As List(Of ElementId) = wallInst.FindInserts(True, False, False, False)
        For Each openingId As ElementId In openingIds
            Dim opening As Element = m_activeDoc.GetElement(openingId)
            If opening.Category.Id.IntegerValue = BuiltInCategory.OST_Windows OrElse opening.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                Dim opendata As New OpeningData()
                opendata.Point = GeometryGraphy.GetLocationPoint(opening)
                opendata.TypeId = opening.GetTypeId()
                openDatas.Add(opendata)
            End If
        Next
        ' Created here but started only after all geometry is computed, so every early Return
        ' leaves the document unchanged.
        Dim tran As New Transaction(m_activeDoc, "SBTG")
        Dim ln As Curve = GeometryGraphy.GetLocationCurve(elem)

        Dim resetDCurves As New List(Of Curve)
        Dim resetUCurves As New List(Of Curve)
        ' Fills two parallel lists by index. The D entry is a plan piece of the wall at its
        ' original height. The matching U entry is that piece lifted or lowered to the foundation
        ' top, which becomes the new wall bottom.
        GetBaseOffsetWallCurves(elem, ln, resetDCurves, resetUCurves)
        If resetUCurves.Count = 0 Then
            Return False
        End If
        Dim resetDCurves_Merge As New List(Of Curve)
        Dim resetUCurves_Merge As New List(Of Curve)
        If resetDCurves.Count = 1 Then
            resetUCurves_Merge.Add(resetUCurves(0))
            resetDCurves_Merge.Add(resetDCurves(0))
        ElseIf resetDCurves.Count > 1 Then
            Dim lnCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
            Dim startPt As XYZ = lnCurve.GetEndPoint(0)
            Dim orderIndexes As New List(Of Integer)
            Dim index As Integer = 0
            For Each dCurve As Curve In resetDCurves
                If orderIndexes.Count = 0 Then
                    orderIndexes.Add(index)
                    index += 1
                Else
                    Dim midPt As XYZ = GeometryGraphy.GetCenterPtForCurve(dCurve)
                    Dim hasInsertValue As Double = startPt.DistanceTo(midPt)
                    Dim hasInsert As Boolean = False
                    Dim index00 As Integer = 0
                    For Each temIndex As Integer In orderIndexes
                        Dim tempMidPt As XYZ = GeometryGraphy.GetCenterPtForCurve(resetDCurves(temIndex))
                        Dim tempValue As Double = startPt.DistanceTo(tempMidPt)
                        ' Strictly less, so a piece at the same distance as an existing one goes
                        ' after it.
                        If hasInsertValue < tempValue Then
                            hasInsert = True
                            orderIndexes.Insert(index00, index)
                            Exit For
                        End If
                        index00 += 1
                    Next
                    If hasInsert = False Then
                        orderIndexes.Add(index)
                    End If
                    index += 1
                End If
            Next
            ' Walks the sorted pieces and joins each one to the previous merged result when their
            ' bottom-line curves can be merged. The two lists stay parallel because both are
            ' popped and pushed together.
            For k As Integer = 0 To orderIndexes.Count - 1
                If k = 0 Then
                    resetUCurves_Merge.Add(resetUCurves(orderIndexes(0)))
                    resetDCurves_Merge.Add(resetDCurves(orderIndexes(0)))
                Else
                    Dim lastUcrv As Curve = resetUCurves_Merge(resetUCurves_Merge.Count - 1)
                    Dim lastDcrv As Curve = resetDCurves_Merge(resetDCurves_Merge.Count - 1)
                    Dim currUcrv As Curve = resetUCurves(orderIndexes(k))
                    Dim currDcrv As Curve = resetDCurves(orderIndexes(k))

                    Dim UmergeCrv As Curve = GeometryMath.MergeTwoCurve(lastUcrv, currUcrv)
                    ' A result of Nothing means the two pieces cannot be joined, so both stay as
                    ' separate walls.
                    If UmergeCrv IsNot Nothing Then
                        resetUCurves_Merge.RemoveAt(resetUCurves_Merge.Count - 1)
                        resetDCurves_Merge.RemoveAt(resetDCurves_Merge.Count - 1)
                        resetUCurves_Merge.Add(UmergeCrv)

                        Dim DmergeCrv As Curve = GeometryMath.MergeTwoCurve(lastDcrv, currDcrv)
                        resetDCurves_Merge.Add(DmergeCrv)
                    Else
                        resetUCurves_Merge.Add(currUcrv)
                        resetDCurves_Merge.Add(currDcrv)
                    End If
                End If
            Next
        End If
        '如果是水平墙则对Z方向上进行偏移，偏移到最下的偏移量
        If resetUCurves_Merge.Count = 1 Then
            ' A single level piece whose new bottom equals its old height needs no rebuild. The
            ' wall is left alone and False is returned.
            If GeometryMath.double_equals(resetUCurves_Merge(0).GetEndPoint(0).Z, resetUCurves_Merge(0).GetEndPoint(1).Z) Then
                Dim changez As Double = resetUCurves_Merge(0).GetEndPoint(0).Z - resetDCurves_Merge(0).GetEndPoint(0).Z
                If GeometryMath.double_equals(changez, 0) Then Return False
            End If
        End If
        Dim resetUCurves_ As New List(Of Curve)
        ' Returns one top line per merged plan piece, in the same order as resetDCurves_Merge. The
        ' flag tells whether the original wall's top edge slopes.
        Dim isRaise As Boolean = CalcNewresetUCurves(wallInst, resetDCurves_Merge, resetUCurves_)
        Dim newWalls As New List(Of Wall)
        tran.Start()
        ' Deleting here also removes the hosted doors and windows captured above. The replacement
        ' walls are created in the same transaction.
        m_activeDoc.Delete(wallInst.Id)
        Dim k0 As Integer = 0
        For Each v As Curve In resetUCurves_Merge
            ' With a sloped top, a four-sided profile is built. It runs along the computed top
            ' line, then down each end to the new bottom Z taken from v.
            If isRaise Then
                Dim resetu_ As Curve = resetUCurves_(k0)
                Dim newcurves As New List(Of Curve)
                Dim pt0 As New XYZ(resetu_.GetEndPoint(0).X, resetu_.GetEndPoint(0).Y, resetu_.GetEndPoint(0).Z)
                Dim pt1 As New XYZ(resetu_.GetEndPoint(1).X, resetu_.GetEndPoint(1).Y, resetu_.GetEndPoint(1).Z)
                Dim pt2 As New XYZ(pt1.X, pt1.Y, v.GetEndPoint(1).Z)
                Dim pt3 As New XYZ(pt0.X, pt0.Y, v.GetEndPoint(0).Z)
                Dim l1 As Line = GeometryClass.CreateLine(pt0, pt1)
                Dim l2 As Line = GeometryClass.CreateLine(pt1, pt2)
                Dim l3 As Line = GeometryClass.CreateLine(pt2, pt3)
                Dim l4 As Line = GeometryClass.CreateLine(pt3, pt0)
                ' Lines that come back Nothing are left out of the profile.
                If l1 IsNot Nothing Then newcurves.Add(l1)
                If l2 IsNot Nothing Then newcurves.Add(l2)
                If l3 IsNot Nothing Then newcurves.Add(l3)
                If l4 IsNot Nothing Then newcurves.Add(l4)
                Dim neww As Wall = GeometryClass.NewNonRectangularWall(m_activeDoc, newcurves, curWallType.Id, baseLevel.Id, True)
                newWalls.Add(neww)
            Else
                Dim resetu_ As Curve = resetUCurves_(k0)
                ' A level piece on a flat top becomes an ordinary wall. Example: bottom Z -1.5,
                ' top Z 3 and base level 0 give height 4.5 and base offset -1.5.
                If GeometryMath.double_equals(v.GetEndPoint(0).Z, v.GetEndPoint(1).Z) Then
                    Dim newHeight As Double = Math.Abs(v.GetEndPoint(0).Z - resetu_.GetEndPoint(0).Z)
                    Dim newBaseOffset As Double = v.GetEndPoint(0).Z - baseLevel.Elevation
                    Dim newWall As Wall = Wall.Create(m_activeDoc, resetu_, curWallType.Id, baseLevel.Id, newHeight, newBaseOffset, True, True)
                    newWalls.Add(newWall)
                Else
                    ' A sloped piece that is not a Line gets no replacement wall.
                    If TypeOf (v) Is Line Then
                        '将斜墙进行转换
                        Dim newcurves As New List(Of Curve)
                        ' The profile runs between the computed top line and the sloped
                        ' foundation top at each end.
                        Dim pt0 As New XYZ(resetu_.GetEndPoint(0).X, resetu_.GetEndPoint(0).Y, resetu_.GetEndPoint(0).Z)
                        Dim pt1 As New XYZ(resetu_.GetEndPoint(1).X, resetu_.GetEndPoint(1).Y, resetu_.GetEndPoint(1).Z)
                        Dim pt2 As New XYZ(pt1.X, pt1.Y, v.GetEndPoint(1).Z)
                        Dim pt3 As New XYZ(pt0.X, pt0.Y, v.GetEndPoint(0).Z)
                        Dim l1 As Line = GeometryClass.CreateLine(pt0, pt1)
                        Dim l2 As Line = GeometryClass.CreateLine(pt1, pt2)
                        Dim l3 As Line = GeometryClass.CreateLine(pt2, pt3)
                        Dim l4 As Line = GeometryClass.CreateLine(pt3, pt0)
                        If l1 IsNot Nothing Then newcurves.Add(l1)
                        If l2 IsNot Nothing Then newcurves.Add(l2)
                        If l3 IsNot Nothing Then newcurves.Add(l3)
                        If l4 IsNot Nothing Then newcurves.Add(l4)
                        Dim neww As Wall = GeometryClass.NewNonRectangularWall(m_activeDoc, newcurves, curWallType.Id, baseLevel.Id, True)
                        newWalls.Add(neww)
                    End If
                End If
            End If
            k0 += 1
        Next
        ' The walls are committed before hosting starts, so their geometry exists when the
        ' openings are tested and placed in the second transaction.
        tran.Commit()
        tran.Start()
        For Each opendata As OpeningData In openDatas
            Dim hostElem As Element = Nothing
            For Each candidate As Element In newWalls
                Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, candidate)
                If solids.Count > 0 Then
                    Dim testLine As Line = Line.CreateBound(New XYZ(opendata.Point.X, opendata.Point.Y, opendata.Point.Z - 20), New XYZ(opendata.Point.X, opendata.Point.Y, opendata.Point.Z + 20))
                    Dim inter As SolidCurveIntersection = solids(0).IntersectWithCurve(testLine, Nothing)
                    If inter.SegmentCount > 0 Then
                        hostElem = candidate
                    End If
                End If

            Next
            If hostElem IsNot Nothing Then
                Dim openingType As FamilySymbol = m_activeDoc.GetElement(opendata.TypeId)
                ' A family type must be active before an instance of it can be placed.
                If Not openingType.IsActive Then
                    openingType.Activate()
                End If
                Dim lev As Level = m_activeDoc.GetElement(hostElem.LevelId)
                ' The opening is placed at its old point, hosted by the matching wall, on that
                ' wall's level.
                m_activeDoc.Create.NewFamilyInstance(opendata.Point, openingType, hostElem, lev, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
            End If
        Next
        tran.Commit()
        Return True
    End Function
    ''' <summary>
    ''' Splits one wall curve at the first raft foundation or foundation beam found under it. It
    ''' appends the foundation-top line and the matching plan piece to the two lists, then recurses
    ''' on the leftover pieces. InCurve must not be Nothing, because it is transformed immediately.
    ''' </summary>
    Private Sub GetBaseOffsetWallCurves(ByVal elem As Element, Optional ByRef InCurve As Curve = Nothing,
                                        Optional ByRef resetDCurves As List(Of Curve) = Nothing,
                                        Optional ByRef resetUCurves As List(Of Curve) = Nothing)
        Dim wallInst As Wall = elem
        Dim curWallType As WallType = wallInst.WallType
        Dim topLevelId As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim baseLevelId As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
        Dim topLevel As Level = m_activeDoc.GetElement(topLevelId)
        Dim baseLevel As Level = m_activeDoc.GetElement(baseLevelId)
        Dim bottomOff As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        Dim topOff As Double = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
        Dim userHeight As Double = elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
        Dim upCurve As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, userHeight)))
        ' Search prism: a band of the wall's width around the curve, extruded downward by the wall
        ' height plus 50.5.
        Dim searchSolid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, InCurve, wallInst.Width, userHeight + 50.5, New XYZ(0, 0, -1))
        If searchSolid Is Nothing Then Return

        Dim intersectElems As List(Of Element) = Nothing
        ' Floors and structural framing instances are gathered separately and then combined into
        ' one list.
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), searchSolid, intersectElems)

        Dim intersectFams As List(Of Element) = Nothing
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, searchSolid, intersectFams, Nothing)

        intersectElems.AddRange(intersectFams)

        Dim zmax As Double = 9999
        Dim testFloors As New List(Of Element)
        For Each ele As Element In intersectElems
            Dim gtlx As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "构件类型", m_activeDoc)

            ' Raft foundations are kept sorted by ascending top-face height, sampled at face
            ' parameter (0.5, 0.5). A new element with equal height goes before the existing one.
            If gtlx = "筏板基础" Then
                Dim ffaces As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, ele)
                If ffaces.Count = 0 Then
                    Continue For
                End If
                Dim fface As Face = ffaces(0)

                Dim fface_z As Double = fface.Evaluate(New UV(0.5, 0.5)).Z
                If testFloors.Count = 0 Then
                    testFloors.Add(ele)
                Else
                    Dim k As Integer = 0
                    For Each testelem As Element In testFloors
                        Dim frefaces As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, testelem)
                        If frefaces.Count = 0 Then
                            Continue For
                        End If
                        Dim frface As Face = frefaces(0)
                        Dim zvalue1 As Double = frface.Evaluate(New UV(0.5, 0.5)).Z
                        If fface_z <= zvalue1 Then
                            testFloors.Insert(k, ele)
                            Exit For
                        End If
                        k += 1
                    Next
                    If k = testFloors.Count Then
                        testFloors.Add(ele)
                    End If
                End If
            End If
        Next
        Dim foundationBeams As New List(Of Element)
        For Each ele As Element In intersectElems
            Dim gtlx As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "构件类型", m_activeDoc)
            ' Foundation beams are sorted the same way in their own list.
            If gtlx = "基础梁" Then
                Dim ffaces As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, ele)
                If ffaces.Count = 0 Then
                    Continue For
                End If
                Dim fface As Face = ffaces(0)

                Dim fface_z As Double = fface.Evaluate(New UV(0.5, 0.5)).Z
                If foundationBeams.Count = 0 Then
                    foundationBeams.Add(ele)
                Else
                    Dim k As Integer = 0
                    For Each testelem As Element In foundationBeams
                        Dim ffaces1 As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, testelem)
                        If ffaces1.Count = 0 Then
                            Continue For
                        End If
                        Dim fface1 As Face = ffaces1(0)

                        Dim fface_z1 As Double = fface1.Evaluate(New UV(0.5, 0.5)).Z
                        If fface_z <= fface_z1 Then
                            foundationBeams.Insert(k, ele)
                            Exit For
                        End If
                        k += 1
                    Next
                    If k = foundationBeams.Count Then
                        foundationBeams.Add(ele)
                    End If
                End If
            End If
        Next
        ' Rafts come before beams, so a raft that cuts the curve is chosen over any beam.
        testFloors.AddRange(foundationBeams)
        ' With nothing below, the piece is returned unchanged as both its top and its bottom. The
        ' caller then sees no height change.
        If testFloors.Count = 0 Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return
        End If

        Dim refFloor As Element = Nothing
        Dim workCurve As Curve = InCurve
        Dim cutcoll As List(Of Curve) = Nothing
        ' Takes the first candidate whose outline, moved to the curve's height, cuts the curve.
        ' That element becomes the reference for the foundation top.
        For Each s As Element In testFloors
            Dim tmpArr1 As New CurveArray
            If TypeOf s Is Floor Then
                GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, s, tmpArr1, Nothing, 0, False)
            Else
                Dim edgearr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, s, 1)
                tmpArr1 = GeometryClass.EdgeArrToCurveArr(edgearr)
            End If
            ' The translation uses the difference between the curve's start Z and the outline's
            ' first point Z, so the cut happens in the curve's plane.
            Dim vect As New XYZ(0, 0, InCurve.GetEndPoint(0).Z - tmpArr1(0).GetEndPoint(0).Z)
            Dim newArr1 As New CurveArray
            For Each crv As Curve In tmpArr1
                Dim transf As Transform = Transform.CreateTranslation(vect)
                Dim crv1 As Curve = crv.CreateTransformed(transf)
                newArr1.Append(crv1)
            Next
            cutcoll = GeometryMath.CutCurve(workCurve, newArr1)
            ' When CutCurve leaves workCurve as Nothing, the original curve is restored and the
            ' next candidate is tried.
            If workCurve Is Nothing Then
                workCurve = InCurve
                cutcoll = Nothing
            Else
                refFloor = s
                Exit For
            End If
        Next
        If refFloor Is Nothing Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return
        End If
        ' Vertical probes at both ends of the piece run from the wall top down to 40.5 units below
        ' the base level.
        Dim resetDTopPt As New XYZ(workCurve.GetEndPoint(0).X, workCurve.GetEndPoint(0).Y, baseLevel.Elevation - 40.5)
        Dim toppoint As New XYZ(workCurve.GetEndPoint(0).X, workCurve.GetEndPoint(0).Y, baseLevel.Elevation + bottomOff + userHeight)

        Dim l1 As Line = GeometryClass.CreateLine(toppoint, resetDTopPt)
        Dim resetDTopPt1 As New XYZ(workCurve.GetEndPoint(1).X, workCurve.GetEndPoint(1).Y, baseLevel.Elevation - 40.5)
        Dim toppoint1 As New XYZ(workCurve.GetEndPoint(1).X, workCurve.GetEndPoint(1).Y, baseLevel.Elevation + bottomOff + userHeight)

        Dim l2 As Line = GeometryClass.CreateLine(toppoint1, resetDTopPt1)
        ' -9999 marks "no hit". Otherwise each value becomes the highest point where the probe
        ' meets the reference element, which is the foundation top at that end.
        Dim z0 As Double = -9999
        Dim z01 As Double = -9999
        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, refFloor)
        For Each s As Solid In solids
            Dim inter As SolidCurveIntersection = s.IntersectWithCurve(l1, Nothing)
            If inter.SegmentCount <> 0 Then
                For Each crv As Curve In inter
                    Dim pt0 As XYZ = crv.GetEndPoint(0)
                    Dim pt1 As XYZ = crv.GetEndPoint(1)
                    z0 = Math.Max(z0, Math.Max(pt0.Z, pt1.Z))
                Next
            End If
            Dim inter1 As SolidCurveIntersection = s.IntersectWithCurve(l2, Nothing)
            If inter1.SegmentCount <> 0 Then
                For Each crv As Curve In inter1
                    Dim pt0 As XYZ = crv.GetEndPoint(0)
                    Dim pt1 As XYZ = crv.GetEndPoint(1)
                    z01 = Math.Max(z01, Math.Max(pt0.Z, pt1.Z))
                Next
            End If
        Next

        ' When there is no hit, the start falls back to the wall's current bottom and the end
        ' falls back to the start value. A miss at both ends therefore yields a level line.
        If z0 < -9000 Then
            z0 = baseLevel.Elevation + bottomOff
        End If
        If z01 < -9000 Then z01 = z0
        Dim wallCurves As New List(Of Curve)
        If cutcoll IsNot Nothing AndAlso cutcoll.Count <> 0 Then
            For Each crv0 As Curve In cutcoll
                ' Leftover pieces shorter than 0.0164042 are merged into the current piece rather
                ' than becoming walls. Longer ones are processed again below.
                If crv0.Length < 0.0164042 Then
                    workCurve = ComponentFunctionLib.GeometryMath.MergeTwoCurve(workCurve, crv0)
                Else
                    wallCurves.Add(crv0)
                End If
            Next
        End If
        Dim uCurve As Curve = Nothing
        ' A Line becomes a possibly sloped line between the two end heights. An Arc is shifted as
        ' a whole to the higher of the two. Any other curve type leaves uCurve as Nothing.
        If TypeOf workCurve Is Line Then
            uCurve = GeometryClass.CreateLine(New XYZ(workCurve.GetEndPoint(0).X, workCurve.GetEndPoint(0).Y, z0), New XYZ(workCurve.GetEndPoint(1).X, workCurve.GetEndPoint(1).Y, z01))
        ElseIf TypeOf workCurve Is Arc Then
            Dim tempz As Double = Math.Max(z0, z01)
            Dim vect6 As New XYZ(0, 0, tempz - (baseLevel.Elevation + bottomOff))
            uCurve = workCurve.CreateTransformed(Transform.CreateTranslation(vect6))
        End If
        resetUCurves.Add(uCurve)
        resetDCurves.Add(workCurve)
        If wallCurves IsNot Nothing Then
            For Each crv As Curve In wallCurves
                ' Each leftover is handled by a fresh call on the same wall, appending to the same
                ' lists. Recursion stops when a piece has no cut or no leftovers.
                GetBaseOffsetWallCurves(elem, crv, resetDCurves, resetUCurves)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the top line for each plan piece from the original wall's top edge. A top edge that
    ''' slopes relative to the location curve makes the function return True.
    ''' </summary>
    Private Function CalcNewresetUCurves(ByVal elem As Element, ByVal resetDCurves As List(Of Curve),
                           ByRef resetUCurves_ As List(Of Curve)) As Boolean
        Dim isOnRamp As Boolean = False
        Dim lnCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        If TypeOf lnCurve Is Arc Then isOnRamp = False
        Dim angle As Double = 0
        Dim sameCurveArr As New CurveArray
        GeometryClass.GetCurveArrFromWall(m_activeDoc, m_app, elem, sameCurveArr, Nothing)
        Dim topLnCrv As Curve = Nothing
        Dim zmax As Double = -9999
        ' The profile curve with the highest midpoint is taken as the top edge.
        For Each crv As Curve In sameCurveArr
            Dim tempPt As XYZ = GeometryGraphy.GetCenterPtForCurve(crv)
            If topLnCrv Is Nothing Then
                zmax = tempPt.Z
                topLnCrv = crv
            Else
                If tempPt.Z > zmax Then
                    zmax = tempPt.Z
                    topLnCrv = crv
                End If
            End If
        Next
        '存在斜坡
        Dim vect1 As XYZ = topLnCrv.GetEndPoint(1) - topLnCrv.GetEndPoint(0)
        ' The angle between the top edge and the location curve gives the slope.
        Dim vect2 As XYZ = lnCurve.GetEndPoint(1) - lnCurve.GetEndPoint(0)
        angle = vect1.AngleTo(vect2)
        ' If the edge runs opposite to the location curve, it is reversed and the angle folded, so
        ' the angle stays between 0 and 90 degrees and both run the same way.
        If angle > Math.PI / 2 Then
            angle = Math.PI - angle
            topLnCrv = GeometryMath.ReverseCurve(topLnCrv)
            vect1 = topLnCrv.GetEndPoint(1) - topLnCrv.GetEndPoint(0)
        End If
        Dim topPt As XYZ = lnCurve.GetEndPoint(0)
        ' ih is the distance from the location start to the top edge's start, made negative when
        ' the top edge lies lower. Example: a start directly 3 above gives ih = 3.
        Dim ih As Double = lnCurve.GetEndPoint(0).DistanceTo(topLnCrv.GetEndPoint(0))
        If topLnCrv.GetEndPoint(0).Z < lnCurve.GetEndPoint(0).Z Then
            ih = -ih
        End If
        If Not GeometryMath.double_equals(angle, 0) Then isOnRamp = True
        Dim ss1 As Integer = 1
        ' The sign says whether the top rises or falls along the location curve.
        If vect1.Z >= 0 Then ss1 = 1 Else ss1 = -1
        For Each testcurve As Curve In resetDCurves
            Dim pt1 As XYZ = testcurve.GetEndPoint(0)
            Dim pt2 As XYZ = testcurve.GetEndPoint(1)
            Dim ln1 As Double = topPt.DistanceTo(pt1)
            Dim ln2 As Double = topPt.DistanceTo(pt2)
            ' Each end's height is its distance from the location start times tan(angle). Example:
            ' distance 10 and angle 0.1 rad add about 1.003, so a point at Z 0 with ih 3 ends near
            ' 4.003.
            Dim l1 As Double = ln1 * Math.Tan(angle)
            Dim l2 As Double = ln2 * Math.Tan(angle)
            Dim tcrv As Curve = GeometryClass.CreateLine(New XYZ(pt1.X, pt1.Y, pt1.Z + ih + ss1 * l1), New XYZ(pt2.X, pt2.Y, pt2.Z + ih + ss1 * l2))
            resetUCurves_.Add(tcrv)
        Next
        Return isOnRamp
    End Function
    ''' <summary>
    ''' Returns True only for elements whose component type is 现浇板 and whose category is floors or
    ''' structural foundation. When a level is given, the element's level must also lie above it, up
    ''' to and including the next level, or 50 above it when there is no next level.
    ''' </summary>
    Private Function IsFloor(ByVal doc As Document, ByVal elem As Element, Optional ByVal refLevel As Level = Nothing) As Boolean
        Dim gtlx As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        If gtlx Is Nothing OrElse gtlx <> "现浇板" Then Return False
        Dim baseElev As Double = refLevel.Elevation
        Dim nextLevel As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, refLevel)
        Dim topElev As Double = 0
        If nextLevel Is Nothing Then
            topElev = baseElev + 50
        Else
            topElev = nextLevel.Elevation
        End If

        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Floors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFoundation Then
            If refLevel Is Nothing Then Return True
            Dim actualLevel As Level = doc.GetElement(elem.Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId)
            If actualLevel.Elevation > baseElev AndAlso actualLevel.Elevation <= topElev Then
                Return True
            End If

            Return False
        End If
        Return False
    End Function
End Class
