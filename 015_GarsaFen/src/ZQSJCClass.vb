' Resets the bottoms of selected columns and walls so they sit on the top of the foundation-type
' elements found beneath them in the active Revit document. Execute stores the command data and
' document in the fields, gathers the elements, and hands each column and each wall to its own
' reset method. A column only gets a new base offset. A wall is measured against the foundations
' under its location curve, deleted and rebuilt as one or more walls, and then its doors and
' windows are placed again. Failures written to CheckResult objects are gathered and shown in a
' tree form.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports LockClass
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitGeometryLib


''' <summary>
''' 柱墙随基础顶
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)>
Public Class ZQSJCClass
    Implements IExternalCommand
    ''' <summary>
    ''' Runs the lock check and the open-form guard first. It then sets the shared fields, which
    ''' both reset methods read, so it must run before them. Elements come from the current
    ''' selection, or from a pick prompt when that selection holds no column or wall.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' Only the first item of the returned tuple is tested; when it is False the command fails
        ' before touching the document.
        If WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.结施).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        ' While the shared handler still holds a form reference the command returns Failed and
        ' changes nothing.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Autodesk.Revit.UI.Result.Failed
        End If
        m_revit = commandData

        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        ' Only the first returned level is used, as the lower reference for every column probe.
        Dim m_floor_levels As List(Of Level) = RevitFloorClass.GetFloorLevels(m_activeDoc)
        Dim colList As New List(Of Element)
        Dim wallList As New List(Of Element)
        Dim ColumnWallList As New List(Of Element)
        ' Structural and architectural columns both go to colList, walls go to wallList, and
        ' elements of any other category are dropped.
        ColumnWallList = RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)
        For Each e As Element In ColumnWallList
            If (e.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Or e.Category.Id.IntegerValue = BuiltInCategory.OST_Columns) Then
                colList.Add(e)
            ElseIf e.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                wallList.Add(e)
            End If
        Next

        Dim basefw As New List(Of CheckResult)
        ' The prompt appears only when the preselection yielded neither columns nor walls.
        ' Cancelling the pick raises an exception, which ends the command as Succeeded with
        ' nothing changed.
        If colList.Count = 0 AndAlso wallList.Count = 0 Then
            ColumnWallList.Clear()
            Dim pickRefList As IList(Of Reference) = Nothing
            Try
                pickRefList = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
            Catch ex As Exception
                Return Autodesk.Revit.UI.Result.Succeeded
            End Try
            For Each pickRef As Reference In pickRefList
                Dim pickElem As Element
                pickElem = m_activeDoc.GetElement(pickRef.ElementId)
                ColumnWallList.Add(pickElem)
            Next


            ' Picked elements are sorted with the same category rules as the preselection, so a
            ' pick holding only other categories leaves both lists empty.
            For Each e As Element In ColumnWallList
                If e.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Or e.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Then
                    colList.Add(e)
                ElseIf e.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
                    wallList.Add(e)
                End If
            Next

        End If

        ' Each element gets a fresh CheckResult, and only the results whose FailReason is no
        ' longer empty are kept for the report.
        Dim resetColCr As New List(Of CheckResult)
        For Each elem As Element In colList
            Dim cr As New CheckResult
            ResetBaseOffsetParam_Column(elem, m_floor_levels(0), cr)
            If cr.FailReason <> "" Then
                resetColCr.Add(cr)
            End If
        Next

        Dim resetWallCr As New List(Of CheckResult)
        For Each elem As Element In wallList
            Dim cr As New CheckResult
            ResetBaseOffsetParam_Wall(elem, cr)
            If cr.FailReason <> "" Then
                resetWallCr.Add(cr)
            End If
        Next

        ' basefw is pointed at the column list itself, so AddRange appends the wall results into
        ' that same list.
        basefw = resetColCr
        basefw.AddRange(resetWallCr)
        ' The report form is shown only when at least one failure was recorded. It is shown
        ' modeless, owned by the window wrapped from the process main window handle.
        If basefw.Count <> 0 Then
            Dim form As New ComponentFunctionLib.MisplacementForm
            form.InitTreeView(m_revit.Application.ActiveUIDocument, basefw)
            Dim ppid As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            form.Show(System.Windows.Forms.Control.FromHandle(ppid))
        End If

        Return Autodesk.Revit.UI.Result.Succeeded

    End Function
