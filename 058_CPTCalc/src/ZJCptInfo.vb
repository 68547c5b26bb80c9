' Builds a column-type record from an element's main solid and its list of sub-solids. The
' constructor takes the top and bottom elevations from the main solid's bounding box and sets len
' to their difference. It derives the plan outline from the main solid and passes it to CalcArea
' with the three cut fields. From a positive CutArea it derives radius. The TQD getters return
' their defaults until InitTQD runs.
Imports BIMBaseCS.Data
Imports CXSolidClass
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.CXSolidClass
Imports GraphicsMathLib.GraphicsTransformClass.TransformCx2DAnd3D
Imports GraphicsMathLib.GraphicsTransformClass

Public Class ZJCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo, ISolidCptInfo, ISolidsCptInfo
    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
        Dim solidT As CxSolid = GetSolid(elem, "")
        Dim solidsT As List(Of CxSolid) = GetSolids(elem, "")
        If Not solidT Is Nothing Then
            _solid = New CptSolid(solidT)
            Box = solidT.Box
        End If
        ' Nothing entries in the sub-solid list are skipped, so Solids holds only real solids.
        For Each subSolid As CxSolid In solidsT
            If Not subSolid Is Nothing Then
                Dim csolid As CptSolid = New CptSolid(subSolid)
                Me._Solids.Add(csolid)
            End If
        Next
        _upHeight = Box.Max.Z
        _downHeight = Box.Min.Z
        len = _upHeight - _downHeight
        _areaGraphics = GetComponentAreaGraphy(solidT)
        CalcArea(_areaGraphics, CutHeight, CutWidth, CutArea)
        If CutArea > 0 Then
            ' The value is 2·√(CutArea/3.14), which is the diameter of a circle with that area.
            ' For example, CutArea = 3.14 gives 2. When CutArea is not positive, radius stays 0.
            radius = Math.Sqrt(CutArea / 3.14) * 2
        End If
    End Sub

    Public CutArea As Double = 0
    Public CutHeight As Double = 0
    Public CutWidth As Double = 0
    Public len As Double
    Public radius As Double = 0
    Private _Solids As List(Of CptSolid) = New List(Of CptSolid)
    Public ZC As Double
    Public ZJC As Double

    Private _solid As CptSolid

    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property


    Private _hntType As String = String.Empty
    ''' <summary>
    ''' GetTQD fills all four backing fields at once; before that, the getters return -1, -1, False
    ''' and an empty string.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Private _isMsx As Boolean = False
    Private _ksdj As Integer = -1
    Private _tqd As Integer = -1
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public ReadOnly Property Solids As List(Of CptSolid) Implements ISolidsCptInfo.Solids
        Get
            Return _Solids
        End Get
    End Property

    Protected Overrides Sub InitFloorInfo()
        GetElementElevation()
    End Sub
End Class
