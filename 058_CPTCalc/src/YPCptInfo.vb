' Builds the calculation record for a plate-like element from its solid. The constructor sets the
' bounding box, top and bottom heights and thickness Ply, then splits the faces. GetFace takes the
' bottom face as the plan outline and slope factor XS, and puts every face that is neither top nor
' bottom into SideFaces. The ITQDCptInfo properties keep their defaults until InitTQD runs.
Imports CadLib
Imports BimBaseLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports BIMBaseNet

Public Class YPCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo
#Region "接口实现"
    Public XS As Double
    Public Material As String
    Public Ply As Double
    Public BottomFaces2 As List(Of List(Of CptFace))
#End Region

    ''' <summary>
    ''' BottomFaces and SideFaces are declared further down, but VB runs field initializers right
    ''' after MyBase.New, so both lists already exist when GetFace runs.
    ''' </summary>
    Public Sub New(elem As BIMBaseCS.Data.BPObject, type As String)

        MyBase.New(elem, type)
        Dim sdl = Me.GetSolid(CType(elem, BIMBaseCS.Data.BPGraphicElement), "")
        If sdl IsNot Nothing Then
            _solid = New CptSolid(sdl)
            Me.Box = sdl.Box
            _upHeight = Me.Box.Max.Z
            _downHeight = Me.Box.Min.Z

            ' Ply is the box thickness, e.g. top 3.2 and bottom 3.0 give 0.2.
            Ply = _upHeight - _downHeight
        Else

            ' Without a solid only the top height is taken from the zd property. Ply and the faces
            ' stay unset, and GetFace returns at once.
            _upHeight = GetBPValueDbl(elem, BTKey.zd)
        End If
        GetFace()
        BottomFaces2 = GetBottomFace(elem)

    End Sub
#Region "求面和附加层面"

    Private Sub GetFace()
        If _solid Is Nothing Then Return
        Dim bottomF = CalcGeometry3D.GetSolidBottomFace(_solid, False)
        Dim topF = CalcGeometry3D.GetSolidTopFace(_solid, False)
        If bottomF IsNot Nothing Then
            Dim tmp = CalcTransform.TransformFaceToAreaGraphy(bottomF.Face)
            If tmp IsNot Nothing Then _areaGraphics = tmp.areaObj
            Dim no = bottomF.ComputeNormal()
            Dim ag = no.GetTowVectorAngle(CXSolidClass.CxXYZ.BasisZ)
            ' Folding angles above 90 makes a downward-facing normal measure like an upward one,
            ' e.g. 150 becomes 30. XS = 1/cos(angle), so 30° gives about 1.1547, and an angle
            ' result of -1 leaves XS at 1.
            If ag > 90 Then
                ag = 180 - ag
            End If
            If ag <> -1 Then
                XS = 1 / Math.Cos(ag * Math.PI / 180)
            Else
                XS = 1
            End If
            BottomFaces.Add(bottomF)
        End If

        ' Each solid face that matches neither a collected bottom face nor the top face counts as
        ' a side face.
        For Each f1 In _solid.Faces
            Dim flag1 = False
            For Each f0 In BottomFaces
                If f1.IsSameFace(f0) Then
                    flag1 = True
                    Exit For
                End If
            Next
            If flag1 Then
                Continue For
            End If
            If topF IsNot Nothing AndAlso f1.IsSameFace(topF) Then
                flag1 = True
            End If
            If flag1 Then
                Continue For
            End If
            SideFaces.Add(f1)
        Next

    End Sub

#End Region

#Region "实例化主信息"
    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property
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
#End Region


    Public BottomFaces As New List(Of CptFace)
    Public SideFaces As New List(Of CptFace)
    Public HoleSideFaces As New List(Of CptFace)
    Private _solid As CptSolid
    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub

End Class