#Region "变量"
    ''' <summary>
    ''' Set in Execute and read by every helper; the helpers assume m_activeDoc and m_app are
    ''' already filled.
    ''' </summary>
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
#End Region
#Region "修改柱偏移值"
    ''' <summary>
    ''' Finds the foundation top under a column by running a vertical probe line from the column's
    ''' current bottom. Candidates are the elements that intersect a solid extruded down from the
    ''' column outline. Returns False and changes nothing when no candidate is hit or the offset is
    ''' read-only; otherwise it sets the base offset in its own transaction and returns True.
    ''' </summary>
    Private Function ResetBaseOffsetParam_Column(ByVal elem As Element, ByVal level0 As Level, ByRef cr As CheckResult) As Boolean
        Dim fi As FamilyInstance = elem
        Dim pt As XYZ = GeometryGraphy.GetLocationPoint(fi)
        Dim baseId As ElementId = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId
        Dim topId As ElementId = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
        Dim baseLevel As Level = m_activeDoc.GetElement(baseId)
        Dim TopLevel As Level = m_activeDoc.GetElement(topId)
        Dim baseOffset As Double = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble
        Dim TopOffset As Double = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble


        ' The probe runs from the current bottom (pt2) down to 40.5 below level0. Example: level0
        ' at 0 and a bottom at 0 give a probe from Z 0 to Z -40.5.
        Dim pt1 As XYZ = New XYZ(pt.X, pt.Y, level0.Elevation - 40.5)
        Dim pt2 As XYZ = New XYZ(pt.X, pt.Y, baseLevel.Elevation + baseOffset)
        Dim ln As Line = Line.CreateBound(pt2, pt1)

        ' cha is the bottom elevation minus the top elevation. Example: a base at 0 with offset 0
        ' and a top at 3 with offset 0 give -3, so every outline curve is moved down by 3.
        Dim cha As Double = baseLevel.Elevation + baseOffset - (TopLevel.Elevation + TopOffset)

        Dim newedgeArr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_activeDoc.Application, elem)
        Dim curveArr As CurveArray = GeometryClass.EdgeArrToCurveArrEx(newedgeArr)
        Dim newCurveArr As New CurveArray
        For Each curve As Curve In curveArr
            Dim nCurve As Curve = curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, cha)))
            newCurveArr.Append(nCurve)
        Next

        ' The extrusion depth equals the probe length pt2.Z - pt1.Z, 40.5 in the example above,
        ' and the solid is extruded in -Z.
        Dim so As Solid = GeometryClass.CreateSolidFormCurveArr(m_activeDoc, newCurveArr, pt2.Z - pt1.Z, New XYZ(0, 0, -1))

        Dim intersectList As IList(Of Element) = Nothing
        RevitIntersectClass.GetElementByInteserct(m_activeDoc, so, intersectList)

        ' Only intersecting elements that GeometryClassOther.IsBase accepts are measured.
        Dim baseElems As New List(Of Element)
        For Each e As Element In intersectList
            If Not GeometryClassOther.IsBase(m_activeDoc, e) Then Continue For
            baseElems.Add(e)
        Next
        ' For each base, down_z becomes the highest end point of the probe's intersection with any
        ' of its solids. down_up_z then keeps the lowest of those per-base tops. Example: hits
        ' topping at -1.2 and -2.0 give -2.0. The ±9999 starts and ±9000 checks mark "no hit".
        Dim down_up_z As Double = 9999
        For Each base As Element In baseElems
            Dim solid_list As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, base)
            Dim down_z As Double = -9999
            For Each s As Solid In solid_list
                Dim sectCur As SolidCurveIntersection = s.IntersectWithCurve(ln, Nothing)
                If sectCur.SegmentCount = 0 Then Continue For
                For Each cur As Curve In sectCur
                    Dim pt_e As XYZ = cur.GetEndPoint(0)
                    Dim pt_s As XYZ = cur.GetEndPoint(1)
                    down_z = Math.Max(down_z, Math.Max(pt_e.Z, pt_s.Z))
                Next
            Next

            If down_z > -9000 Then
                down_up_z = Math.Min(down_up_z, down_z)
            End If
        Next
        ' No base was hit, so the column keeps its offset and no failure is written to cr.
        If down_up_z > 9000 Then
            Return False
        End If

        If elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).IsReadOnly = True Then
            Return False
        End If
        ' Each column is changed in a separate transaction, so an earlier column's change stays
        ' committed even if a later one fails.
        Dim mtrans As New Transaction(m_activeDoc, "ZQSJC")
        mtrans.Start()
        ' The new value is measured from the column's base level elevation. Example: base level at
        ' 0 and a base top at -1.5 give -1.5.
        Dim new_offset As Double = down_up_z - baseLevel.Elevation
        elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).Set(new_offset)
        mtrans.Commit()

        Return True
    End Function
