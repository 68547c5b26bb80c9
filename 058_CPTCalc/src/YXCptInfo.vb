''' <summary>
''' Wraps an element through OtherCptInfo and adds the ITQDCptInfo values. TQD and KSDJ read -1,
''' IsMsx reads False and hntType reads empty until InitTQD passes the backing fields to GetTQD, so
''' InitTQD must run before these properties are read.
''' </summary>
Public Class YXCptInfo
    Inherits OtherCptInfo
    Implements ITQDCptInfo

    Private _tqd As Integer = -1
    Private _ksdj As Integer = -1
    Private _isMsx As Boolean = False
    Private _hntType As String = String.Empty

    Public Sub New(elem As BIMBaseCS.Data.BPObject, type As String)
        MyBase.New(elem, type)
    End Sub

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

End Class
