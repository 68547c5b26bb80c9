' Builds the boundary outline of a Revit room as one CurveArray per boundary loop, and sorts a
' solid's planar faces by which way they face. For each loop, segments are walked in order into a
' working list. A segment with no element borrows one from a neighbouring segment. A segment that
' continues the previous entry along the same wall is merged into it, and the loop's last and
' first entries are joined the same way. The face helper reports the bottom, top and side faces
' through its ByRef parameters.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports Autodesk
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports ComponentLib
Imports GraphicsMathLib
Imports CadLib
Imports Interop.EWDRAWLib
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLib


Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取房间边界线
    ''' </summary>
    ''' <param name="room"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRoomBoundaryCurves(ByVal room As Revit.DB.Architecture.Room) As List(Of Autodesk.Revit.DB.CurveArray)
        ' The boundary location is taken from the document's area and volume settings, so the
        ' curves follow the same boundary line the room's area is computed from.
        Dim settings As Revit.DB.AreaVolumeSettings = Revit.DB.AreaVolumeSettings.GetAreaVolumeSettings(m_doc)
        Dim [option] As New Revit.DB.SpatialElementBoundaryOptions
        [option].StoreFreeBoundaryFaces = True
        [option].SpatialElementBoundaryLocation = settings.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
        ' Each inner list is one closed loop of segments, visited in Revit's order. A room with an
        ' inner hole gives more than one loop.
        Dim m_list As IList(Of IList(Of Autodesk.Revit.DB.BoundarySegment)) = room.GetBoundarySegments([option])
        Dim m_curvearrays As New List(Of Autodesk.Revit.DB.CurveArray)
        For Each eboundary As IList(Of Autodesk.Revit.DB.BoundarySegment) In m_list
            Dim m_curvearray As Autodesk.Revit.DB.CurveArray
            Dim m_curveExList As New List(Of BoundarySegmentEx)
            For i As Integer = 0 To eboundary.Count - 1
                Dim m_ele As Autodesk.Revit.DB.Element = RevitVersionClass.GetBoundarySegmentElem(m_doc, eboundary(i))
                Dim m_preEx As New ComponentLib.BoundarySegmentEx
                Dim m_curexX As New ComponentLib.BoundarySegmentEx
                Dim m_nextEX As New ComponentLib.BoundarySegmentEx
                ' The first segment of a loop is stored without any merge test. If it has no
                ' element, it borrows the element of the loop's last segment when that is a wall,
                ' and otherwise the element of the second segment when that is a wall. Reading
                ' index i + 1 here needs the loop to have at least two segments.
                If m_curveExList.Count = 0 Then
                    m_preEx.Curve = RevitVersionClass.GetBoundarySegmentCurve(eboundary(i))
                    m_preEx.Element = m_ele
                    If m_preEx.Element Is Nothing Then
                        Dim m_preImageEle As Autodesk.Revit.DB.Element =
                            RevitVersionClass.GetBoundarySegmentElem(m_doc, eboundary.Item(eboundary.Count - 1))
                        If TypeOf (m_preImageEle) Is Autodesk.Revit.DB.Wall Then
                            m_preEx.Element = m_preImageEle
                        Else
                            Dim m_nextImageEle As Autodesk.Revit.DB.Element =
                                RevitVersionClass.GetBoundarySegmentElem(m_doc, eboundary.Item(i + 1))
                            If TypeOf (m_nextImageEle) Is Autodesk.Revit.DB.Wall Then
                                m_preEx.Element = m_nextImageEle
                            End If
                        End If
                    End If
                    m_curveExList.Add(m_preEx)
                Else
                    ' The previous entry is the last item already in the working list, which may
                    ' itself be a merged result. That is how three collinear pieces of one wall
                    ' end up as a single curve.
                    m_preEx = m_curveExList(m_curveExList.Count - 1)

                    m_curexX.Curve = RevitVersionClass.GetBoundarySegmentCurve(eboundary(i))
                    m_curexX.Element = m_ele

                    ' The last segment wraps around to segment 0 as its neighbour.
                    If i = (eboundary.Count - 1) Then
                        m_nextEX.Curve = RevitVersionClass.GetBoundarySegmentCurve(eboundary(0))
                        m_nextEX.Element =
                            RevitVersionClass.GetBoundarySegmentElem(m_doc, eboundary(0))
                    Else
                        m_nextEX.Curve = RevitVersionClass.GetBoundarySegmentCurve(eboundary(i + 1))
                        m_nextEX.Element =
                            RevitVersionClass.GetBoundarySegmentElem(m_doc, eboundary(i + 1))
                    End If

                    ' A segment with no element takes the previous entry's element first, then the
                    ' next segment's. A candidate qualifies only if it is a Wall, or a
                    ' FamilyInstance whose category id is -2001330. The GoTo skips the
                    ' next-segment check once the previous entry has filled the gap.
                    If m_curexX.Element Is Nothing Then
                        If Not m_preEx.Element Is Nothing Then
                            If TypeOf m_preEx.Element Is Autodesk.Revit.DB.Wall OrElse (TypeOf m_preEx.Element Is
                                                                                       Autodesk.Revit.DB.FamilyInstance AndAlso
                                                                                           m_preEx.Element.Category.Id.IntegerValue =
                                                                                           -2001330) Then
                                m_curexX.Element = m_preEx.Element
                                GoTo m_next
                            End If
                        End If

                        If Not m_nextEX.Element Is Nothing Then
                            If TypeOf m_nextEX.Element Is Autodesk.Revit.DB.Wall OrElse (TypeOf m_nextEX.Element Is
                                                                                         Autodesk.Revit.DB.FamilyInstance AndAlso
                                                                                             m_nextEX.Element.Category.
                                                                                                      Id.IntegerValue =
                                                                                             -2001330) Then
                                m_curexX.Element = m_nextEX.Element
                            End If
                        End If
                    End If