#End Region
#Region "修改墙偏移值"
    ''' <summary>
    ''' Rebuilds a wall so its bottom follows the foundations under it. The method first records the
    ''' wall's doors and windows, then collects paired lower and upper curves, orders and merges
    ''' them along the wall, and skips walls with nothing to change. It then deletes the wall,
    ''' creates replacements in one transaction and re-hosts the openings in a second one. Returns
    ''' False whenever it leaves the wall untouched.
    ''' </summary>
    Private Function ResetBaseOffsetParam_Wall(ByVal elem As Element, ByRef cr As CheckResult) As Boolean
        Dim wall As Wall = elem
        If Not elem.IsValidObject Then Return False
        Dim walltype As WallType = wall.WallType
        Dim baseId As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
        Dim topId As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim baseLevel As Level = m_activeDoc.GetElement(baseId)
        Dim TopLevel As Level = m_activeDoc.GetElement(topId)
        'Get offset
        Dim baseOffset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        Dim TopOffset As Double = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
        Dim oldOffset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        Dim openList As New List(Of OpeningData)
        ' Doors and windows are saved as location point and type id before the wall is deleted,
        ' because deleting the host also deletes the inserts it hosts.
        Dim openIDs As List(Of ElementId) = wall.FindInserts(True, False, False, False)
        For Each id As ElementId In openIDs
            Dim insert As Element = m_activeDoc.GetElement(id)
            If insert.Category.Id.IntegerValue = BuiltInCategory.OST_Windows OrElse _
                insert.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                Dim openData As New OpeningData
                openData.Point = GeometryGraphy.GetLocationPoint(insert)
                openData.TypeId = insert.GetTypeId()
                openList.Add(openData)
            End If
        Next
        Dim trans As New Transaction(m_activeDoc, "SBTG")
        Dim resetD_curves As New List(Of Curve) '重置后的下面参照曲线
        Dim resetU_curves As New List(Of Curve) '重置后的上面参照曲线
        Dim newWallCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        ' isFirst True lets a missing foundation be recorded in cr. The helper appends to the two
        ' lists in matching pairs, so index k of resetD_curves belongs with index k of
        ' resetU_curves.
        GetBaseOffsetWallCurves(elem, cr, True, newWallCurve, resetD_curves, resetU_curves)

        If resetU_curves.Count = 0 Then '上面曲线为空就不处理这个墙，以免把墙删了就没有了
            Return False
        End If

        Dim resetDCurves As New List(Of Curve)
        Dim resetUCurves As New List(Of Curve)
        ' A single pair is used as is; several pairs are reordered and merged below.
        If resetD_curves.Count = 1 Then
            resetUCurves.Add(resetU_curves(0))
            resetDCurves.Add(resetD_curves(0))
        ElseIf resetD_curves.Count > 1 Then
            '多基础情况下，重新排序曲线
            Dim wallCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
            Dim wallPt As XYZ = wallCurve.GetEndPoint(0)

            ' Insertion-sorts curve indexes by the distance from the wall's start point to each
            ' curve's center. Example: distances 5, 2, 8 give [0], then [1,0] because 2 < 5, then
            ' [1,0,2] because 8 is not smaller than any.
            Dim indexs As New List(Of Integer)
            Dim curveindex As Integer = 0
            For Each curve As Curve In resetD_curves
                If indexs.Count = 0 Then
                    indexs.Add(curveindex)
                    curveindex += 1
                Else
                    Dim curvePt As XYZ = GeometryGraphy.GetCenterPtForCurve(curve)
                    Dim centerDis As Double = wallPt.DistanceTo(curvePt)
                    Dim isInsert As Boolean = False
                    Dim insertIndex As Integer = 0
                    For Each oldCi As Integer In indexs
                        Dim pt1 = GeometryGraphy.GetCenterPtForCurve(resetD_curves(oldCi))
                        Dim dis As Double = wallPt.DistanceTo(pt1)
                        If centerDis < dis Then
                            isInsert = True
                            indexs.Insert(insertIndex, curveindex)
                            Exit For
                        End If
                        insertIndex += 1
                    Next
                    If Not isInsert Then
                        indexs.Add(curveindex)
                    End If
                    curveindex += 1
                End If
            Next
            ' Walks the sorted pairs and tries to merge each lower curve with the last one kept.
            ' On success both the lower and the upper entries are replaced by merged curves;
            ' otherwise the new pair is appended. Either way both lists stay the same length and
            ' aligned.
            For j As Integer = 0 To indexs.Count - 1
                If j = 0 Then
                    resetDCurves.Add(resetD_curves(indexs(0)))
                    resetUCurves.Add(resetU_curves(indexs(0)))
                Else
                    Dim oldD As Curve = resetDCurves(resetDCurves.Count - 1)
                    Dim oldU As Curve = resetUCurves(resetUCurves.Count - 1)
                    Dim newD As Curve = resetD_curves(indexs(j))
                    Dim newU As Curve = resetU_curves(indexs(j))
                    Dim dCurve As Curve = GeometryMath.MergeTwoCurve(oldD, newD)
                    If Not dCurve Is Nothing Then
                        resetDCurves.RemoveAt(resetDCurves.Count - 1)
                        resetUCurves.RemoveAt(resetUCurves.Count - 1)
                        resetDCurves.Add(dCurve)
                        Dim uCurve As Curve = GeometryMath.MergeTwoCurve(oldU, newU)
                        resetUCurves.Add(uCurve)
                    Else
                        resetDCurves.Add(newD)
                        resetUCurves.Add(newU)
                    End If
                End If
            Next
        End If

        If resetDCurves.Count = 1 Then
            ' A single horizontal lower curve whose height difference to its upper curve is zero
            ' leaves nothing to rebuild, so the wall is left as it is.
            If GeometryMath.double_equals(resetDCurves(0).GetEndPoint(0).Z, resetDCurves(0).GetEndPoint(1).Z) Then
                Dim nowHeight As Double = resetDCurves(0).GetEndPoint(0).Z - resetUCurves(0).GetEndPoint(0).Z
                If GeometryMath.double_equals(nowHeight, 0) Then
                    Return False
                End If
            End If
        End If

        Dim resetNewU As New List(Of Curve)
        ' Upper curves for sloped tops are derived from resetUCurves, one per entry in the same
        ' order. They are used only when the wall's top edge is not parallel to its location
        ' curve.
        Dim isHas3D As Boolean = Me.CalcNewresetUCurves(wall, resetUCurves, resetNewU)

        Dim newWalls As New List(Of Wall)
        ' Deletion and all creations share one transaction, so rolling it back would restore the
        ' original wall.
        trans.Start()
        m_activeDoc.Delete(wall.Id)
        Dim i As Integer = 0

        ' For the four listed type names, read from the type's property, every new wall gets
        ' WALL_KEY_REF_PARAM set to 0.
        Dim namestr() As String = {"内墙面", "外墙面", "墙裙", "踢脚线"}
        Dim type_name As String = RevitDBOClass.GetPropertyValue(walltype, "构件类型", m_activeDoc)
        Dim isCreateNonRectangularWall As Boolean = False
        If namestr.Contains(type_name) Then
            isCreateNonRectangularWall = True
        End If

        ' i indexes resetNewU and resetUCurves in step with resetDCurves.
        For Each newp As Curve In resetDCurves
            ' Sloped top: a closed profile is built from the upper curve's ends and the same XY
            ' points at the lower curve's end heights. Any side that comes back Nothing is left
            ' out of the loop.
            If isHas3D Then
                Dim upCurve As Curve = resetNewU(i)
                Dim onewall_list As New List(Of Curve)
                Dim st_pt As XYZ = New XYZ(upCurve.GetEndPoint(0).X, upCurve.GetEndPoint(0).Y, upCurve.GetEndPoint(0).Z)
                Dim e_pt As XYZ = New XYZ(upCurve.GetEndPoint(1).X, upCurve.GetEndPoint(1).Y, upCurve.GetEndPoint(1).Z)
                Dim e_pt2 As XYZ = New XYZ(e_pt.X, e_pt.Y, newp.GetEndPoint(1).Z)
                Dim s_pt2 As XYZ = New XYZ(st_pt.X, st_pt.Y, newp.GetEndPoint(0).Z)

                Dim uLine1 As Line = GeometryClass.CreateLine(st_pt, e_pt)
                Dim uLine2 As Line = GeometryClass.CreateLine(e_pt, e_pt2)
                Dim uLine3 As Line = GeometryClass.CreateLine(e_pt2, s_pt2)
                Dim uLine4 As Line = GeometryClass.CreateLine(s_pt2, st_pt)
                If Not uLine1 Is Nothing Then onewall_list.Add(uLine1)
                If Not uLine2 Is Nothing Then onewall_list.Add(uLine2)
                If Not uLine3 Is Nothing Then onewall_list.Add(uLine3)
                If Not uLine4 Is Nothing Then onewall_list.Add(uLine4)

                Dim newsw As Wall = GeometryClass.NewNonRectangularWall(m_activeDoc, onewall_list, walltype.Id, baseLevel.Id, True)
                If isCreateNonRectangularWall = True Then
                    newsw.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                End If
                newWalls.Add(newsw)
            Else
                Dim newp2 As Curve = resetUCurves(i)
                ' Horizontal lower curve: a plain wall is placed on the upper curve. Its height is
                ' the Z gap between the curves and its offset is measured from the base level.
                ' Example: base level 0, lower Z 0, upper Z -1.5 give height 1.5 and offset 0.
                If GeometryMath.double_equals(newp.GetEndPoint(0).Z, newp.GetEndPoint(1).Z) Then
                    Dim newwallwidth As Double = Math.Abs(newp.GetEndPoint(0).Z - newp2.GetEndPoint(0).Z)
                    Dim unconnectedHeight As Double = newp.GetEndPoint(0).Z - baseLevel.Elevation
                    Dim sw As Wall = Wall.Create(m_activeDoc, newp2, walltype.Id, baseLevel.Id, newwallwidth, unconnectedHeight, True, True)
                    If isCreateNonRectangularWall = True Then
                        sw.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                    End If
                    newWalls.Add(sw)
                ElseIf TypeOf newp Is Line Then
                    Dim onewall_list As New List(Of Curve)
                    Dim st_pt As XYZ = New XYZ(newp2.GetEndPoint(0).X, newp2.GetEndPoint(0).Y, newp2.GetEndPoint(0).Z)
                    Dim e_pt As XYZ = New XYZ(newp2.GetEndPoint(1).X, newp2.GetEndPoint(1).Y, newp2.GetEndPoint(0).Z)
                    Dim e_pt2 As XYZ = New XYZ(e_pt.X, e_pt.Y, newp.GetEndPoint(1).Z)
                    Dim s_pt2 As XYZ = New XYZ(st_pt.X, st_pt.Y, newp.GetEndPoint(0).Z)

                    Dim uLine1 As Line = GeometryClass.CreateLine(st_pt, e_pt)
                    Dim uLine2 As Line = GeometryClass.CreateLine(e_pt, e_pt2)
                    Dim uLine3 As Line = GeometryClass.CreateLine(e_pt2, s_pt2)
                    Dim uLine4 As Line = GeometryClass.CreateLine(s_pt2, st_pt)
                    If Not uLine1 Is Nothing Then onewall_list.Add(uLine1)
                    If Not uLine2 Is Nothing Then onewall_list.Add(uLine2)
                    If Not uLine3 Is Nothing Then onewall_list.Add(uLine3)
                    If Not uLine4 Is Nothing Then onewall_list.Add(uLine4)

                    Dim newsw As Wall = GeometryClass.NewNonRectangularWall(m_activeDoc, onewall_list, walltype.Id, baseLevel.Id, True)
                    If isCreateNonRectangularWall = True Then
                        newsw.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                    End If
                    newWalls.Add(newsw)
                End If
            End If
            i += 1
        Next

        ' The first commit lets the new walls' solids be read, so the openings are placed in a
        ' second transaction.
        trans.Commit()
        trans.Start()

        ' A vertical line of ±20 through the saved point picks the host. If several new walls'
        ' first solids are crossed, the last one wins; with none, the opening is not recreated.
        For Each open As OpeningData In openList
            Dim hasWall As Element = Nothing
            For Each w As Element In newWalls
                Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, w)
                If solids.Count > 0 Then
                    Dim openline As Line = Line.CreateBound(New XYZ(open.Point.X, open.Point.Y, open.Point.Z - 20), New XYZ(open.Point.X, open.Point.Y, open.Point.Z + 20))
                    Dim intersectCur As SolidCurveIntersection = solids(0).IntersectWithCurve(openline, Nothing)
                    If intersectCur.SegmentCount > 0 Then
                        hasWall = w
                    End If
                End If
            Next

            If Not hasWall Is Nothing Then
                Dim openType As FamilySymbol = m_activeDoc.GetElement(open.TypeId)
                ' A family symbol must be active before an instance of it can be placed.
                If (openType.IsActive = False) Then
                    openType.Activate()
                End If
                Dim level_old As Level = m_activeDoc.GetElement(hasWall.LevelId)
                m_activeDoc.Create.NewFamilyInstance(open.Point, openType, hasWall, level_old, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
            End If
        Next

        trans.Commit()

        Return True
    End Function
#End Region
#Region "得到墙所在的基础、降板的曲线"
    ''' <summary>
    ''' Finds the foundation under part of a wall's location curve and appends one lower and upper
    ''' curve pair. It then recurses on the pieces of the curve not covered by that foundation.
    ''' Every geometry read is wrapped in a transaction group that is rolled back, so the temporary
    ''' unjoins leave the model unchanged. This means it must be called while no transaction is
    ''' open.
    ''' </summary>
    Private Sub GetBaseOffsetWallCurves(ByVal elem As Element, ByRef cr As CheckResult, ByRef isFirst As Boolean, ByVal InCurve As Curve, Optional ByRef resetDCurves As List(Of Curve) = Nothing, Optional ByRef resetUCurves As List(Of Curve) = Nothing)
        Dim curve As Curve
        ' Lines and arcs are rebuilt from their end points (and the arc from its midpoint at
        ' normalized parameter 0.5); other curve types are used as passed.
        If TypeOf InCurve Is Line Then
            '处理下面曲线是line的wall
            curve = Line.CreateBound(InCurve.GetEndPoint(0), InCurve.GetEndPoint(1))
        ElseIf TypeOf InCurve Is Arc Then
            '处理下面曲线是arc的wall
            curve = Arc.Create(InCurve.GetEndPoint(0), InCurve.GetEndPoint(1), InCurve.Evaluate(0.5, True))
        Else
            curve = InCurve
        End If

        Dim wall As Wall = elem
        Dim walltype As WallType = wall.WallType
        Dim baseId As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId
        Dim topId As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim baseLevel As Level = m_activeDoc.GetElement(baseId)
        Dim TopLevel As Level = m_activeDoc.GetElement(topId)
        'Get offset
        Dim baseOffset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        Dim TopOffset As Double = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
        Dim oldOffset As Double = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble

        Dim newLine As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, oldOffset)))
        ' The search solid follows InCurve with the wall's width and extends downward by oldOffset
        ' + 50.5. Example: offset -1 gives depth 49.5. If no solid is made, nothing is appended
        ' and the caller skips the wall.
        Dim resultCurve As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, InCurve, wall.Width, oldOffset + 50.5, New XYZ(0, 0, -1))


        If resultCurve Is Nothing Then
            Return
        End If
        Dim intersectList As List(Of Element) = Nothing
        ' Floors, structural foundation instances and generic model instances are all collected,
        ' then filtered by IsBase.
        RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), resultCurve, intersectList)
        Dim famInstanceList As List(Of Element) = Nothing
        RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFoundation, resultCurve, famInstanceList)
        intersectList.AddRange(famInstanceList)
        Dim famInstanceList2 As List(Of Element) = Nothing
        RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel, resultCurve, famInstanceList2)
        intersectList.AddRange(famInstanceList2)
        Dim baseElems As New List(Of Element)
        For Each e As Element In intersectList
            If Not GeometryClassOther.IsBase(m_activeDoc, e) Then Continue For
            baseElems.Add(e)
        Next


        ' Only the first call records a failure. A recursive call with no base falls through and
        ' appends its piece as both lower and upper curve.
        If baseElems.Count = 0 AndAlso isFirst = True Then
            cr.FunctionName = "柱墙随基础顶"
            cr.FailReason = "墙未找到对应基础构件"
            cr.ProcessingMode = "墙中心线范围内未找到基础构件，基础构件支持以下构件类型:筏板基础，基础梁，条形基础，请检查模型和基础构件类型后重新布置。"
            cr.ElemID = elem.Id.ToString
            Return
        End If

        Dim baseBottomZ As Double = 9999
        Dim baseInstance As New List(Of Element)
        ' Unjoining inside the group gives standalone geometry to read. Rolling the group back
        ' undoes the unjoin.
        For Each base In baseElems
            Dim t As New TransactionGroup(m_activeDoc, "qx")
            t.Start()
            Dim rt As New Transaction(m_activeDoc, "qxlj")
            rt.Start()
            RevitVersionClass.UnjoinGeometry(m_activeDoc, base, False)
            rt.Commit()
            Dim ufaces_1 As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, base)

            If ufaces_1.Count = 0 Then
                t.RollBack()
                Continue For
            End If
            Dim pface_1 As Face = ufaces_1(0)
            ' Bases are insertion-sorted ascending by top face Z. Example: tops 2, 0, 1 give [2],
            ' then [0,2], then [0,1,2], so the lowest top is tried first. A base without top faces
            ' is skipped.
            Dim baseZ As Double = pface_1.Evaluate(New UV(0.5, 0.5)).Z
            If baseInstance.Count = 0 Then
                baseInstance.Add(base)
            Else
                Dim k As Integer = 0
                For Each temp In baseInstance
                    Dim ufaces_2 As List(Of PlanarFace) = GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, temp)
                    If ufaces_2.Count = 0 Then
                        Continue For
                    End If
                    Dim pface_2 As Face = ufaces_2(0)
                    Dim tempface As Double = pface_2.Evaluate(New UV(0.5, 0.5)).Z
                    If baseZ <= tempface Then
                        baseInstance.Insert(k, base)
                        Exit For
                    End If
                    k += 1
                Next
                '最上面找到了
                If k = baseInstance.Count Then
                    baseInstance.Add(base)
                End If
            End If
            t.RollBack()
        Next

        ' With no usable base, the piece is appended as both curves, which later counts as zero
        ' height.
        If baseInstance.Count = 0 Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return
        End If
        Dim baseCrPt_elem As Element = Nothing
        Dim baseCrPt As Curve = InCurve
        Dim baseCurve As List(Of Curve) = Nothing
        ' Tries bases lowest top first. Each base's plan outline is moved so its first curve
        ' starts at InCurve's height, then cut against the current curve. The first base for which
        ' baseCrPt is still set after CutCurve is used. The pieces CutCurve returns are handled as
        ' leftovers below.
        For Each base In baseInstance

            Dim selectEdgeArr As New CurveArray
            Dim t As New TransactionGroup(m_activeDoc, "qx")
            t.Start()
            Dim rt As New Transaction(m_activeDoc, "qxlj")
            rt.Start()
            RevitVersionClass.UnjoinGeometry(m_activeDoc, base, False)
            rt.Commit()
            If TypeOf base Is Floor Then
                GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, base, selectEdgeArr)
            Else

                Dim newedgeArr As EdgeArray = GeometryClass.GetPmEdgeArrFromInstance(m_activeDoc, m_app, base, 1)
                selectEdgeArr = GeometryClass.EdgeArrToCurveArr(newedgeArr)
            End If
            t.RollBack()
            If selectEdgeArr.Size = 0 Then
                Continue For
            End If

            Dim cha As New XYZ(0, 0, InCurve.GetEndPoint(0).Z - selectEdgeArr(0).GetEndPoint(0).Z)
            Dim sectionCurveArr As New CurveArray
            For Each cur As Curve In selectEdgeArr
                Dim newC As Curve = cur.CreateTransformed(Transform.CreateTranslation(cha))
                sectionCurveArr.Append(newC)
            Next

            baseCurve = GeometryMath.CutCurve(baseCrPt, sectionCurveArr)

            If baseCrPt Is Nothing Then
                baseCrPt = InCurve
                baseCurve = Nothing
                Continue For
            Else
                baseCrPt_elem = base
                Exit For
            End If
        Next

        ' No base cut the curve, so the piece is appended unchanged as both curves.
        If baseCrPt_elem Is Nothing Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return
        End If

        ' Two vertical probes, at the start and end of the covered piece, run from the wall's
        ' current bottom down to 40.5 below its base level.
        Dim stpt As New XYZ(baseCrPt.GetEndPoint(0).X, baseCrPt.GetEndPoint(0).Y, baseLevel.Elevation - 40.5)
        Dim stpt_1 As New XYZ(baseCrPt.GetEndPoint(0).X, baseCrPt.GetEndPoint(0).Y, baseLevel.Elevation + baseOffset)
        Dim ln1 As Line = GeometryClass.CreateLine(stpt_1, stpt)
        Dim ept As New XYZ(baseCrPt.GetEndPoint(1).X, baseCrPt.GetEndPoint(1).Y, baseLevel.Elevation - 40.5)
        Dim ept_1 As New XYZ(baseCrPt.GetEndPoint(1).X, baseCrPt.GetEndPoint(1).Y, baseLevel.Elevation + baseOffset)
        Dim ln2 As Line = GeometryClass.CreateLine(ept_1, ept)

        Dim stZ As Double = -9999
        Dim endZ As Double = -9999
        Dim t1 As New TransactionGroup(m_activeDoc, "qx")
        t1.Start()
        Dim rt1 As New Transaction(m_activeDoc, "qxlj")
        rt1.Start()
        RevitVersionClass.UnjoinGeometry(m_activeDoc, baseCrPt_elem, False)
        rt1.Commit()
        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, baseCrPt_elem)


        ' Any solid under 0.009 volume records a failure, even on recursive calls. The group is
        ' rolled back and the method returns without appending.
        For Each s As Solid In solids
            Dim volume As Double = s.Volume
            If volume < 0.009 Then
                cr.FunctionName = "柱墙随基础顶"
                cr.FailReason = "墙对应基础构件体积过小"
                cr.ProcessingMode = "因墙体下方基础构件体积太小，导致未找到偏移值，请双击构件定位后，手动调整偏移值。"
                cr.ElemID = elem.Id.ToString
                t1.RollBack()
                Return
            End If
            ' stZ and endZ become the highest intersection points along the start and end probes
            ' over all solids.
            Dim sectCur As SolidCurveIntersection = s.IntersectWithCurve(ln1, Nothing)
            If sectCur.SegmentCount <> 0 Then
                For Each cur As Curve In sectCur
                    Dim pt_e As XYZ = cur.GetEndPoint(0)
                    Dim pt_s As XYZ = cur.GetEndPoint(1)
                    stZ = Math.Max(stZ, Math.Max(pt_e.Z, pt_s.Z))
                Next
            End If
            Dim sectCureE As SolidCurveIntersection = s.IntersectWithCurve(ln2, Nothing)
            If sectCureE.SegmentCount <> 0 Then
                For Each cur As Curve In sectCureE
                    Dim pt_e As XYZ = cur.GetEndPoint(0)
                    Dim pt_s As XYZ = cur.GetEndPoint(1)
                    endZ = Math.Max(endZ, Math.Max(pt_e.Z, pt_s.Z))
                Next
            End If
        Next
        t1.RollBack()

        ' If the start probe hits nothing, the current bottom is used. If the end probe hits
        ' nothing, the start value is copied. Example: start -1.2 and no end hit give a level line
        ' at -1.2.
        If stZ < -9000 Then
            stZ = baseLevel.Elevation + baseOffset
        End If
        If endZ < -9000 Then
            endZ = stZ
        End If

        Dim otherCurve As New List(Of Curve)
        ' Leftover pieces shorter than 0.0164042 are merged into the covered piece; longer ones
        ' are processed by recursion.
        If Not baseCurve Is Nothing AndAlso baseCurve.Count <> 0 Then
            For Each curve In baseCurve
                If curve.Length < 0.0164042 Then
                    baseCrPt = GeometryMath.MergeTwoCurve(baseCrPt, curve)
                Else
                    otherCurve.Add(curve)
                End If
            Next

        End If

        Dim toCur As Curve = Nothing
        ' A Line becomes a straight curve between the two measured heights, so it can slope. An
        ' Arc is moved up as a whole by the higher measured top minus the current bottom.
        If TypeOf baseCrPt Is Line Then
            toCur = GeometryClass.CreateLine(New XYZ(baseCrPt.GetEndPoint(0).X, baseCrPt.GetEndPoint(0).Y, stZ), New XYZ(baseCrPt.GetEndPoint(1).X, baseCrPt.GetEndPoint(1).Y, endZ))
        ElseIf TypeOf baseCrPt Is Arc Then
            Dim drawZ As Double = Math.Max(stZ, endZ)
            Dim trans_cha As New XYZ(0, 0, drawZ - (baseLevel.Elevation + baseOffset))
            toCur = baseCrPt.CreateTransformed(Transform.CreateTranslation(trans_cha))
        End If

        ' The upper list gets the foundation-top curve, and the lower list gets the covered piece
        ' at its original height.
        resetUCurves.Add(toCur)
        resetDCurves.Add(baseCrPt)

        If otherCurve Is Nothing Then
            Return
        End If
        If otherCurve.Count = 0 Then
            Return
        End If

        ' Recursive calls append to the same lists in discovery order, which is why the caller
        ' re-sorts them by distance.
        For Each curve In otherCurve
            Me.GetBaseOffsetWallCurves(elem, cr, False, curve, resetDCurves, resetUCurves)
        Next
        Return

    End Sub
