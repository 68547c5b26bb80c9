' Exposes four read-only values through ITQDCptInfo for an element that is otherwise handled by
' OtherCptInfo. The values come from GetTQD. Callers need to run InitTQD before reading the
' properties.
Imports BIMBaseCS.Data

''' <summary>
''' Adds TQD data to OtherCptInfo. Until InitTQD runs, TQD and KSDJ read −1, IsMsx reads False
''' and hntType is empty.
''' </summary>
Public Class TYTGCptInfo
    Inherits OtherCptInfo
    Implements ITQDCptInfo
    Public Sub New(ByVal elem As BPObject, ByVal type As String)
        MyBase.New(elem, type)
        Me._tqd = -1
        Me._ksdj = -1
        Me._isMsx = False
        Me._hntType = String.Empty

    End Sub
    ''' <summary>
    ''' In this class, these fields are written only by the constructor and by the GetTQD call in
    ''' InitTQD, because the properties have no setters.
    ''' </summary>
    Private _tqd As Integer
    Private _ksdj As Integer
    Private _isMsx As Boolean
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
            Return Me._isMsx
        End Get
    End Property
    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return Me._hntType
        End Get
    End Property


    ''' <summary>
    ''' Nothing guards against repeat calls, so every call runs GetTQD again on the current field
    ''' values.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(Me._tqd, Me._ksdj, Me._isMsx, Me._hntType)
    End Sub

End Class
