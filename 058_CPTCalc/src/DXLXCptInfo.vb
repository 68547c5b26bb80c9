''' <summary>
''' Wall-based record that adds two height values and the ITQDCptInfo values. The four TQD-related
''' fields start at -1, -1, False and an empty string, and the properties return those initial
''' values until InitTQD passes the fields to the inherited GetTQD. JGHight and CCDHeight start at 0
''' and are not set here.
''' </summary>
Public Class DXLXCptInfo : Inherits WallCptInfo : Implements ITQDCptInfo
    Public JGHight As Double = 0
    Public CCDHeight As Double = 0
    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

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
    Public Sub New(elem As BIMBaseCS.Data.BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
