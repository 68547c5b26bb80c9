' Lets the user repeatedly pick a face on a non-rebar element and tags every shape-driven rebar in
' the active view that lies within 75 mm of that face. A selection filter restricts picking, and
' Execute then loops through several steps. It finds the picked face, locks a 3D view, and tests
' rebar driving curves against the face. It then hands a host-to-rebar map to
' PublicClass.CreateRebarTag and fans the resulting tags out along the face's outward normal. All
' document access goes through the shared FuncIxreVik.PubModule.doc rather than the command data's
' document. The loop ends only when a pick is cancelled or a geometry lookup returns nothing
' usable.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes

''' <summary>
''' 引用class，实现选择时的过滤
''' </summary>
''' <remarks></remarks>
Public Class RebarTagselectionFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter
    ''' <summary>
    ''' 实现接口AllowElement，选择时的过滤
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AllowElement(elem As Autodesk.Revit.DB.Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        ' Rebar elements are refused, so the pick lands on the host element's faces and not on a
        ' bar.
        If TypeOf elem Is Autodesk.Revit.DB.Structure.Rebar Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 实现接口，选择时的过滤二
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <param name="position"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AllowReference(reference As Autodesk.Revit.DB.Reference, position As Autodesk.Revit.DB.XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        ' Every reference on an allowed element passes, so any face of a non-rebar element can be
        ' picked.
        Return True
    End Function
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class CreateRebarTagClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Tags in a 3D view need the view locked (see the SaveOrientationAndLock call below), and
        ' the message shown says a view whose name has curly braces cannot be locked. Such views
        ' are rejected up front.
        If TypeOf FuncIxreVik.PubModule.doc.ActiveView Is View3D AndAlso (FuncIxreVik.PubModule.doc.ActiveView.Name.Contains("{") OrElse FuncIxreVik.PubModule.doc.ActiveView.Name.Contains("}")) Then
            MsgBox("当前视图包含特殊符号不能锁定！请切换视图")
            Return Result.Succeeded
        End If
        ' Each pass handles one picked face. Cancelling PickObject throws, and the Catch below is
        ' the normal way out of the loop.
        Do
#Region "获取所选标注"
            Dim sel As Reference = Nothing
            Try
                ' ObjectType.Face makes the returned reference point to a face. Its stable
                ' representation is matched against the solid faces below.
                sel = commandData.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Face, New RebarTagselectionFilter)
            Catch ex As Exception
                Return Result.Succeeded
            End Try

#End Region
            Dim sols() As Solid
            sols = RevitGeometryLib.GeometryGraphy.GetSolids(FuncIxreVik.PubModule.doc.GetElement(sel.ElementId))
            ' A host with no solid geometry sends the user back to pick again. An empty array ends
            ' the command instead.
            If sols Is Nothing Then Continue Do
            If sols.Count = 0 Then Return Result.Succeeded
            Dim selectface As Face
            selectface = Nothing
            For Each sol As Solid In sols

                For Each newface As Face In sol.Faces
                    If newface.Reference Is Nothing Then
                        Continue For
                    Else
                        ' The picked reference's stable string is tested for containing the face's
                        ' stable string, not for equality.
                        If sel.ConvertToStableRepresentation(FuncIxreVik.PubModule.doc).Contains(newface.Reference.ConvertToStableRepresentation(FuncIxreVik.PubModule.doc)) = True Then
                            selectface = newface
                            Exit For
                        End If
                    End If
                Next

            Next
            ' Without a matching face, nothing can be projected onto, so the command exits.
            If selectface Is Nothing Then Return Result.Succeeded
            Dim newnormal As XYZ = Nothing
            Dim neworigin As XYZ = Nothing
            ' A planar face gives an exact normal and origin. Any other face uses its normal at UV
            ' (0.5, 0.5) and its point at UV (0, 0) as an approximation.
            If TypeOf selectface Is PlanarFace Then
                Dim potface As PlanarFace = selectface
                newnormal = potface.FaceNormal
                neworigin = potface.Origin
            Else
                newnormal = selectface.ComputeNormal(New UV(0.5, 0.5))
                neworigin = selectface.Evaluate(New UV(0, 0))
            End If

            ' Passing the view id limits the collector to rebar visible in the active view.
            Dim rebarids As List(Of ElementId) = (New FilteredElementCollector(FuncIxreVik.PubModule.doc, FuncIxreVik.PubModule.doc.ActiveView.Id)).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar)).ToElementIds().ToList()
            Dim selrebarids As New List(Of ElementId)
            Dim t As New Transaction(FuncIxreVik.PubModule.doc, "eventhing")
            If TypeOf FuncIxreVik.PubModule.doc.ActiveView Is View3D Then
                Try
                    t.Start()
                    ' Locking is done in its own committed transaction before any tag exists. A
                    ' failure is reported and rolled back, but the loop still goes on to create
                    ' tags.
                    DirectCast(FuncIxreVik.PubModule.doc.ActiveView, View3D).SaveOrientationAndLock()
                    t.Commit()
                Catch ex As Exception
                    MsgBox(ex.Message & vbLf & ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
                    t.RollBack()
                End Try
            End If
            For index As Integer = 0 To rebarids.Count - 1
                Dim currebar As Autodesk.Revit.DB.Structure.Rebar = FuncIxreVik.PubModule.doc.GetElement(rebarids(index))
                ' Only shape-driven rebar is tested. Other rebar types are skipped and never
                ' tagged.
                If RevitLib.RevitVersionClass.IsRebarShapeDriven(currebar) = False Then Continue For
                Dim rebarcrvs As List(Of Curve) = RevitLib.RevitVersionClass.ComputeDrivingCurves(FuncIxreVik.PubModule.doc, currebar)
                For changindex As Integer = 0 To rebarcrvs.Count - 1
                    Dim startpoint = rebarcrvs(changindex).GetEndPoint(0)
                    Dim endpoint1 = rebarcrvs(changindex).GetEndPoint(1)
                    Dim potres As IntersectionResult = selectface.Project(startpoint)
                    If potres IsNot Nothing Then
                        ' Threshold 75 / 304.8 converts 75 mm into Revit's internal feet, about
                        ' 0.246 ft. Face.Project returns Nothing when the point does not project
                        ' inside the face, so far-off bars are also skipped.
                        If Math.Abs(potres.XYZPoint.DistanceTo(startpoint)) <= 75 / 304.8 Then
                            selrebarids.Add(rebarids(index))
                            Exit For
                        End If
                    End If
                    potres = selectface.Project(endpoint1)
                    If potres IsNot Nothing Then
                        If Math.Abs(potres.XYZPoint.DistanceTo(endpoint1)) <= 75 / 304.8 Then
                            selrebarids.Add(rebarids(index))
                            Exit For
                        End If
                    End If
                    ' Interior samples at normalized parameters 0.1 through 0.9 catch bars that
                    ' cross the face mid-span. For example, a bar whose ends are both far away but
                    ' whose midpoint at 0.5 lies 50 mm from the face is selected at index1 = 5.
                    For index1 As Integer = 1 To 9
                        Dim pot As XYZ = rebarcrvs(changindex).Evaluate(index1 / 10, True)
                        potres = selectface.Project(pot)
                        If potres IsNot Nothing Then
                            If Math.Abs(potres.XYZPoint.DistanceTo(pot)) <= 75 / 304.8 Then
                                selrebarids.Add(rebarids(index))
                                Exit For
                            End If
                        End If
                    Next
                    ' Exit For above leaves only the sampling loop, so this check stops testing
                    ' further curves of a bar already added.
                    If selrebarids.Contains(currebar.Id) = True Then Exit For
                Next

            Next
            Dim dict As New Dictionary(Of Autodesk.Revit.DB.ElementId, List(Of Autodesk.Revit.DB.ElementId))
            ' The map holds just one entry: the picked host mapped to the rebar ids that passed
            ' the distance test.
            dict.Add(sel.ElementId, selrebarids)
            ''创建标记
            Dim alltag1 As List(Of Element) = PublicClass.CreateRebarTag(FuncIxreVik.PubModule.doc, dict)
            ' Solids are fetched again after the tags are created. The first solid is used below
            ' to find where each leader leaves the host.
            sols = RevitGeometryLib.GeometryGraphy.GetSolids(FuncIxreVik.PubModule.doc.GetElement(sel.ElementId))
            ' This checks which way the normal points. A 2 ft segment running from origin +
            ' 2·normal back to the origin that meets any solid means the normal points into the
            ' element, so it is negated to point outward.
            Dim suporigin As XYZ = neworigin + newnormal * 2
            Dim suppoint As XYZ = neworigin
            Dim supline As Curve = Line.CreateBound(suporigin, suppoint)
            For Each cursol As Solid In sols
                Dim potres = cursol.IntersectWithCurve(Line.CreateBound(suporigin, suppoint), New SolidCurveIntersectionOptions())
                If potres.SegmentCount > 0 Then
                    newnormal = -1 * newnormal
                    Exit For
                End If
            Next
            Try
                t.Start()
                For index As Integer = 0 To alltag1.Count - 1
                    Dim potrebartag As IndependentTag = alltag1(index)
                    Dim tagstart As XYZ = RevitLib.RevitVersionClass.GetLeaderEnd(FuncIxreVik.PubModule.doc, potrebartag)
                    ' Each tag gets a probe segment along the outward normal, of length index + 10
                    ' ft. This covers tags pushed further out.
                    Dim tagend As XYZ = tagstart + newnormal * (index + 10)
                    Dim potres = sols(0).IntersectWithCurve(Line.CreateBound(tagstart, tagend), New SolidCurveIntersectionOptions())
                    Dim maxlenght As Double = Double.MinValue
                    ' Of all intersection endpoints, the one farthest from the leader end is kept,
                    ' which is where the probe leaves the solid. The head and elbow are then
                    ' measured from that exit point instead of from inside the host.
                    If potres.SegmentCount > 0 Then
                        Dim leaderend As XYZ = tagstart
                        For curSeg As Integer = 0 To potres.SegmentCount - 1
                            Dim pot As XYZ = potres.GetCurveSegment(curSeg).GetEndPoint(0)
                            If leaderend.DistanceTo(pot) > maxlenght Then
                                maxlenght = leaderend.DistanceTo(pot)
                                tagstart = pot
                            End If
                            pot = potres.GetCurveSegment(curSeg).GetEndPoint(1)
                            If leaderend.DistanceTo(pot) > maxlenght Then
                                maxlenght = leaderend.DistanceTo(pot)
                                tagstart = pot
                            End If
                        Next

                    End If
                    ' Tags are staggered 1 ft apart along the normal. Tag 0 gets its elbow at 0.5
                    ' ft and head at 1 ft, and tag 2 gets its elbow at 2.5 ft and head at 3 ft.
                    potrebartag.TagHeadPosition = tagstart + newnormal * ((index + 1))
                    RevitLib.RevitVersionClass.SetLeaderElbow(FuncIxreVik.PubModule.doc, potrebartag, tagstart + newnormal * (index + 0.5))

                Next
                t.Commit()
            Catch ex As Exception
                MsgBox(ex.Message & vbLf & ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
                t.RollBack()
            End Try
            ' The free leader end is set in a separate transaction after the head and elbow
            ' positions are committed. Failures here are rolled back without any message.
            Try
                t.Start()
                For index As Integer = 0 To alltag1.Count - 1
                    Dim potrebartag As IndependentTag = alltag1(index)
                    potrebartag.LeaderEndCondition = LeaderEndCondition.Free
                Next
                t.Commit()
            Catch ex As Exception
                t.RollBack()
            End Try
            ' The same Transaction object is used for up to three start/commit cycles in each
            ' pass. It is disposed at the end of each pass, and a new one is made on the next.
            t.Dispose()


        Loop
        Return Result.Succeeded
    End Function
End Class
