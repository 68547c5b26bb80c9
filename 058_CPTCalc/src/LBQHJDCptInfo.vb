' Describes a sub-component that also exposes line graphics, grade values and a solid, yet its
' constructor only hands the element to the base class. Every interface member reads a private
' field. Host, LineGraphics and Solid receive no value in this class, and the public
' AreaGraphicses and TopFace start as Nothing.
Imports BIMBaseCS.Data
Imports CadLib

Public Class LBQHJDCptInfo
    Inherits BaseCptInfo
    Implements ISubCptInfo
    Implements ILineCptInfo
    Implements ITQDCptInfo
    Implements ISolidCptInfo
    '面积表达式
    Public AreaGraphicses As List(Of GraphicsBlock)

    Public IsDirectShape As Boolean = False
    Public TopFace As CptFace

    Private _solid As CptSolid
    Private _hntType As String = String.Empty
    Private _host As BaseCptInfo
    Private _isMsx As Boolean = False
    Private _ksdj As Integer = -1
    Private _lineGraphics As GraphicsBlock
    Private _tqd As Integer = -1

    Public Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub


    Public ReadOnly Property hntType As String Implements ITQDCptInfo.hntType
        Get
            Return _hntType
        End Get
    End Property

    ''' <summary>
    ''' Until this runs, TQD and KSDJ return -1, IsMsx returns False and hntType returns an empty
    ''' string.
    ''' </summary>
    Public Sub InitTQD() Implements ITQDCptInfo.InitTQD
        GetTQD(_tqd, _ksdj, _isMsx, _hntType)
    End Sub

    Public ReadOnly Property Host As BaseCptInfo Implements ISubCptInfo.Host
        Get
            Return _host
        End Get
    End Property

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

    Public ReadOnly Property LineGraphics As GraphicsBlock Implements ILineCptInfo.LineGraphics
        Get
            Return _lineGraphics
        End Get
    End Property

    Public ReadOnly Property TQD As Integer Implements ITQDCptInfo.TQD
        Get
            Return _tqd
        End Get
    End Property

    Public ReadOnly Property Solid As CptSolid Implements ISolidCptInfo.Solid
        Get
            Return _solid
        End Get
    End Property

    Public Sub InitHost() Implements ISubCptInfo.InitHost
    End Sub

    Protected Overrides Sub InitFloorInfo()
        '得到楼层底部高程
        GetElementElevation()
    End Sub
End Class
