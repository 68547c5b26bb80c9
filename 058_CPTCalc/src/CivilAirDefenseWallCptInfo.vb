' Holds data for a wall component with an opening: optional poles on each side, girders above and
' below, and the opening's width and height. The interfaces' solid, host and classification values
' are read-only properties over private fields, and these fields are only read here. Floor setup
' only reads the element's elevation, and host initialization does nothing.
Imports BIMBaseCS.Data
Imports BIMBaseCS.Geometries
Imports BIMBaseCS.Structure
Imports HostInfo
Imports BIMBasePoleInfo

Partial Public Class CivilAirDefenseWallCptInfo
    Inherits BaseCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo
    Implements ISubCptInfo

    ''' <summary>
    ''' All four neighbour references start as Nothing, so callers must check them before use.
    ''' </summary>
    Public leftPoleInfo As PoleInfo = Nothing
    Public rightPoleInfo As PoleInfo = Nothing
    Public topGirderInfo As GirderInfo = Nothing
    Public bottomGirderInfo As GirderInfo = Nothing
    Public HoleWidth As Double
    Public HoleHeight As Double

    Private _solid As CptSolid
    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Private _host As BaseCptInfo
    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return _host
        End Get
    End Property

    ''' <summary>
    ''' -1 is the starting value for both integer codes.
    ''' </summary>
    Private _tqd As Integer = -1
    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Private _ksdj As Integer = -1
    Public ReadOnly Property KSDJ As Integer Implements ITQDCptInfo.KSDJ
        Get
            Return _ksdj
        End Get
    End Property

    Private _isMsx As Boolean = False
    Public ReadOnly Property IsMsx As Boolean Implements ITQDCptInfo.IsMsx
        Get
            Return _isMsx
        End Get
    End Property

    Private _hntType As String = String.Empty
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
    End Sub

    Protected Overrides Sub InitFloorInfo()
        ' Replaces the base floor setup, so only the elevation is computed.
        GetElementElevation()
    End Sub

    ''' <summary>
    ''' Left empty, so Host keeps its starting value after this call.
    ''' </summary>
    Public Sub InitHost() Implements ISubCptInfo.InitHost
    End Sub

End Class