m_next:
                    Dim m_vector As Autodesk.Revit.DB.XYZ = m_preEx.Curve.GetEndPoint(1) - m_preEx.Curve.GetEndPoint(0)
                    Dim m_vectorX As Autodesk.Revit.DB.XYZ =
                            m_curexX.Curve.GetEndPoint(1) - m_curexX.Curve.GetEndPoint(0)
                    ' AngleTo gives 0 for direction vectors pointing the same way and π for
                    ' opposite ones. So only segments that continue in the same direction fall
                    ' below PRECISION.
                    Dim m_angel As Double = m_vector.AngleTo(m_vectorX)
                    ' Merging needs the current element to be a Wall with the same Id as the
                    ' previous entry, plus parallel directions. A borrowed FamilyInstance element
                    ' never triggers a merge.
                    If TypeOf m_curexX.Element Is Autodesk.Revit.DB.Wall AndAlso Not m_preEx.Element Is Nothing AndAlso
                       Not m_curexX.Element Is Nothing AndAlso m_preEx.Element.Id = m_curexX.Element.Id AndAlso
                       m_angel < PRECISION Then
                        ' The previous entry is removed and then replaced by the combined curve.
                        ' For example, a previous line (0,0)-(5,0) and a current line (5,0)-(8,0)
                        ' become (0,0)-(8,0).
                        m_curveExList.RemoveAt(m_curveExList.Count - 1)

                        Dim m_figureX As New ComponentLib.BoundarySegmentEx
                        If (m_preEx.Curve.GetType Is GetType(Autodesk.Revit.DB.Line)) Then
                            m_figureX.Curve = ComponentLib.GeometryClass.CreateLine(m_preEx.Curve.GetEndPoint(0),
                                                                                    m_curexX.Curve.GetEndPoint(1))
                            m_figureX.Element = m_preEx.Element
                        Else
                            If (m_preEx.Curve.GetType Is GetType(Autodesk.Revit.DB.Arc)) Then
                                ' The arc runs from the previous start to the current end, passing
                                ' through the previous arc's end point, which is the shared point
                                ' of the two arcs.
                                m_figureX.Curve = Autodesk.Revit.DB.Arc.Create(m_preEx.Curve.GetEndPoint(0),
                                                       m_curexX.Curve.GetEndPoint(1),
                                                       m_preEx.Curve.GetEndPoint(1))
                                m_figureX.Element = m_preEx.Element
                            Else
                                ' For any other curve type, both curves are kept unmerged: the
                                ' previous entry is restored and then the current one is appended.
                                m_curveExList.Add(m_preEx)
                                m_figureX = m_curexX
                            End If
                        End If
                        m_curveExList.Add(m_figureX)
                    Else
                        m_curveExList.Add(m_curexX)
                    End If
                End If
            Next

            ' This closes the loop. When the last entry and the first share an element Id and are
            ' parallel, the last entry is dropped and the first is extended back to begin at the
            ' last one's start. Unlike the walk above, this check does not require the element to
            ' be a Wall.
            Dim m_seg_pre As ComponentLib.BoundarySegmentEx = m_curveExList(0)
            Dim m_seg_next As ComponentLib.BoundarySegmentEx = m_curveExList(m_curveExList.Count - 1)
            Dim m_vectorY As Autodesk.Revit.DB.XYZ = m_seg_pre.Curve.GetEndPoint(1) - m_seg_pre.Curve.GetEndPoint(0)
            Dim m_vectorZ As Autodesk.Revit.DB.XYZ = m_seg_next.Curve.GetEndPoint(1) -
                                                     m_seg_next.Curve.GetEndPoint(0)
            Dim m_angelX As Double = m_vectorY.AngleTo(m_vectorZ)
            If Not m_seg_pre.Element Is Nothing AndAlso Not m_seg_next.Element Is Nothing AndAlso
               m_seg_pre.Element.Id = m_seg_next.Element.Id AndAlso m_angelX < PRECISION Then
                m_curveExList.RemoveAt(m_curveExList.Count - 1)
                If (m_seg_pre.Curve.GetType Is GetType(Autodesk.Revit.DB.Line)) Then
                    m_seg_pre.Curve =
                        ComponentLib.GeometryClass.CreateLine(m_seg_next.Curve.GetEndPoint(0), m_seg_pre.Curve.GetEndPoint(1))
                Else
                    If (m_seg_pre.Curve.GetType Is GetType(Autodesk.Revit.DB.Arc)) Then
                        ' Here the pass-through point is the first entry's original start, which
                        ' is where the two curves meet.
                        m_seg_pre.Curve =
                            Autodesk.Revit.DB.Arc.Create(m_seg_next.Curve.GetEndPoint(0), m_seg_pre.Curve.GetEndPoint(1),
                                                         m_seg_pre.Curve.GetEndPoint(0))
                    End If
                End If
            End If

            ' Curves go into the array in the working list's order, which keeps the loop's
            ' original sequence.
            m_curvearray = New Autodesk.Revit.DB.CurveArray
            m_curveExList.ForEach(
                Sub(m_seg As ComponentLib.BoundarySegmentEx) m_curvearray.Append(m_seg.Curve))
            m_curvearrays.Add(m_curvearray)
        Next
        Return m_curvearrays
    End Function

    ''' <summary>
    ''' 获取底面
    ''' </summary>
    ''' <param name="solids"></param>
    ''' <param name="topFase"></param>
    ''' <param name="bottom"></param>
    ''' <param name="Side"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBottomFace(solids As Revit.DB.Solid, ByRef topFase As Revit.DB.Face, ByRef bottom As Revit.DB.Face, ByRef Side As List(Of Revit.DB.Face)) As Object
        ' Side is always replaced with a new list. The bottom and topFase parameters are assigned
        ' only when a matching face is found, so otherwise they keep whatever the caller passed
        ' in. If several faces match, the last one enumerated wins.
        Side = New List(Of Revit.DB.Face)
        For Each solidsface As Revit.DB.Face In solids.Faces
            ' Only planar faces are sorted. Curved faces are ignored and land in none of the three
            ' outputs.
            If TypeOf solidsface Is Revit.DB.PlanarFace Then
                Dim pf As Revit.DB.PlanarFace = solidsface
                ' A planar face has one constant normal, so sampling at UV(0.5, 0.5) gives its
                ' direction. A face counts as bottom when its normal is within π/3 (60°) of
                ' straight down. For example, a normal tilted 45° from -Z counts as bottom, while
                ' a vertical wall face at 90° falls through to the side list.
                If pf.ComputeNormal(New Revit.DB.UV(0.5, 0.5)).AngleTo(-Revit.DB.XYZ.BasisZ) < Math.PI / 3 Then
                    bottom = solidsface
                ElseIf pf.ComputeNormal(New Revit.DB.UV(0.5, 0.5)).AngleTo(Revit.DB.XYZ.BasisZ) < Math.PI / 3 Then
                    topFase = solidsface
                Else
                    Side.Add(solidsface)
                End If
            End If
        Next
    End Function


End Class
