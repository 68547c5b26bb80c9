' Sorts the faces of an element's unioned solid using its location curve, or the host wall's curve
' for a wall foundation. Faces that the unbounded curve passes through, and planar faces holding
' just one curve endpoint, become end faces; the rest are returned as side faces. IsCuttingFace
' applies a similar test to a single face. GetCuttingFaceArea uses that test as a fallback when
' CalcGeometry3D.GetCuttingFace yields no area, and converts the result to square metres.
' GetVolumeIntersectTXJC filters crossing elements by Id or by IsBigger, GetTXJCZMSolid unions a
' collection of elements, and none of the functions writes to fields.
Option Explicit On
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes

Partial Public Class TTJClass
    Inherits BasicClass
    ''' <summary>
    ''' Returns the side faces and passes the end faces back through dtFaceArr. dtFaceArr is always
    ''' replaced by a new array, and both arrays stay empty when no solid is produced.
    ''' bottomBrushFace is overwritten only when a lowest face is found, so the caller's value
    ''' survives otherwise.
    ''' </summary>
    Private Function GetTXJCModuleFaces(ByVal doc As Document, ByVal txjc As Element, ByRef bottomBrushFace As Face, ByRef dtFaceArr As FaceArray) As FaceArray
        Dim ReturnFaceArr As New FaceArray
        dtFaceArr = New FaceArray()
        Dim txjcSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(txjc, False, ViewDetailLevel.Fine))

        If Not txjcSolid Is Nothing Then
            If txjcSolid.Faces.Size > 0 Then
                '计算出底面,通过底面计算底部刷子
                Dim tempArr As CurveArray = Nothing
                Dim bottomFace As Face = Nothing
                ' Starting at Integer.MaxValue means the first endpoint Z seen always replaces it.
                ' The strict > comparisons mean a tie keeps the face found earlier.
                Dim fzValue As Double = Integer.MaxValue
                For Each testF As Face In txjcSolid.Faces
                    ' Only faces whose normal at UV (0.5, 0.5) has a non-negligible Z are bottom
                    ' candidates, so vertical side faces are skipped. The face owning the lowest
                    ' edge endpoint wins: with endpoints at Z 0 on one face and -0.5 on another,
                    ' the -0.5 face is chosen.
                    If Math.Abs(testF.ComputeNormal(New UV(0.5, 0.5)).Z) > PRECISION Then
                        tempArr = CalcGeometry3D.GetFaceEdgesToCurveArray(testF)
                        If Not tempArr Is Nothing AndAlso tempArr.Size <> 0 Then
                            For Each tempC As Curve In tempArr
                                If fzValue > tempC.GetEndPoint(0).Z Then
                                    fzValue = tempC.GetEndPoint(0).Z
                                    bottomFace = testF
                                End If
                                If fzValue > tempC.GetEndPoint(1).Z Then
                                    fzValue = tempC.GetEndPoint(1).Z
                                    bottomFace = testF
                                End If
                            Next
                        End If
                    End If
                Next
                If Not bottomFace Is Nothing Then bottomBrushFace = bottomFace
            End If

            If TypeOf txjc Is WallFoundation Then
                Dim wallId As ElementId = RevitLib.RevitVersionClass.GetWallFoundationWallId(txjc)
                If Not wallId Is Nothing AndAlso wallId.IntegerValue <> -1 Then
                    Dim wall As Element = doc.GetElement(wallId)
                    If Not wall Is Nothing AndAlso Not wall.Location Is Nothing AndAlso TypeOf wall.Location Is LocationCurve Then
                        Dim curve As Curve = CType(wall.Location, LocationCurve).Curve
                        ' The curve is made endless so faces it crosses beyond its ends are still
                        ' found. Horizontal planar faces (normal Z of ±1) go into neither array.
                        ' If the host wall or its curve cannot be resolved, both arrays stay
                        ' empty.
                        curve.MakeUnbound()
                        For Each f As Face In txjcSolid.Faces
                            If TypeOf f Is PlanarFace Then
                                If Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - (-1)) < PRECISION Then
                                    Continue For
                                End If
                            End If
                            If CalcGeometry3D.IsCurveFaceIntersect(curve, f) = True Then
                                dtFaceArr.Append(f)
                            Else
                                ReturnFaceArr.Append(f)
                            End If
                        Next
                    End If
                End If
            Else
                ' Without a location curve there is no end to detect. Every face, horizontal ones
                ' included, is returned as a side face, and dtFaceArr stays empty.
                If txjc.Location Is Nothing OrElse TypeOf txjc.Location IsNot LocationCurve Then
                    For Each f As Face In txjcSolid.Faces
                        ReturnFaceArr.Append(f)
                    Next
                    Return ReturnFaceArr
                End If
                Dim curve As Curve = CType(txjc.Location, LocationCurve).Curve
                ' The endpoints are read before MakeUnbound because an unbound curve has no
                ' endpoints.
                Dim txjcP1 As XYZ = curve.GetEndPoint(0) '异形插入点的1
                Dim txjcP2 As XYZ = curve.GetEndPoint(1) '异形插入点的2
                curve.MakeUnbound()
                If TypeOf curve Is Line Then
                    Dim txjcDir As XYZ = (txjcP2 - txjcP1).Normalize '异形的方向
                    For Each f As Face In txjcSolid.Faces
                        If TypeOf f Is PlanarFace Then
                            ' Planar faces that run along the line (normal perpendicular to
                            ' txjcDir) and are not vertical, such as top and bottom faces, go into
                            ' neither array.
                            If Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).DotProduct(txjcDir)) < PRECISION AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z) > PRECISION Then
                                Continue For
                            End If
                        End If

                        If CalcGeometry3D.IsCurveFaceIntersect(curve, f) = True Then
                            dtFaceArr.Append(f)
                        Else
                            If TypeOf f Is PlanarFace AndAlso TypeOf f Is PlanarFace Then
                                ' A planar face through exactly one endpoint counts as an end
                                ' face. A face holding both endpoints lies along the member and
                                ' stays a side face.
                                If CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP1) < PRECISION AndAlso Not CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP2) < PRECISION Then
                                    dtFaceArr.Append(f)
                                    Continue For
                                ElseIf CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP2) < PRECISION AndAlso Not CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP1) < PRECISION Then
                                    dtFaceArr.Append(f)
                                    Continue For
                                End If
                            End If
                            ReturnFaceArr.Append(f)
                        End If
                    Next
                Else
                    ' For non-line curves such as arcs, the unbounded curve is not tested, so only
                    ' the endpoint rule picks end faces.
                    For Each f As Face In txjcSolid.Faces
                        If TypeOf f Is PlanarFace AndAlso TypeOf f Is PlanarFace Then
                            If CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP1) < PRECISION AndAlso Not CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP2) < PRECISION Then
                                dtFaceArr.Append(f)
                                Continue For
                            ElseIf CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP2) < PRECISION AndAlso Not CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP1) < PRECISION Then
                                dtFaceArr.Append(f)
                                Continue For
                            End If
                        End If
                        ReturnFaceArr.Append(f)
                    Next
                End If
            End If
        End If
        Return ReturnFaceArr
    End Function

    Private Function GetTXJCZMSolid(ByVal colCurZmElem As Collection) As Solid
        ' VB Collection indexes from 1, so Item(1) is the first element and is passed alongside
        ' the whole collection.
        If colCurZmElem Is Nothing OrElse colCurZmElem.Count = 0 Then Return Nothing
        Return Intersect.GetUnionSolid(CType(colCurZmElem.Item(1), Element), colCurZmElem)
    End Function

    ''' <summary>
    ''' 获取异形与其余异形的交集
    ''' </summary>
    ''' <param name="txjc">异形</param>
    ''' <param name="colCrossTXJC">与异形有交集的异形集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetVolumeIntersectTXJC(ByVal txjc As Element, ByVal colCrossTXJC As Collection) As Collection
        ' Returns Nothing for missing or empty input but an empty Collection when no element
        ' qualifies, so callers must handle both results.
        If txjc Is Nothing OrElse colCrossTXJC Is Nothing OrElse colCrossTXJC.Count = 0 Then Return Nothing
        Dim InterselectTopData As New Collection
        '取交集的判断规则（手工修改后不再修改工程量——未清理刷子的工程量）
        '1、id小的取id大的，id相同的取主体大的
        If txjc.Location Is Nothing OrElse TypeOf txjc.Location IsNot LocationCurve Then
            ' Without a location curve, only crossing elements with a smaller integer Id than txjc
            ' are kept; elements with an equal or larger Id are dropped.
            For Each tempElem As Element In colCrossTXJC
                If tempElem.Id.IntegerValue < txjc.Id.IntegerValue Then
                    InterselectTopData.Add(tempElem)
                End If
            Next
            Return InterselectTopData
        End If

        Dim txjcGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, txjc)
        For Each crossElem As Element In colCrossTXJC
            ' When the member's line graphic is an arc block, every crossing element is kept.
            ' Otherwise IsBigger decides for each element.
            If TypeOf txjcGraphy Is CadLib.ArcBlock Then
                InterselectTopData.Add(crossElem)
            Else
                If IsBigger(txjc, crossElem, False) Then
                    InterselectTopData.Add(crossElem)
                End If
            End If
        Next

        Return InterselectTopData '能参与计算的刷子
    End Function

    ''' <summary>
    ''' Uses the same unbounded-curve rule as GetTXJCModuleFaces. The endpoint rule here differs: it
    ''' requires a vertical face (normal Z near 0) and accepts a face holding either endpoint rather
    ''' than exactly one.
    ''' </summary>
    Private Function IsCuttingFace(ByVal doc As Document, ByVal txjc As Element, ByVal f As Face) As Boolean
        If f Is Nothing OrElse TypeOf f IsNot PlanarFace Then Return False
        If TypeOf txjc Is WallFoundation Then
            Dim wallId As ElementId = RevitLib.RevitVersionClass.GetWallFoundationWallId(txjc)
            If Not wallId Is Nothing AndAlso wallId.IntegerValue <> -1 Then
                Dim wall As Element = doc.GetElement(wallId)
                If Not wall Is Nothing AndAlso Not wall.Location Is Nothing AndAlso TypeOf wall.Location Is LocationCurve Then
                    Dim curve As Curve = CType(wall.Location, LocationCurve).Curve
                    curve.MakeUnbound()
                    If CalcGeometry3D.IsCurveFaceIntersect(curve, f) = True Then
                        Return True
                    End If
                End If
            End If
            ' A wall foundation whose wall or wall curve cannot be resolved has no cutting face.
            Return False
        End If

        If txjc.Location Is Nothing OrElse TypeOf txjc.Location IsNot LocationCurve Then Return False
        Dim curve1 As Curve = CType(txjc.Location, LocationCurve).Curve
        Dim txjcP1 As XYZ = curve1.GetEndPoint(0) '异形插入点的1
        Dim txjcP2 As XYZ = curve1.GetEndPoint(1) '异形插入点的2
        curve1.MakeUnbound()
        If CalcGeometry3D.IsCurveFaceIntersect(curve1, f) = True Then
            Return True
        End If

        If TypeOf f Is PlanarFace Then
            If CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP1) < PRECISION AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
                Return True
            ElseIf CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), txjcP2) < PRECISION AndAlso Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Function GetCuttingFaceArea(ByVal doc As Document, ByVal txjc As Element, ByRef txjcSolid As Solid) As Double

        ' If no solids come back, txjcSolid keeps the value passed in by the caller, and that
        ' solid is what gets scanned below.
        Dim slds As Solid() = CalcGeometry3D.GetSolids(txjc, False, ViewDetailLevel.Fine)
        If Not slds Is Nothing Then txjcSolid = Intersect.GetUnionSolid(slds)
        If txjcSolid Is Nothing Then Return 0

        Dim cuttingFace As Face = CalcGeometry3D.GetCuttingFace(txjc)
        If Not cuttingFace Is Nothing AndAlso cuttingFace.Area > 0 Then
            ' Revit areas are in square feet, so multiplying by 0.3048 squared gives square
            ' metres; for example, 10 ft² becomes about 0.929 m².
            Return cuttingFace.Area * 0.3048 * 0.3048
        End If
        '尝试遍历面，判断面是否为计算面
        For Each f As Face In txjcSolid.Faces
            ' Only the first face that passes IsCuttingFace is measured; any later cutting faces
            ' are ignored.
            If IsCuttingFace(doc, txjc, f) Then
                Return f.Area * 0.3048 * 0.3048
            End If
        Next
        ' A result of 0 means neither GetCuttingFace nor the face scan found a cutting face.
        Return 0
    End Function

End Class
