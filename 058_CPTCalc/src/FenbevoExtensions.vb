' Extension methods convert BIMBaseCS points, ranges, solids and curve-array faces into the
' CxGeometry types that the boolean tools use. CptSolid and CptFace pair each source object with
' its converted form. Solid and face conversions report failure through a ByRef flag that they
' only ever set to True, so one flag shared across many calls records whether any conversion
' failed.
Imports CXSolidClass
Imports BIMBaseCS.Geometry
Imports BIMBaseCS
Imports BIMBaseCS.DB.Struct
Imports BIMBaseCS.BH.Model

Public Module FenbevoExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCxXYZ(a As GePoint3d) As CxXYZ
        Return New CxXYZ(a.x, a.y, a.z)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCxSolid(solid As IGeSolidBase, ByRef IsError As Boolean) As CxSolid
        If solid Is Nothing Then Return Nothing
        Dim cx As CxSolid
        Try
            ' A conversion exception is swallowed, and the caller gets Nothing together with
            ' IsError set to True.
            cx = TransformCxAndFenbevo.FenbevoSolidToCxSolid(solid)
        Catch ex As Exception
            IsError = True
            Return Nothing
        End Try
        Return cx
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCptSolid(solid As IGeSolidBase, ByRef IsError As Boolean) As CptSolid
        If solid Is Nothing Then Return Nothing
        ' A CptSolid is still created when conversion fails, with Nothing as its Cx part.
        Return CptSolid.Create(solid, ToCxSolid(solid, IsError))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCxBoundingBox(a As GeRange3d) As CxBoundingBox
        ' The range's high corner maps to the box maximum and its low corner to the minimum.
        Dim vmax = ToCxXYZ(a.high)
        Dim vmin = ToCxXYZ(a.low)
        Return New CxBoundingBox(vmin, vmax)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCxFace(face As GeCurveArray, ByRef IsError As Boolean) As System.Collections.Generic.List(Of CxFace)
        If (face Is Nothing) Then Return Nothing
        Try
            Return TransformCxAndFenbevo.FenbevoFaceToCxOutlines(face)
        Catch ex As Exception
            IsError = True
            Return Nothing
        End Try
        '1213题修复  当传过去的面不平时 FenbevoFaceToCxOutlines会报错 修改之后发现 网页无法显示面 所以捕获错误
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCptFace(face As GeCurveArray, ByRef IsError As Boolean) As CptFace
        If (face Is Nothing) Then Return Nothing
        Return New CptFace(face, face.ToCxFace(IsError))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToCxFaces(faces As List(Of GeCurveArray), ByRef IsError As Boolean) As List(Of CptFace)
        If ((faces Is Nothing) OrElse faces.Count = 0) Then Return Nothing
        Dim fs = New List(Of CptFace)()
        ' The same flag passes through every face. Null or empty input gives Nothing, while a list
        ' of only null faces gives an empty list.
        For Each face In faces
            Dim cx = face.ToCptFace(IsError)
            If (cx Is Nothing) Then Continue For
            fs.Add(cx)
        Next
        Return fs
    End Function
End Module
