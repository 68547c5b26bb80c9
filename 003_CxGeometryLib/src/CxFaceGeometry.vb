' Picks faces out of lists by orientation, height and area, and measures between parallel faces.
' Orientation comes from each face's normal angle to the Z axis. Height comes from
' GetFaceOutLineMaxZ and GetFaceOutLineMinZ, which GetTopFace and GetBottomFace use to keep the
' highest or lowest near-horizontal planar faces. GetTheTopestFace narrows to faces exactly normal
' to Z and then defers to GetMaxAreaFace.
Imports CXSolidClass
Public Class CxFaceGeometry
    Public Shared Function IsParallel(ByVal outline1 As CxFace, ByVal outline2 As CxFace) As Boolean
        If outline1 Is Nothing OrElse outline2 Is Nothing Then Return False
        ' The faces count as parallel when their normals are 0 or 180 degrees apart, so facing
        ' opposite ways still counts. Equality uses BoolEqualDouble.
        Dim ang = outline1.ComputeNormal(Nothing).GetTowVectorAngle(outline2.ComputeNormal(Nothing))
        If BaseCalculation.BoolEqualDouble(ang, 0) OrElse BaseCalculation.BoolEqualDouble(ang, 180) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function GetTwoParallelFaceDiatance(ByVal outline1 As CxFace, ByVal outline2 As CxFace) As Double
        If outline1 Is Nothing OrElse outline2 Is Nothing Then Return 0
        ' The distance is from the first vertex of outline2 projected onto outline1, rounded to a
        ' whole number by Math.Round. Null input gives 0.
        Return Math.Round(outline1.GetProjectDistance(outline2.Xyzs(0)))
    End Function

    '获得最上面的面
    Public Shared Function GetTopFace(ByVal faceList As List(Of CxFace)) As List(Of CxFace)
        Dim listFace As New List(Of CxFace)
        For Each face In faceList
            If TypeOf face Is CxPlanarFace Then
                Dim zeroVector = face.ComputeNormal(Nothing)
                Dim zeroang = zeroVector.GetTowVectorAngle(CxXYZ.BasisZ)
                ' Folding angles above 90 lets faces whose normals point up or down both pass;
                ' under 45 degrees counts as near-horizontal.
                If zeroang > 90 Then zeroang = 180 - zeroang
                If zeroang < 45 Then
                    listFace.Add(face)
                End If
            End If
        Next
        Dim maxFace As New List(Of CxFace)
        If listFace.Count = 1 Then '这时直接取它
            Dim item = listFace(0)
            Dim zeroVector = item.ComputeNormal(Nothing)
            Dim zeroang = zeroVector.GetTowVectorAngle(CxXYZ.BasisZ)
            ' With a single candidate, the angle is checked against +Z without folding, so a lone
            ' downward-facing face yields an empty list. With no candidates, the loop below
            ' returns an empty list.
            If zeroang < 45 Then
                maxFace.Add(item)
                Return maxFace
            Else
                Return maxFace

            End If

        End If
        Dim maxz As Double = Double.MinValue
        For Each face In listFace
            Dim zvalue = GetFaceOutLineMaxZ(face)
            ' Faces whose height equals the current best within BoolEqualDouble are all kept; a
            ' strictly higher face clears the list and starts it again.
            If BaseCalculation.BoolEqualDouble(zvalue, maxz) Then
                maxFace.Add(face)
            ElseIf zvalue > maxz Then
                maxz = zvalue
                maxFace.Clear()
                maxFace.Add(face)
            End If
        Next
        Return maxFace
    End Function
    '获得一个面的轮廓线最大的Z坐标
    ''' <summary>
    ''' 获得一个面的轮廓线最大的Z坐标
    ''' </summary>
    ''' <param name="Outline"></param>
    ''' <returns></returns>
    Public Shared Function GetFaceOutLineMaxZ(ByVal Outline As CxFace) As Double
        Dim CurTupleEndPoint = Outline.Xyzs
        Dim maxz As Double = Double.MinValue
        ' Height is taken from the midpoints of consecutive outline points, not from the points
        ' themselves. Example: Z values 0, 4, 2 give midpoints 2 and 3, so the result is 3. Fewer
        ' than two points returns Double.MinValue.
        For i = 0 To CurTupleEndPoint.Count - 2
            Dim pxyzz As CxXYZ = (CurTupleEndPoint(i) + CurTupleEndPoint(i + 1)) / 2
            If pxyzz.Z > maxz Then
                maxz = pxyzz.Z
            End If
        Next
        Return maxz
    End Function
    '获得最下面的面
    Public Shared Function GetBottomFace(ByVal faceList As List(Of CxFace)) As List(Of CxFace)
        Dim listFace As New List(Of CxFace)
        '获得能进行比较的面
        For Each face In faceList
            If TypeOf face Is CxPlanarFace Then
                Dim zeroVector = face.ComputeNormal(Nothing)
                Dim zeroang = zeroVector.GetTowVectorAngle(CxXYZ.BasisZ)
                If zeroang > 90 Then zeroang = 180 - zeroang
                If zeroang < 45 Then
                    listFace.Add(face)
                End If
            End If
        Next
        Dim maxFace As New List(Of CxFace)
        '只有一个面 判断它的角度
        If listFace.Count = 1 Then '这时直接取它
            Dim item = listFace(0)
            Dim zeroVector = item.ComputeNormal(Nothing)
            ' Mirrors GetTopFace but tests against -Z, so a lone upward-facing face yields an
            ' empty list.
            Dim zeroang = zeroVector.GetTowVectorAngle(-CxXYZ.BasisZ)
            If zeroang < 45 Then
                maxFace.Add(item)
                Return maxFace
            Else
                Return maxFace
            End If
        End If

        Dim minz As Double = Double.MaxValue
        For Each face In listFace
            '获得面的轮廓
            Dim zvalue = GetFaceOutLineMinZ(face)
            If BaseCalculation.BoolEqualDouble(zvalue, minz) Then
                maxFace.Add(face)
            ElseIf zvalue < minz Then
                minz = zvalue
                maxFace.Clear()
                maxFace.Add(face)
            End If
        Next
        Return maxFace
    End Function
    '获得一个面的轮廓线最小的Z坐标
    ''' <summary>
    ''' 获得一个面的轮廓线最小的Z坐标
    ''' </summary>
    ''' <param name="Outline"></param>
    ''' <returns></returns>
    Public Shared Function GetFaceOutLineMinZ(ByVal Outline As CxFace) As Double
        Dim CurTupleEndPoint = Outline.Xyzs
        Dim minz As Double = Double.MaxValue
        ' Uses the same midpoint rule as GetFaceOutLineMaxZ; fewer than two points returns
        ' Double.MaxValue.
        For i = 0 To CurTupleEndPoint.Count - 2
            Dim pxyzz As CxXYZ = (CurTupleEndPoint(i) + CurTupleEndPoint(i + 1)) / 2
            If pxyzz.Z < minz Then
                minz = pxyzz.Z
            End If
        Next
        Return minz
    End Function
    '====获得最顶部面 需要考虑垂直于Z方向的面
    Public Shared Function GetTheTopestFace(ByVal faceArr As CxFace()) As CxFace
        If faceArr Is Nothing Then
            Return Nothing
        End If
        Dim newFaceArr As New List(Of CxFace)
        '垂直到Z轴的面
        For Each face In faceArr
            '获取面的法向量
            Dim Normal As CxXYZ = face.ComputeNormal(Nothing)
            ' Keeps only faces whose normal is parallel to Z, pointing either way. Among these the
            ' choice is made by area alone, not height.
            Dim ang = Normal.GetTowVectorAngle(CxXYZ.BasisZ)
            If BaseCalculation.BoolEqualDouble(ang, 0) OrElse BaseCalculation.BoolEqualDouble(ang, 180) Then
                newFaceArr.Add(face)
            End If
        Next
        Dim maxFace As CxFace = Nothing
        If newFaceArr.Count > 0 Then '找出最大面积的面
            maxFace = GetMaxAreaFace(newFaceArr.ToArray)
        Else '这种时没有垂直到Z轴的面 所有的要获取最上面的面中 面积最大的面
            maxFace = GetMaxAreaFace(faceArr)
        End If

        Return maxFace
    End Function

    '获得面积最大的面
    Public Shared Function GetMaxAreaFace(ByVal faceArr As CxFace()) As CxFace
        If faceArr Is Nothing Then
            Return Nothing
        End If
        Dim maxFace As CxFace = Nothing
        For Each face In faceArr
            If maxFace Is Nothing Then
                maxFace = face
            Else
                ' The comparison is strict, so among equal areas the earliest face wins. An empty
                ' array returns Nothing.
                If face.Area > maxFace.Area Then
                    maxFace = face
                End If
            End If

        Next
        Return maxFace
    End Function

End Class
