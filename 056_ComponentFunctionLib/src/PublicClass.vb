' Converts Revit edge and curve arrays into a VB Collection holding only lines and arcs: edges
' become curves first, then a type test keeps Line and Arc and drops every other curve kind.
Imports System.Drawing
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CADEntity
Imports CadLib.CADOperation
Imports GraphicsMathLib.goFindPointClass
Imports GraphicsMathLib
Imports RevitLibIxreVik.RevitTagClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitVersionClass

Public Class PublicClass


    ''' <summary>
    ''' 将CurveArray转换为Collection，包含Arc和Line两种曲线类型
    ''' </summary>
    ''' <param name="curveArr">包含Arc或Line的CurveArray</param>
    ''' <returns>包含Arc或Line的Collection</returns>
    Public Shared Function TransformCurveArrayToLineArcCollection(ByVal curveArr As CurveArray) As Collection
        Dim res As New Collection
        ' Nothing or an empty array yields an empty Collection rather than Nothing, so callers may
        ' loop over the result directly.
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return res
        Dim ln As Line = Nothing
        Dim arc As Arc = Nothing
        ' Order is preserved; a spline or ellipse in the array is skipped silently, so the result
        ' may hold fewer items than curveArr.Size.
        For Each cv As Curve In curveArr
            If TypeOf cv Is Line Then
                ln = CType(cv, Line)
                res.Add(ln)
            ElseIf TypeOf cv Is Arc Then
                arc = CType(cv, Arc)
                res.Add(arc)
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' 将EdgeArray转换为Collection，包含Arc和Line两种曲线类型
    ''' </summary>
    ''' <param name="edgeArr">包含Edge的EdgeArray</param>
    ''' <returns>包含Arc或Line的Collection</returns>
    Public Shared Function TransformEdgeArrayToLineArcCollection(ByVal edgeArr As EdgeArray) As Collection
        ' Two steps: each edge's AsCurve, then the same Line/Arc filter.
        Dim curveArr As CurveArray = TransformEdgeArrayToCurveArray(edgeArr)
        Return TransformCurveArrayToLineArcCollection(curveArr)
    End Function

    ''' <summary>
    ''' 将EdgeArray转换为CurveArray
    ''' </summary>
    ''' <param name="edgeArr">包含Edge的EdgeArray</param>
    ''' <returns>包含Arc或Line的CurveArray</returns>
    Public Shared Function TransformEdgeArrayToCurveArray(ByVal edgeArr As EdgeArray) As CurveArray
        Dim res As New CurveArray
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then Return res
        ' Each edge contributes exactly one curve in edge order, so the output size equals
        ' edgeArr.Size.
        For Each cv As Edge In edgeArr
            res.Append(cv.AsCurve)
        Next
        Return res
    End Function

End Class
