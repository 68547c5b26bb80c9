' Helper functions over the CAD geometry types that reduce calls with several results to a single
' value or Nothing. A solid cut by a plane yields only its first piece, and two faces yield their
' first intersection curve. A point is projected onto a face only where the face accepts the
' projected point. A point's distance to a curve uses its projection when that projection lies on
' the curve.
Imports BIMBaseCS.Data
Imports CadLib
Imports CxGeometryLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports TJGraphicsDataClass
Public Module CxSolidExtensions

    Public Function CutWithHalfSpace(solid As CxSolid, plane As CxPlane, Optional isSame As Boolean = True) As CxSolid
        ''将实体在某个面上切割

        Dim pList As List(Of CxSolid) = Nothing
        ' CutByPlane fills pList with the pieces; the isSame argument plays no part in the result.
        solid.CutByPlane(plane, pList, Nothing)
        If pList.Count > 0 Then
            ' Only the first piece is returned, so which half survives depends on the order
            ' CutByPlane produces.
            Return pList(0)
        Else
            Return Nothing
        End If
    End Function
End Module

Public Module CxFaceExtensions
    Public Sub Intersect(outlineX As CxFace, outlineY As CxFace, ByRef outCurve As CxCurve)


        Dim interpts = outlineX.Intersect(outlineY)
        If interpts Is Nothing OrElse interpts.Count = 0 Then
            outCurve = Nothing
        Else
            ' Any further intersection curves are dropped.
            outCurve = interpts(0)
        End If

    End Sub

    ''' <summary>
    ''' 点在面上的投影
    ''' </summary>
    Public Function Project(face As CxFace, inPt As CxXYZ) As CxXYZ
        Dim result = face.GetProjectPt(inPt)
        ' A projection that lies outside the visible part of the face gives Nothing rather than a
        ' clamped point.
        If face.IsVisible(result, False) Then
            Return result
        Else
            Return Nothing
        End If

    End Function
End Module
Public Module CxCurveExtensions
    Public Function Distance(curve As CxCurve, pt As CxXYZ) As Double

        Dim ptInCurve = curve.GetProjectPt(pt)
        ' When the projection falls within the curve, the perpendicular distance is the answer.
        If curve.IsOnCurve(ptInCurve, True) = True Then
            Return ptInCurve.CalcDistance(pt)
        Else
            ' Off the curve, distance is measured from pt to the nearer end. If line
            ' (0,0)-(10,0) projects (15,3) to (15,0), the result is about 5.83,
            ' not 5.
            Dim d1 = pt.CalcDistance(curve.Starxyz)
            Dim d2 = pt.CalcDistance(curve.Endxyz)
            Return If(d1 < d2, d1, d2)
        End If

    End Function
End Module