#End Region
#Region "算出新的上面曲线"
    ''' <summary>
    ''' Uses the wall edge with the highest center Z as the wall top and measures its angle to the
    ''' location curve. Each input curve becomes a line raised by a constant disCha plus a slope
    ''' term tan(angle) times the distance from the location start. Returns True when that angle is
    ''' not zero.
    ''' </summary>
    Private Function CalcNewresetUCurves(ByVal elem As Element, ByVal resetDCurves As List(Of Curve), ByRef resetUCurves_ As List(Of Curve)) As Boolean
        '标识2个曲线之间是否有高度
        Dim isHas3D As Boolean = False
        Dim curve As Curve = GeometryGraphy.GetLocationCurve(elem)
        If TypeOf curve Is Arc Then
            isHas3D = False

        End If
        Dim angle As Double = 0
        Dim m_edgeArr As CurveArray = New CurveArray
        GeometryClass.GetCurveArrFromWall(m_activeDoc, m_app, elem, m_edgeArr)
        Dim wallCurve As Curve = Nothing '同平面的curve
        Dim maxZ As Double = -9999
        For Each c As Curve In m_edgeArr
            '求最大的z
            Dim centerPt As XYZ = GeometryGraphy.GetCenterPtForCurve(c)
            If wallCurve Is Nothing Then
                maxZ = centerPt.Z
                wallCurve = c
            Else
                If centerPt.Z > maxZ Then
                    maxZ = centerPt.Z
                    wallCurve = c
                End If
            End If
        Next
        Dim wallDCurveV As XYZ = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)
        Dim wallCLv As XYZ = curve.GetEndPoint(1) - curve.GetEndPoint(0)
        ' An angle over 90 degrees is folded to its supplement and the edge is reversed, so the
        ' edge direction points the same way as the location curve.
        angle = wallDCurveV.AngleTo(wallCLv)

        '如果大于90度，取补角
        If angle > Math.PI / 2 Then
            angle = Math.PI - angle
            wallCurve = GeometryMath.ReverseCurve(wallCurve)
            wallDCurveV = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)
        End If

        Dim basePt As XYZ = curve.GetEndPoint(0)
        ' disCha is the straight distance between the two start points, made negative when the
        ' edge start is lower. It is a vertical offset only when the edge start lies straight
        ' above the location start.
        Dim disCha As Double = curve.GetEndPoint(0).DistanceTo(wallCurve.GetEndPoint(0))
        If wallCurve.GetEndPoint(0).Z < curve.GetEndPoint(0).Z Then
            disCha = -disCha
        End If

        If Not GeometryMath.double_equals(angle, 0) Then
            isHas3D = True
        End If

        ' The slope term is added when the edge rises along its direction and subtracted when it
        ' falls.
        Dim scalar As Integer = 1
        If wallDCurveV.Z >= 0 Then
            scalar = 1
        Else
            scalar = -1
        End If
        For Each c As Curve In resetDCurves
            Dim pt1 As XYZ = c.GetEndPoint(0)
            Dim pt2 As XYZ = c.GetEndPoint(1)

            ' Example: angle 0.1, scalar 1, disCha 3, an end point 10 from basePt: Z rises by 3 +
            ' 10 × tan(0.1), about 4.003. With angle 0 every point moves by disCha alone.
            Dim l1 As Double = basePt.DistanceTo(pt1)
            Dim l2 As Double = basePt.DistanceTo(pt2)
            Dim c1 As Double = l1 * Math.Tan(angle)
            Dim c2 As Double = l2 * Math.Tan(angle)
            Dim newc As Curve = GeometryClass.CreateLine(New XYZ(pt1.X, pt1.Y, pt1.Z + disCha + scalar * c1), New XYZ(pt2.X, pt2.Y, pt2.Z + disCha + scalar * c2))
            resetUCurves_.Add(newc)

        Next

        Return isHas3D
    End Function
