' Provides shared geometry helpers for Revit points and vectors, working in Revit's internal feet
' and converting to or from millimetres with the factor 304.8. They compare points within a
' tolerance, test for a near-zero vector, measure distances in millimetres, offset a point along a
' direction, take midpoints and line vectors, measure the angle between two vectors in whole
' degrees, and trim trailing zeros from decimal strings. IsInside builds on GetExpendPt to cast a
' bounded ray and count where it crosses a solid's faces.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class ThreeDCalcClass
    '----------------------------------------------
    '判断 3D 的坐标是否相等
    '输入： xyz1 三维点
    '      xyz2 三维点
    '返回：True 相等  False 不相等
    '----------------------------------------------
    Public Shared Function IsSameXYZ(ByVal xyz1 As XYZ, ByVal xyz2 As XYZ) As Boolean
        ' 0.3 / 91.44 equals 1 / 304.8 ft, that is 1 mm, tested per axis, so points up to 1 mm
        ' apart on each of X, Y and Z count as equal.
        If Math.Abs(xyz1.X - xyz2.X) <= 0.3 / 91.44 AndAlso _
        Math.Abs(xyz1.Y - xyz2.Y) <= 0.3 / 91.44 AndAlso _
        Math.Abs(xyz1.Z - xyz2.Z) <= 0.3 / 91.44 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True for Nothing and for a vector whose three components are each under 1e-5 in
    ''' magnitude.
    ''' </summary>
    Public Shared Function IsXYZDblNothing(ByVal xyz As XYZ) As Boolean
        If xyz Is Nothing Then
            Return True
        End If
        If Math.Abs(xyz.X) < 0.00001 AndAlso Math.Abs(xyz.Y) < 0.00001 AndAlso Math.Abs(xyz.Z) < 0.00001 Then
            Return True
        End If
        Return False
    End Function

    '--------------------------------------------
    '判断一个点是否在实体内
    '输入： xyz 三维点
    '       solid 实体,发射线，奇数在 偶数不在
    '       normal 向量
    '--------------------------------------------
    Public Shared Function IsInside(ByVal xyz As XYZ, ByVal solid As Solid, ByVal normal As XYZ, length As Double) As Boolean
        ' length is taken in millimetres and divided by 304.8 to feet; the ray runs from xyz that
        ' far along normal.
        Dim outPt As XYZ = GetExpendPt(xyz, normal, length / 304.8)
        Dim rayLine As Curve = Line.CreateBound(xyz, outPt)
        Dim col As New Collection
        For Each solidFace As Face In solid.Faces
            Dim results As IntersectionResultArray = New IntersectionResultArray()
            ' Each face reports its own crossings with the segment, so points are gathered from
            ' every face before counting.
            solidFace.Intersect(rayLine, results)
            If results IsNot Nothing AndAlso results.Size > 0 Then
                For Each result As IntersectionResult In results
                    If result.XYZPoint Is Nothing Then
                        Continue For
                    End If
                    col.Add(result.XYZPoint)
                Next
            End If
        Next
        ' An odd count of crossings means xyz lies inside; zero or an even count means outside.
        ' For example, one crossing means inside and two mean outside.
        If col.Count = 0 OrElse col.Count Mod 2 = 0 Then
            Return False
        End If
        Return True
    End Function

    '------------------------------------
    '计算距离
    '输入：pt1 点1
    '      pt2 点2
    '输出：两点之间的距离(mm)
    '------------------------------------
    Public Shared Function CalcDistance(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Double
        ' DistanceTo returns feet, so 304.8 converts to millimetres; points 1 ft apart give 304.8.
        Return pt1.DistanceTo(pt2) * 304.8
    End Function

    Public Shared Function CalcDistance1(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Double
        Dim dx As Double = pt1.X - pt2.X
        Dim dy As Double = pt1.Y - pt2.Y
        Dim dz As Double = pt1.Z - pt2.Z
        ' Gives the same result as CalcDistance by writing out the Euclidean formula.
        Return Math.Sqrt(dx * dx + dy * dy + dz * dz) * 304.8
    End Function

    '------------------------------------
    '获取延伸点
    '输入：origin 起点
    '      normal 与起点点方向的向量
    '      length 长度(英尺)
    '输出：延伸点
    '------------------------------------
    Public Shared Function GetExpendPt(ByVal origin As XYZ, ByVal normal As XYZ, ByVal len As Double) As XYZ
        ' Normalizing first makes the offset exactly len feet whatever the magnitude of normal.
        Dim tempXyz As XYZ = normal.Normalize.Multiply(len)
        Dim endPoint As XYZ = origin + tempXyz
        Return endPoint
    End Function

    '-----------------------------------
    '获取中点
    '输入：xyz1 第一点
    '      xyz2 第二点
    '输出：中点
    '-----------------------------------
    Public Shared Function GetMidXyz(ByVal xyz1 As XYZ, ByVal xyz2 As XYZ) As XYZ
        Dim midXyz As XYZ = New XYZ((xyz1.X + xyz2.X) / 2, (xyz1.Y + xyz2.Y) / 2, (xyz1.Z + xyz2.Z) / 2)
        Return midXyz
    End Function

    '--------------------------------------------------------
    '[功能]根据线，获取向量
    '[参数]line-线
    '[返回]线的向量
    '--------------------------------------------------------
    Public Shared Function GetLineVert(ByVal line As Curve) As XYZ
        Dim pt1 As XYZ = line.GetEndPoint(0)
        Dim pt2 As XYZ = line.GetEndPoint(1)
        ' End point minus start point, so the vector points from the start and its length equals
        ' the chord between the ends.
        Return pt2 - pt1
    End Function

    ''' <summary>
    ''' 计算两条直线夹角
    ''' </summary>
    Public Shared Function Get3DTwoLineAngle(ByVal vert1 As XYZ, ByVal vert2 As XYZ) As Double

        Dim xm As Double = vert1.X * vert2.X
        Dim ym As Double = vert1.Y * vert2.Y
        Dim zm As Double = vert1.Z * vert2.Z
        ' The cosine is the dot product divided by the product of the two lengths; for (1,0,0) and
        ' (1,1,0) it is 1 / √2, giving 45°.
        Dim modulo As Double = CalcVectorModulo(vert1) * CalcVectorModulo(vert2)
        ' Clamping to [-1, 1] keeps Acos defined when rounding pushes the cosine just past ±1, for
        ' parallel or opposite vectors.
        Dim douAngle As Double = (180 * Math.Acos(Math.Max(-1.0, Math.Min(1.0, (xm + ym + zm) / modulo)))) / Math.PI
        ' The angle is rounded to whole degrees, from 0 to 180.
        Return Math.Round(douAngle)
    End Function

    Public Shared Function CalcVectorModulo(ByVal vert As XYZ) As Double
        Dim x As Double = vert.X * vert.X
        Dim y As Double = vert.Y * vert.Y
        Dim z As Double = vert.Z * vert.Z
        Return Math.Sqrt(x + y + z)
    End Function

    ''' <summary>
    ''' 去掉字段中末尾的字符0
    ''' </summary>
    Public Shared Function RemoveTail0(ByVal value As String) As String

        ' Strings without a decimal point are returned unchanged, so "100" keeps its zeros.
        If value.Contains(".") = False Then
            Return value
        End If

        If value.Substring(value.Length - 1, 1).Equals("0") Then
            ' Recurses one character at a time; "2.000" becomes "2.00", then "2.0", then "2.", and
            ' the next step drops the dot to give "2".
            Return RemoveTail0(value.Substring(0, value.Length - 1))
        Else
            If value.Substring(value.Length - 1, 1).Equals(".") Then
                ' Once the trailing zeros are gone, a bare trailing dot is removed, so "3.500"
                ' ends as "3.5".
                value = value.Substring(0, value.Length - 1)
            End If
            Return value
        End If

    End Function


End Class
