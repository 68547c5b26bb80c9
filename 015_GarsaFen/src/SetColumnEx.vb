' Splits walls where they pass through columns, as a Revit external event. When bPick is set, the
' user picks elements and only walls are kept. Each wall's location curve is cut against every
' structural or architectural column found from its bounding box. Parts inside a column become
' walls of a type named after the wall's type plus "-" and HZ, or are dropped when bDelete is set.
' Leftovers are rebuilt with the original type, and the original wall is deleted. One transaction
' is committed twice so that a second pass can restore each new wall's curve.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports RevitGeometryLib

Public Class SetColumnEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' Refreshed from the UIApplication at the start of every Execute, so these refer to the
    ''' document that is active when the event runs.
    ''' </summary>
    Public m_doc As Autodesk.Revit.DB.Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As Autodesk.Revit.UI.UIApplication

    Public bNqm As Boolean = False
    Public bWqm As Boolean = False
    ''' <summary>
    ''' Suffix appended after "-" to the wall type name to form the type used for wall parts inside
    ''' columns. An empty value gives a name that ends in "-".
    ''' </summary>
    Public HZ As String = ""


    ''' <summary>
    ''' When True, walls lying wholly inside a column and the column parts of split walls are
    ''' removed instead of being retyped or rebuilt. Leftover parts outside columns are still
    ''' rebuilt.
    ''' </summary>
    Public bDelete As Boolean = False

    ''' <summary>
    ''' Execute only collects walls when this is True. When it is False, the list stays empty and
    ''' both commits run with no changes.
    ''' </summary>
    Public bPick As Boolean = False
    ''' <summary>
    ''' Must be set whenever bPick is True, because Execute minimizes and restores this form around
    ''' the pick.
    ''' </summary>
    Public form As SetColumnZsForm
    Public m_selectLevels As New List(Of Integer)()

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        Me.m_doc = app.ActiveUIDocument.Document
        Me.m_app = app.Application
        Me.m_uiapp = app

        Dim contain As List(Of Element) = New List(Of Element)()
        If bPick Then
            ' 批量选取
            Dim columns As IList(Of Reference) = Nothing
            ' The form is minimized so the model view can be reached during the pick. It is
            ' restored on both the cancel path and the success path.
            form.WindowState = FormWindowState.Minimized
            ' PickObjects throws when the user cancels the selection, so any exception ends the
            ' event with nothing changed.
            Try
                columns = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New ClassNameSelectFilter(), "选择装饰")
            Catch ex As Exception
                form.WindowState = FormWindowState.Normal
                Return
            End Try
            form.WindowState = FormWindowState.Normal

            For Each refer As Reference In columns

                Dim elem As Element = m_doc.GetElement(refer.ElementId)
                Dim categoryId As Integer = elem.Category.Id.IntegerValue
                ' Only walls are kept; other picked categories are ignored. The Integer category
                ' id is compared with the enum's numeric value.
                If categoryId = BuiltInCategory.OST_Walls Then
                    contain.Add(elem)
                End If

            Next
        End If
        ' Everything below runs in this transaction. The Catch rolls back a started transaction
        ' and rethrows, and Finally disposes it.
        Dim trans As Transaction = New Transaction(m_doc, "SetZS")
        Try
        trans.Start()

        Dim deleteMembalance As List(Of ElementId) = New List(Of ElementId)()
        Dim lines As List(Of CustomCurveData) = New List(Of CustomCurveData)()
        Dim newLists As List(Of Element) = New List(Of Element)()
        ' 可以进行操作
        For Each member As Element In contain
            Dim memberType As ElementType = DirectCast(m_doc.GetElement(member.GetTypeId()), ElementType)
            Dim box = member.BoundingBox(DirectCast(m_doc.GetElement(member.OwnerViewId), View))
            Dim elements As IList(Of Element) = RevitIntersectClass.GetElementByBox(m_doc, box)
            If elements IsNot Nothing Then
                ' elements 就是包围框内的相交的元素
                Dim memberCurves As List(Of Curve) = New List(Of Curve)()
                ' memberCurves holds the parts of this wall that are still to be tested against
                ' columns. It starts with the whole location curve. A split part is replaced by
                ' its leftovers, and the list is emptied when the wall lies wholly inside a
                ' column.
                Dim memberLocation As Curve = GeometryGraphy.GetLocationCurve(member)
                memberCurves.Add(memberLocation)

                ' These are the unconnected height and base offset of the original wall, reused
                ' for every wall created from its parts. The base offset is passed as the offset
                ' argument of Wall.Create.
                Dim memberLocationHeight As Double = member.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble()
                Dim memberLocationTop = member.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()

                For Each elemItem As Element In elements

                    ' Runs for every element in the box, before any category check.
                    ' ElementTypeDuplicate returns the existing suffixed type after the first
                    ' call, so only one type is created per name and family.
                    Dim wallSymbolId As ElementType = ElementTypeDuplicate(m_doc, memberType, memberType.Name + "-" + HZ)

                    ' Once the wall has been handled as lying wholly inside a column, the
                    ' remaining elements are not tested.
                    If memberCurves.Count = 0 Then
                        Exit For
                    End If

                    If elemItem.Category Is Nothing Then
                        Continue For
                    End If
                    ' Only structural and architectural columns cut the wall; elements with no
                    ' category were skipped above.
                    If (elemItem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns) OrElse (elemItem.Category.Id.IntegerValue = BuiltInCategory.OST_Columns) Then
                        ' 存在交集
                        Dim winddex As Integer = -1

                        ' Per column, only the first part with a non-empty overlap is processed,
                        ' because both branches below end the loop. winddex records that part for
                        ' removal.
                        For outindex As Integer = 0 To memberCurves.Count - 1

                            Dim  CurveItem  =  memberCurves(outindex)

                            ' GetCurvesInElem returns the pieces of this part that it finds in the
                            ' column. An empty result means this part misses the column.
                            Dim wallCurveArray = GeometryMath.GetCurvesInElem(m_doc, CurveItem, elemItem)

                            If wallCurveArray.Size > 0 Then
                                Dim lengthWall As Double = 0
                                For Each itemCurve As Curve In wallCurveArray
                                    lengthWall += itemCurve.Length
                                Next
                                ' If the overlap length equals the whole original curve within
                                ' 0.001, the full wall lies in the column, so the wall itself is
                                ' deleted or retyped rather than rebuilt. Example: a wall 3.0 long
                                ' whose pieces total 2.9995 takes this branch.
                                If Math.Abs(lengthWall - memberLocation.Length) < 0.001 Then

                                    If bDelete Then
                                        deleteMembalance.Add(member.Id)
                                    Else
                                        member.ChangeTypeId(wallSymbolId.Id)
                                    End If

                                    ' Clearing the list stops later columns from splitting this
                                    ' wall and keeps the leftover pass below from creating
                                    ' anything.
                                    memberCurves.Clear()
                                    Exit For
                                Else
                                    Dim wallCurves As List(Of Curve) = New List(Of Curve)()
                                    For index As Integer = 0 To wallCurveArray.Size - 1
                                        winddex = outindex
                                        Dim curveWallItem As Curve = wallCurveArray(index)
                                        ' The original wall is queued for deletion once per piece.
                                        ' It is replaced by walls on the pieces and on the
                                        ' leftovers.
                                        deleteMembalance.Add(member.Id)
                                        Dim pointWallOne As XYZ = curveWallItem.GetEndPoint(0)
                                        Dim pointWallTwo As XYZ = curveWallItem.GetEndPoint(1)

                                        ' For each end of the part that is not on the piece, the
                                        ' leftover runs from that end to the nearer piece
                                        ' endpoint, so the piece is cut out of the part.
                                        If TypeOf (CurveItem) Is Arc Then
                                            Dim arcPoint1 As XYZ = CurveItem.GetEndPoint(0)
                                            Dim arcPoint2 As XYZ = CurveItem.GetEndPoint(1)

                                            Dim arcCurve As Arc = CType(CurveItem, Arc)

                                            ' Arc leftovers take a third point from PointOnArc, so
                                            ' each new arc lies on the part's own circle between
                                            ' its two ends.
                                            If (curveWallItem.Distance(arcPoint1) > 0.001) Then
                                                Dim arcSplit As Arc
                                                If arcPoint1.DistanceTo(pointWallOne) > arcPoint1.DistanceTo(pointWallTwo) Then
                                                    arcSplit = Arc.Create(arcPoint1, pointWallTwo, PointOnArc(arcCurve, arcPoint1, pointWallTwo))
                                                Else
                                                    arcSplit = Arc.Create(arcPoint1, pointWallOne, PointOnArc(arcCurve, arcPoint1, pointWallOne))
                                                End If
                                                memberCurves.Add(arcSplit)
                                            End If
                                            If (curveWallItem.Distance(arcPoint2) > 0.001) Then
                                                Dim arcSplit As Arc
                                                If (arcPoint2.DistanceTo(pointWallOne) > arcPoint2.DistanceTo(pointWallTwo)) Then
                                                    arcSplit = Arc.Create(pointWallTwo, arcPoint2, PointOnArc(arcCurve, pointWallTwo, arcPoint2))
                                                Else
                                                    arcSplit = Arc.Create(pointWallOne, arcPoint2, PointOnArc(arcCurve, pointWallOne, arcPoint2))
                                                End If
                                                memberCurves.Add(arcSplit)
                                            End If
                                            ' Column pieces become walls of the suffixed type on
                                            ' the same level, with the same height and offset and
                                            ' the location line at the centerline. Each is
                                            ' recorded with its curve for the second pass.
                                            If (Not bDelete) Then
                                                Dim decoratorWall As Element = Wall.Create(m_doc, curveWallItem, wallSymbolId.Id, member.LevelId,
                                                      memberLocationHeight, memberLocationTop, True, True)
                                                If decoratorWall IsNot Nothing Then
                                                    newLists.Add(decoratorWall)
                                                    decoratorWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(CInt(WallLocationLine.WallCenterline))
                                                    decoratorWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).[Set](0)
                                                    Dim curveData = New CustomCurveData()
                                                    curveData.Curve = curveWallItem
                                                    curveData.DecorateWallId = decoratorWall.Id
                                                    lines.Add(curveData)
                                                End If
                                            End If
                                        ElseIf TypeOf (CurveItem) Is Line Then
                                            Dim linePoint1 As XYZ = CurveItem.GetEndPoint(0)
                                            Dim linePoint2 As XYZ = CurveItem.GetEndPoint(1)

                                            ' Worked example: part (0,0)-(10,0) and piece
                                            ' (4,0)-(5,0). Start (0,0) is off the piece and nearer
                                            ' (4,0), giving leftover (0,0)-(4,0). End (10,0) gives
                                            ' (10,0)-(5,0), drawn from the end back toward the
                                            ' piece.
                                            If (curveWallItem.Distance(linePoint1) > 0.001) Then
                                                Dim splitLine As Line
                                                Dim pointLocation As XYZ = New XYZ()
                                                If linePoint1.DistanceTo(pointWallOne) > linePoint1.DistanceTo(pointWallTwo) Then
                                                    pointLocation = pointWallTwo

                                                Else
                                                    pointLocation = pointWallOne
                                                End If

                                                ' Leftovers of length 0.0033 or less are dropped. An
                                                ' end lying off the piece by more than 0.001 but
                                                ' within that gap therefore produces no sliver wall.
                                                If (linePoint1.DistanceTo(pointLocation) > 0.0033) Then
                                                    splitLine = Line.CreateBound(linePoint1, pointLocation)
                                                    memberCurves.Add(splitLine)
                                                End If
                                            End If
                                            If (curveWallItem.Distance(linePoint2) > 0.001) Then
                                                Dim splitLine As Line
                                                Dim pointLocation As XYZ = New XYZ()
                                                If linePoint2.DistanceTo(pointWallOne) > linePoint2.DistanceTo(pointWallTwo) Then
                                                    pointLocation = pointWallTwo
                                                Else
                                                    pointLocation = pointWallOne
                                                End If

                                                If linePoint2.DistanceTo(pointLocation) > 0.0033 Then
                                                    splitLine = Line.CreateBound(linePoint2, pointLocation)
                                                    memberCurves.Add(splitLine)
                                                End If
                                            End If
                                            If (Not bDelete) Then
                                                Dim decoratorWall As Element = Wall.Create(m_doc, curveWallItem, wallSymbolId.Id, member.LevelId,
                                                      memberLocationHeight, memberLocationTop, True, True)
                                                If decoratorWall IsNot Nothing Then
                                                    newLists.Add(decoratorWall)
                                                    decoratorWall.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(CInt(WallLocationLine.WallCenterline))
                                                    decoratorWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).[Set](0)
                                                    Dim curveData = New CustomCurveData()
                                                    curveData.Curve = curveWallItem
                                                    curveData.DecorateWallId = decoratorWall.Id
                                                    lines.Add(curveData)
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' Ends the part loop after the first part that overlaps this
                                    ' column. The parts added above wait for the next column.
                                    Exit For

                                End If
                            End If
                        Next

                        ' The split part is removed after the loop. Its leftovers were appended at
                        ' the end of the list, so the index still points at it.
                        If winddex >= 0 Then
                            memberCurves.RemoveAt(winddex)
                        End If

                    End If

                Next
                ' Whatever remains are leftovers, rebuilt with the original wall type.
                If memberCurves.Count > 0 Then
                    For Each itemm As Curve In memberCurves
                        ' A part whose length exactly equals the original curve is the uncut wall
                        ' itself. Skipping it means no copy is made of a wall that no column
                        ' touched, and that wall was never queued for deletion.
                        If (itemm.Length = memberLocation.Length) Then
                            Continue For
                        End If
                        Dim newFloor = Wall.Create(m_doc, itemm, memberType.Id, member.LevelId, memberLocationHeight, memberLocationTop, True, True)
                        If newFloor IsNot Nothing Then
                            newFloor.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).[Set](CInt(WallLocationLine.WallCenterline))
                            newFloor.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).[Set](0)
                            Dim curveData = New CustomCurveData()
                            curveData.Curve = itemm
                            curveData.DecorateWallId = newFloor.Id
                            lines.Add(curveData)
                        End If
                    Next
                End If
            End If
        Next

        ' Deletion comes after all walls are processed, so the original's type and parameters stay
        ' readable while its parts are built.
        If deleteMembalance.Count > 0 Then

            m_doc.Delete(deleteMembalance)
        End If

        ' Committing here lets Revit finish the new walls. The same transaction is then started
        ' again for the correction pass.
        trans.Commit()
        trans.Start()

        ' For each new wall, if GeometryMath.double_equals finds that its location length differs
        ' from the curve it was built from, that curve is written back. This undoes changes made
        ' to the wall's location since creation.
        For Each item As CustomCurveData In lines
            Dim item1 = item
            If (Not item.DecorateWallId Is Nothing) Then
                Dim floorElement As Element = m_doc.GetElement(item1.DecorateWallId)
                ' Walls that no longer exist are skipped.
                If (floorElement Is Nothing) Then

                    Continue For
                End If
                Dim floorCurve As Curve = TryCast(GeometryGraphy.GetLocationCurve(floorElement), Curve)
                If Not GeometryMath.double_equals(floorCurve.Length, item1.Curve.Length) Then
                    DirectCast(floorElement.Location, LocationCurve).Curve = item1.Curve
                End If

            End If
        Next

        trans.Commit()
        Catch
            ' Rollback applies only to a started transaction. The exception is rethrown to the
            ' caller afterwards.
            If trans.GetStatus() = TransactionStatus.Started Then
                trans.RollBack()
            End If
            Throw
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the point at the middle parameter between the projections of p1 and p2 onto source;
    ''' Arc.Create uses it as the third point. Example: parameters 0 and 1.0 give the point at 0.5.
    ''' Evaluate is called with raw parameters, not normalized ones.
    ''' </summary>
    Private Function PointOnArc(source As Arc, p1 As XYZ, p2 As XYZ) As XYZ
        Dim t1 As Double = source.Project(p1).Parameter
        Dim t2 As Double = source.Project(p2).Parameter
        Return source.Evaluate((t1 + t2) / 2, False)
    End Function

    ''' <summary>
    ''' Returns an existing type named newName from the same family, or else duplicates the given
    ''' type under that name.
    ''' </summary>
    Private Function ElementTypeDuplicate(doc As Document, type As ElementType, newName As String) As ElementType
        ' Candidates share the given type's .NET class and category. A match also needs the same
        ' FamilyName, since a type name may repeat across families.
        Dim elementss As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(type.[GetType]).OfCategoryId(type.Category.Id).ToElements()
        For Each elem As Element In elementss
            If newName = elem.Name Then
                Dim typeElem As ElementType = DirectCast(elem, ElementType)
                If type.FamilyName = typeElem.FamilyName Then
                    Return DirectCast(elem, ElementType)
                End If
            End If
        Next

        ' 没有则进行创建
        Dim createType As ElementType = type.Duplicate(newName)
        ' Duplicate runs inside the caller's open transaction.
        Return createType

    End Function

    ''' <summary>
    ''' The name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "zzz"
    End Function
End Class
