' Computes how much of the current shape (CurGraphy) lies inside the railing elements found by 3D
' filtering. Each element's solids are merged, and the edge loops of its middle horizontal faces
' become 2D outlines. Each outline is overlaid on CurGraphy, and the overlapping areas are added
' up. Every outline built is also returned through colJsjHole, and the Ids of elements that
' produced an overlap go into col3DCheckId.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports System.Runtime.CompilerServices

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 网栏内面积
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function CalcJSJArea(colCrossJSJ As Collection, JSJArea As Double, ByRef colJsjHole As Collection, ByRef col3DCheckId As Collection) As Double
        '网栏内面积=用3D过滤提取到的网栏面积与当前图形的重叠面积
        Dim jsj23Area As Double = 0.0
        ' An empty or missing element collection returns 0 before any geometry work, so neither
        ' output collection is touched.
        If colCrossJSJ Is Nothing OrElse colCrossJSJ.Count = 0 Then
            Return 0
        End If
        '首先计算在3D中提取到的网栏面积
        Dim eleSolid As Solid
        Dim solids() As Solid, solidTemp As Solid

        Dim bdBox As BoundingBoxXYZ
        Dim maxZ As Double, minZ As Double
        Dim bottomFacesTop As Double, bottomFacesBottom As Double
        Dim _11_12_22EdgeArrayArray As EdgeArrayArray, planarFaceList As List(Of PlanarFace)
        Dim bottomFaces1Top As Double
        '2.底面参考面1(上面)取中间
        Dim bottomFaces2Top As Double
        '2.底面参考面2(下面)取中间
        Dim topFacesCol As New Collection
        Dim bottomFaces1 As PlanarFace
        Dim _11EdgeArrays As EdgeArray, _11TransCurveArray As CurveArray
        Dim _11CurveTemp As Curve, _11CurveArray As Collection
        Dim jsjGraphy As GraphicsBlock, jsjGraphies() As GraphicsBlock
        For Each eleJSJ As Autodesk.Revit.DB.Element In colCrossJSJ
            ' Solids are read at Fine detail and then unioned into one solid, so touching or
            ' overlapping parts yield a single set of faces.
            solids = CalcGeometry3D.GetSolids(eleJSJ, False, Autodesk.Revit.DB.ViewDetailLevel.Fine)
            If solids IsNot Nothing Then
                solidTemp = Intersect.GetUnionSolid(solids)
                bdBox = solidTemp.GetBoundingBox()
                maxZ = bdBox.Max.Z
                Dim offset1 As Double = bdBox.Transform.Origin.Z
                minZ = bdBox.Min.Z
                Dim offset2 As Double = bdBox.Transform.Origin.Z
                _11_12_22EdgeArrayArray = New EdgeArrayArray
                planarFaceList = CalcGeometry3D.GetAllTopBottomPlanarFacesList(solidTemp)
                ' Fewer than three top/bottom planar faces leaves no middle face after the first
                ' and last are dropped, so that element is skipped.
                If planarFaceList Is Nothing OrElse planarFaceList.Count < 3 Then
                    Continue For
                End If
                planarFaceList.Sort(New ComparePlanarFaceByZ)
                bottomFacesTop = planarFaceList.Item(planarFaceList.Count - 1).Origin.Z
                topFacesCol = New Collection
                ' After sorting by Z, only the middle faces are used. For example, with 5 faces,
                ' indices 1 to 3 are read and faces 0 and 4 are skipped. With exactly 3 faces,
                ' only index 1 is read.
                For index As Integer = 1 To planarFaceList.Count - 2
                    bottomFaces1 = planarFaceList.Item(index)
                    For Each _11EdgeArrays In bottomFaces1.EdgeLoops
                        _11_12_22EdgeArrayArray.Append(_11EdgeArrays)
                    Next
                Next
                If _11_12_22EdgeArrayArray IsNot Nothing AndAlso _11_12_22EdgeArrayArray.Size > 0 Then

                    For Each _11_12_22EdgeArrays As EdgeArray In _11_12_22EdgeArrayArray
                        _11TransCurveArray = CalcTransform.TransformEdgeArrayToCurveArray(_11_12_22EdgeArrays)
                        _11CurveArray = New Collection
                        Dim CurveTempBottomFacesTop As Curve = Nothing
                        ' Only Line and Arc edges are put into the collection handed to
                        ' GetGraphyByObjCol. Edges of any other curve kind are left out.
                        For Each edge As Edge In _11_12_22EdgeArrays
                            CurveTempBottomFacesTop = edge.AsCurve
                            If TypeOf CurveTempBottomFacesTop Is Line Then
                                _11CurveArray.Add(CType(CurveTempBottomFacesTop, Line))
                            ElseIf TypeOf CurveTempBottomFacesTop Is Arc Then
                                _11CurveArray.Add(CType(CurveTempBottomFacesTop, Arc))
                            End If

                        Next

                        jsjGraphy = Nothing
                        Graphics2DLib.Graphics2D.GetGraphyByObjCol(_11CurveArray, jsjGraphy)
                        If jsjGraphy IsNot Nothing Then
                            ' The outline is added even if it later has no overlap with CurGraphy.
                            ' The caller must pass an existing collection here and for
                            ' col3DCheckId, or Add fails.
                            colJsjHole.Add(jsjGraphy, , , )
                            ' Cleared before each overlay so pieces from the previous loop are not
                            ' summed again.
                            jsjGraphies = Nothing

                            OverlayClass.GetOverGraphy(CadObj, CurGraphy, jsjGraphy, jsjGraphies)

                            If jsjGraphies IsNot Nothing Then

                                For Each jsjGraphy1 As GraphicsBlock In jsjGraphies
                                    ' Each overlap piece adds its area. Loops from different faces
                                    ' of the same element are each overlaid, so their overlaps are
                                    ' all counted.
                                    jsj23Area += jsjGraphy1.CalcArea()
                                Next
                                ' An element can overlap through several loops. Checking the
                                ' string key first keeps its Id from being added twice, which
                                ' Collection.Add would reject as a duplicate key.
                                If Not col3DCheckId.Contains(eleJSJ.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(eleJSJ.Id.IntegerValue, (eleJSJ.Id.IntegerValue.ToString), , )
                                End If
                            End If
                        End If

                    Next
                End If

            End If
        Next
        ' The total is the sum over all elements and all their loops. It is 0 when no outline
        ' overlaps CurGraphy.
        Return jsj23Area

    End Function

End Class