#End Region
#Region "判断是否是降板"

    ''' <summary>
    ''' 判断是否是降板
    ''' </summary>
    ''' <param name="doc">doc</param>
    ''' <param name="elem">需要判断的降板元素</param>
    ''' <param name="level">现有平面图层</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsFloor(ByVal doc As Document, ByVal elem As Element, Optional ByVal level As Level = Nothing) As Boolean
        '降板的判断核心在于，如果想降板的线完整的跳转到下一层（且跳转到的另一层必须以: 升板; 作为前缀），则为降板，否则则不识别为降板。
        '     II                             II
        '     II                             II
        '  ================              ================
        '        II                          II
        '        II                          II
        '        II--------------------------II
        '        II                          II
        '        II                          II
        ' left from: 降板        to(nextFloorLevel): 升板 1F                             
        '                       |II| <- itselfElement to: 升板 1F

        Dim elementStrType As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        ' Only elements whose type property equals the listed value go on to the level checks.
        If elementStrType Is Nothing OrElse elementStrType <> "现浇板" Then
            '不是现浇，直接跳过
            Return False
        End If

        Dim leftFromLevelElevation As Double = level.Elevation '降板往回做板的层名字，这个高度的以下到下层的高度是降板厚度
        Dim nextFloorLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, level)

        Dim toNextFloorLevelElevation As Double = 0 '降板往上做板的层明，该层到下层是降板自身厚度
        ' Without a next level, the upper bound is the given level plus 50.
        If nextFloorLevel Is Nothing Then
            toNextFloorLevelElevation = leftFromLevelElevation + 50
        Else
            toNextFloorLevelElevation = nextFloorLevel.Elevation
        End If

        ' Only structural framing and walls can return True; every other category ends at False.
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
            If level Is Nothing Then
                Return True '如果等于Nothing，意味着是保护层计算简易模式
            End If

            Dim thisGJLevel As Level = doc.GetElement(elem.Parameter(BuiltInParameter.GENERIC_LEVEL_PARAM).AsElementId())
            ' True when the element's own level lies above the given level and at or below the
            ' next one. Example: levels at 0 and 3 accept an element on 3 but not one on 0.
            If thisGJLevel.Elevation > leftFromLevelElevation AndAlso thisGJLevel.Elevation <= toNextFloorLevelElevation Then
                Return True
            End If
        End If

        Return False

    End Function
#End Region

End Class
