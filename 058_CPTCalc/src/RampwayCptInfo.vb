' Gathers a ramp's quantity data from its solid: box, top and bottom heights, thickness between
' the bottom and top faces, bottom-face area graphic and holes, a slope factor from the bottom
' face's tilt, and a width from a level edge. The concrete grade values stay -1 or empty until
' InitTQD is called.
Imports BIMBaseCS
Imports BIMBaseCS.Data
Imports CXSolidClass

''' <summary>
''' 坡道的信息
''' </summary>
Public Class RampwayCptInfo
    Inherits BaseCptInfo
    Implements ISolidCptInfo, ITQDCptInfo, ISolidsCptInfo

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        'solid
        Dim s = MyBase.GetSolid(elem, "")
        If s IsNot Nothing Then
            _solid = New CptSolid(s)
            Box = s.Box
            '厚度
            _upHeight = Me.Box.Max.Z
            _downHeight = Me.Box.Min.Z
            ' Ply is the distance between the bottom and top faces, so on a sloped ramp it
            ' excludes the rise.
            BottomFace = CalcGeometry3D.GetSolidBottomFace(_solid, True)
            Dim rampTop As CptFace = CalcGeometry3D.GetSolidTopFace(_solid, True)
            Dim l = CalcGeometry3D.CalcFaceToFaceDistance(BottomFace, rampTop)
            Ply = l
        End If

        ' BottomFace is set only when a solid was found; without one, Slope and Width keep their
        ' default of 0.
        If BottomFace IsNot Nothing Then
            '底面面积
            Dim r = CalcTransform.TransformFaceToAreaGraphy(BottomFace.Face)
            If r IsNot Nothing Then
                _areaGraphics = r.areaObj
                Me.HoleObjs = r.holeObjs
            End If

            '坡度
            Dim dir As CxXYZ = BottomFace.ComputeNormal()
            Dim angle As Double = -1 '底面和竖直方向的夹角
            angle = dir.GetTowVectorAngle(CxXYZ.BasisZ)
            ' Normals are folded into 0–90°, so a downward normal at 170° to Z counts as 10°. That
            ' gives Slope = 1/cos(10°) ≈ 1.015, and a flat bottom gives exactly 1.
            If angle > 90 Then
                angle = 180 - angle
            End If
            If Not angle = -1 Then
                Slope = 1 / Math.Cos(angle * Math.PI / 180)
            Else
                Slope = 1
            End If
        End If
        '找到底面板宽信息
        If BottomFace IsNot Nothing Then
            Width = GetWidth(BottomFace.Face)
        End If
        ' BottomFaces is filled even when no solid or bottom face was found.
        BottomFaces = GetBottomFace(elem)
    End Sub


    ''' <summary>
    ''' Returns the length of the first loop curve whose ends lie at the same Z within 0.0001, that
    ''' is, the first level edge. It returns 0 when every edge rises.
    ''' </summary>
    Private Function GetWidth(ByVal ramp As CxFace) As Double
        Dim w As Double = 0.0
        For Each cur In ramp.LoopList
            Dim sar As CxXYZ = Nothing
            Dim ear As CxXYZ = Nothing
            sar = cur.Starxyz
            ear = cur.Endxyz
            If Math.Abs(sar.Z - ear.Z) < 0.0001 Then
                w = cur.CalcDistance
                Exit For
            End If
        Next
        Return w
    End Function

    ''' <summary>
    ''' -1, False and empty mean the value has not been read yet; InitTQD fills these through
    ''' GetTQD's ByRef arguments.
    ''' </summary>
    Dim _tqd As Integer = -1
    Dim _ksdj As Integer = -1
    Dim _isMsx As Boolean = False
    Dim _hntType As String = String.Empty
    ''' <summary>
    ''' 砼强度等级
    ''' </summary>
    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    ''' <summary>
    ''' 抗渗等级
    ''' </summary>
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    ''' <summary>
    ''' 是否泵送商砼
    ''' </summary>
    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    ''' <summary>
    ''' 坡度--斜长/投影长
    ''' </summary>
    Public Slope As Double

    ''' <summary>
    ''' solid构建信息
    ''' </summary>
    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Private _solids As New List(Of CptSolid)
    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _solids
        End Get
    End Property

    '构建这个实体的时候，底面需要的所有板，这个可以用于计算变电站工程，这个地方是一个数组，数组0，是底板，1，是下面的梁，....
    Public BottomFaces As List(Of List(Of CptFace))

    ''' <summary>
    ''' 底面信息
    ''' </summary>
    Public BottomFace As CptFace


    ''' <summary>
    ''' 洞口
    ''' </summary>
    Public HoleObjs() As CadLib.GraphicsBlock

    ''' <summary>
    ''' 板材质
    ''' </summary>
    Public Material As String

    ''' <summary>
    ''' 厚度
    ''' </summary>
    Public Ply As Double

    ''' <summary>
    ''' 坡道宽度
    ''' </summary>
    Public Width As Double

    ''' <summary>
    ''' 坡道中轴线信息
    ''' </summary>
    Public ZX As String

    ''' <summary>
    ''' Floor data is taken from the element's elevation.
    ''' </summary>
    Protected Overrides Sub InitFloorInfo()
        Me.GetElementElevation()
    End Sub
End Class
