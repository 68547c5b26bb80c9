' Measures a flashing-type element from its solid. The first bottom face gives one area outline,
' the lowest horizontal faces give length and plan area, and every bottom face becomes its own
' area graphic. The constructor drives the chain. GetOtherComponentBottomFace picks the faces,
' GetOtherComponentLength sends each through FilterCurves to drop the two shortest edges and then
' halves the rest, and CalcPolygonFlashingArea sums the face areas. The flags are fixed to family
' instance and line component, and not wall sweep. Host is the first entry of Hosts, or Nothing
' while Hosts is empty.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports CadLib

Public Class FlashingCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Public Area As Double
    Public AreaGraphicses As New List(Of GraphicsBlock)
    Public Hosts As New List(Of BaseCptInfo)
    Public IsFamilyInstance As Boolean
    Public IsLineCpt As Boolean
    Public IsWallSweep As Boolean
    Public Length As Double '长度

    Private _solid As CptSolid

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        ' The empty type string is passed rather than the constructor's type argument.
        Dim solid As CxSolid = GetSolid(CType(elem, BPGraphicElement), "")
        If solid IsNot Nothing Then
            _solid = New CptSolid(solid)
            Box = solid.Box
            Dim fc As CptFace = CalcGeometry3D.GetSolidBottomFace(_solid, False) '底面
            If fc IsNot Nothing Then
                Dim g As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(fc.Face)
                If Not g Is Nothing Then
                    _areaGraphics = g.areaObj
                End If
            End If
        End If

        IsWallSweep = False
        IsFamilyInstance = True
        IsLineCpt = True

        ' Length and Area both come from this one face selection. When there is no solid it
        ' returns Nothing, and both helpers then return 0.
        Dim FilterFaceList = GetOtherComponentBottomFace(solid)
        Length = GetOtherComponentLength(FilterFaceList)
        Area = CalcPolygonFlashingArea(FilterFaceList)

        ' Unlike the single outline in _areaGraphics, this keeps one graphic per bottom face and
        ' skips any face that fails to convert.
        For Each btmFace In CalcGeometry3D.GetSolidBottomFaces(_solid, False)
            Dim g As GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(btmFace)
            If g Is Nothing Then
                Continue For
            End If
            AreaGraphicses.Add(g)
        Next
    End Sub

    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            If Hosts.Count > 0 Then
                Return Hosts.Item(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost
    End Sub


    Private Function GetFaceEdgesToCurveArray(ByVal f As CxFace) As List(Of CxCurve)
        Dim colCurve As New List(Of CxCurve)
        ' A new list is built so that FilterCurves can reorder it without changing the face's own
        ' edge order.
        colCurve.AddRange(f.LoopList) '将曲面的边对象赋到集合
        Return colCurve
    End Function

    ''过滤掉侧边
    ''这个方法 按边的长短排列,前两个是短边,后续为长边
    Protected Function FilterCurves(f As CxFace) As List(Of CxCurve)
        ' Sorts the edges by length, shortest first, with a pairwise swap sort, then drops the
        ' first two. For a 0.2 by 3.0 strip the edges 0.2, 0.2, 3.0, 3.0 leave 3.0 and 3.0. A face
        ' with two or fewer edges returns Nothing, and callers skip it.
        If f Is Nothing Then
            Return Nothing
        End If
        Dim values = GetFaceEdgesToCurveArray(f)
        If values Is Nothing Then
            Return Nothing
        End If

        For i As Integer = 0 To values.Count - 1
            For n As Integer = i + 1 To values.Count - 1
                If values(n).CalcDistance < values(i).CalcDistance Then
                    Dim t = values(i)
                    values(i) = values(n)
                    values(n) = t
                End If
            Next
        Next

        If values Is Nothing OrElse values.Count <= 2 Then
            Return Nothing
        Else
            Dim valuesBack As New List(Of CxCurve)
            For i As Integer = 2 To values.Count - 1
                valuesBack.Add(values(i))
            Next

            Return valuesBack
        End If
    End Function

    ''' <summary>
    ''' A face's height is the midpoint Z of its first edge, which works because only
    ''' near-horizontal faces reach here. The first pass finds the minimum height. The second
    ''' returns every face within PRECISION of it, so coplanar bottom pieces come back together: for
    ''' heights 0.0, 0.0 and 0.3, the first two are returned.
    ''' </summary>
    Protected Function GetLowestFaces(colFace As List(Of CxFace)) As List(Of CxFace)
        If colFace Is Nothing OrElse colFace.Count = 0 Then
            Return Nothing
        End If

        Dim lowesth As Double
        Dim retFace As CxFace
        retFace = colFace(0)
        Dim geoCurve As List(Of CxCurve) = GetFaceEdgesToCurveArray(retFace)
        lowesth = (geoCurve(0).Starxyz.Z + geoCurve(0).Endxyz.Z) / 2
        Dim tmpCurve As List(Of CxCurve) = Nothing
        For Each f As CxFace In colFace
            tmpCurve = GetFaceEdgesToCurveArray(f)
            If tmpCurve Is Nothing Then
                Continue For
            Else
                If lowesth > (tmpCurve(0).Starxyz.Z + tmpCurve(0).Endxyz.Z) / 2 Then
                    retFace = f
                    lowesth = (tmpCurve(0).Starxyz.Z + tmpCurve(0).Endxyz.Z) / 2
                Else
                    Continue For
                End If
            End If
        Next

        Dim retList As New List(Of CxFace)
        For Each f As CxFace In colFace
            tmpCurve = GetFaceEdgesToCurveArray(f)
            If tmpCurve Is Nothing Then
                Continue For
            Else
                If Math.Abs(lowesth - (tmpCurve(0).Starxyz.Z + tmpCurve(0).Endxyz.Z) / 2) < PRECISION Then
                    retList.Add(f)
                End If
            End If
        Next
        Return retList
    End Function


    Protected Function GetOtherComponentBottomFace(cxSolid As CxSolid) As List(Of List(Of CxFace))
        If cxSolid Is Nothing Then
            Return Nothing
        End If
        Dim bottomFaceList As New List(Of List(Of CxFace))
        Dim colPlanarFace As New List(Of CxFace) '平面
        For Each roundFace In cxSolid.Faces
            ' Keeps planar faces whose normal Z is within 0.1 of +1 or -1, so near-horizontal
            ' faces facing either up or down are candidates.
            If TypeOf (roundFace) Is CxPlanarFace AndAlso (Math.Abs(DirectCast(roundFace, CxPlanarFace).Plane.Normal.Z - 1) < 0.1 OrElse Math.Abs(DirectCast(roundFace, CxPlanarFace).Plane.Normal.Z + 1) < 0.1) Then
                colPlanarFace.Add(roundFace)
            End If
        Next

        ' The lowest set is computed once from all horizontal faces and appended a single time.
        Dim resultFaces = GetLowestFaces(colPlanarFace)
        If resultFaces IsNot Nothing AndAlso resultFaces.Count > 0 Then
            bottomFaceList.Add(resultFaces)
        End If

        Return bottomFaceList
    End Function

    ''' <summary>
    ''' Adds the long edges left by FilterCurves across all selected faces and halves the sum,
    ''' because each strip face contributes both long sides. In the 0.2 by 3.0 case, 3.0 + 3.0 = 6.0
    ''' gives a length of 3.0.
    ''' </summary>
    Protected Function GetOtherComponentLength(bottomFace As List(Of List(Of CxFace))) As Double
        If bottomFace Is Nothing Then
            Return 0
        End If

        ''筛选后每个面边的长度
        Dim totallength As Double = 0
        Dim curves As List(Of CxCurve) = Nothing
        For Each faceArray In bottomFace
            For Each f In faceArray
                '把面变成曲线集合
                curves = FilterCurves(f)
                If curves Is Nothing Then
                    Continue For
                End If

                '曲线集合求和
                For Each v In curves
                    totallength += v.CalcDistance
                Next
            Next
        Next

        Return totallength / 2
    End Function

    ''' <summary>
    ''' Sums Area over every selected face, so a bottom split into several lowest pieces yields
    ''' their combined plan area. Nothing or an empty list gives 0.
    ''' </summary>
    Private Function CalcPolygonFlashingArea(colFace As List(Of List(Of CxFace))) As Double
        If colFace Is Nothing OrElse colFace.Count = 0 Then
            Return 0
        End If

        Dim totalArea As Double = 0
        If colFace IsNot Nothing AndAlso colFace.Count > 0 Then
            '多个面
            For Each faceArray In colFace
                For Each f In faceArray
                    totalArea += f.Area
                Next
            Next
        End If

        Return totalArea

    End Function

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation()
    End Sub


End Class
