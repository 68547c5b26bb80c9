' Builds calculation info for a single element from a BPObject: its solid supplies the box, a
' bottom-face area outline and a list of the highest horizontal faces, and the JSON base line is
' turned into line graphics. An optional LineOffset shifts a straight base line sideways before
' conversion, and a successful conversion marks the element as a line component. Host reads the
' first entry of Hosts, which starts empty and is not filled by InitHost. The TQD values keep
' their type defaults until InitTQD fills them through GetTQD.
Imports BIMBaseCS.Data
Imports CadLib
Imports CXSolidClass

Public Class SSCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo, ILineCptInfo, ITQDCptInfo, ISolidCptInfo
    Public Material As String
    Public Length As Double
    ''' <summary>
    ''' Created empty in the constructor; Host returns entry 0, or Nothing while the list is empty.
    ''' </summary>
    Public Hosts As List(Of BaseCptInfo)
    Public IsFamilyInstance As Boolean
    Public IsLineCpt As Boolean
    Public IsWallSweep As Boolean  '墙侧扫
    Public BottomFaces As List(Of List(Of CptFace))
    Public TopFaces As List(Of List(Of CptFace))
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Hosts = New List(Of BaseCptInfo)
        Dim solid As CXSolidClass.CxSolid = GetSolid(elem, "")


        ' Without a solid, _solid, Box and the area graphics stay unset. TopFaces also becomes
        ' Nothing, because GetOtherComponentTopFace returns Nothing for a missing solid.
        If Not solid Is Nothing Then
            Me._solid = New CptSolid(solid)
            Me.Box = solid.Box
            ' The bottom face outline becomes the area graphics; it stays unset if either the face
            ' or its conversion is Nothing.
            Dim face = CalcGeometry3D.GetSolidBottomFace(Me._solid, False)
            If Not face Is Nothing Then
                Dim faceGf As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(face.Face)
                If (Not faceGf Is Nothing) Then
                    Me._areaGraphics = faceGf.areaObj
                End If
            End If
        End If

        Me.IsWallSweep = False
        Me.IsFamilyInstance = True
        Me.BottomFaces = GetBottomFace(elem)
        ' TopFaces holds one inner list, containing the horizontal planar faces at the greatest
        ' height.
        Me.TopFaces = GetOtherComponentTopFace(solid)

        ' Any failure while parsing or converting the base line is swallowed, leaving
        ' _lineGraphics Nothing and IsLineCpt False.
        Try
            Dim baseLine = JsonHelper.JsonToT(Of BaseLine)(GetBPValueStr(elem, "BaseLine"))
            Dim offset = GetBPValueDbl(elem, "LineOffset")
            If Not baseLine Is Nothing AndAlso baseLine.Data.Count > 0 Then
                Dim cx = baseLine.Data(0).GetCurve

                If offset <> 0 Then
                    Dim b = 1
                    If offset < 0 Then
                        b = -1
                    Else
                        b = 1
                    End If
                    If TypeOf cx Is CxLine Then
                        Dim dir = CType(cx, CxLine).Direction
                        Dim newD = MeMatrix.MatrixRotationOnZ(dir, Math.PI * b / 2)
                        cx = cx.CreateTransformed(CxTransform.TranslateTranform(newD * Math.Abs(offset)))
                    Else
                    End If
                End If
                Me._lineGraphics = TransformCx2DAnd3D.CxCurveToGraphicsBlock(cx)
                Me.IsLineCpt = True
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host '宿主
        Get
            If Me.Hosts.Count > 0 Then
                Return Me.Hosts(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private _lineGraphics As GraphicsBlock
    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return Me._lineGraphics
        End Get
    End Property

    Private _tqd As Integer
    Private _ksdj As Integer
    Private _isMSX As Boolean
    Private _hntType As String
    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return Me._tqd
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return Me._ksdj
        End Get
    End Property

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return Me._isMSX
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return Me._hntType
        End Get
    End Property

    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return Me._solid
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost
        '单一构件不初始化宿主信息  9.9新需求
    End Sub

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

    ''' <summary>
    ''' GetTQD writes all four values through its ByRef arguments; before this call TQD and KSDJ
    ''' read 0, IsMsx False and hntType Nothing.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(Me._tqd, Me._ksdj, Me._isMSX, Me._hntType)
    End Sub
    ''' <summary>
    ''' Keeps planar faces whose normal Z is within 0.1 of +1 or -1, so both upward- and
    ''' downward-facing horizontal faces qualify, then narrows them to the highest ones. The result
    ''' wraps that list as its single entry. When no face qualifies, that entry is Nothing.
    ''' </summary>
    Private Function GetOtherComponentTopFace(solid As CxSolid) As List(Of List(Of CptFace))
        If solid Is Nothing Then
            Return Nothing
        Else
            Dim listFaces As New List(Of List(Of CptFace))
            Dim BottomFace As List(Of CptFace)
            Dim listPlanar As New List(Of CxFace)

            For Each f As CxFace In solid.Faces

                If TypeOf f Is CxPlanarFace Then

                    If Math.Abs(CType(f, CxPlanarFace).ComputeNormal(Nothing).Z - 1) < 0.1 OrElse
                    Math.Abs(CType(f, CxPlanarFace).ComputeNormal(Nothing).Z + 1) < 0.1 Then
                        listPlanar.Add(f)
                    End If
                End If
            Next
            BottomFace = GetTopestFaces(listPlanar)
            listFaces.Add(BottomFace)
            Return listFaces
        End If
    End Function
    ''' <summary>
    ''' Copies the face's LoopList into a new list of curves, so the face's own collection is not
    ''' handed out.
    ''' </summary>
    Private Function GetFaceEdgesToCurveArray(f As CxFace) As List(Of CxCurve)
        Dim res As New List(Of CxCurve)
        res.AddRange(f.LoopList)
        Return res
    End Function
    ''' <summary>
    ''' 获取最高平面
    ''' </summary>
    ''' <param name="colFace"></param>
    ''' <returns></returns>
    Private Function GetTopestFaces(colFace As List(Of CxFace)) As List(Of CptFace)
        ' A face's height is the mid-height of its first curve, which equals the face height for a
        ' horizontal face. The first pass finds the greatest height, and the second keeps every
        ' face within PRECISION of it. For example, faces at 0, 300 and 300 give both faces at
        ' 300.
        If colFace Is Nothing OrElse colFace.Count = 0 Then Return Nothing
        Dim f As CxFace = colFace(0)
        Dim loops As List(Of CxCurve) = GetFaceEdgesToCurveArray(f)
        Dim z = (loops(0).Starxyz.Z + loops(0).Endxyz.Z) / 2
        Dim otherloops As List(Of CxCurve) = Nothing
        For Each otherf In colFace
            otherloops = GetFaceEdgesToCurveArray(otherf)
            If otherloops Is Nothing Then
                Continue For
            End If
            If z < (otherloops(0).Starxyz.Z + otherloops(0).Endxyz.Z) / 2 Then  '最高平面
                f = otherf
                z = (otherloops(0).Starxyz.Z + otherloops(0).Endxyz.Z) / 2
            End If
        Next
        Dim resFaces As New List(Of CptFace)
        For Each otherf In colFace
            otherloops = GetFaceEdgesToCurveArray(otherf)
            If otherloops Is Nothing Then
                Continue For
            End If
            If Math.Abs(z - (otherloops(0).Starxyz.Z + otherloops(0).Endxyz.Z) / 2) < PRECISION Then
                resFaces.Add(New CptFace(otherf))
            End If
        Next

        Return resFaces
    End Function
End Class
