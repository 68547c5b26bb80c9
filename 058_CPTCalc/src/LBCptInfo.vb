' Stores face lists, summed areas and lengths for three kinds of surface, plus the ITQDCptInfo
' values, on top of a WallCptInfo. Code outside this class appends faces and fills the totals. The
' TQD values stay at their initial values until InitTQD has run GetTQD.
Imports CXSolidClass
Imports BIMBaseCS.Data
Imports GraphicsMathLib
Imports BIMBaseNet
Imports CadLib

Public Class LBCptInfo : Inherits WallCptInfo : Implements ITQDCptInfo
    ''' <summary>
    ''' The three face lists are created empty, so callers can append faces without checking for
    ''' Nothing.
    ''' </summary>
    Public TempleteFaces As New List(Of CptFace)
    Public TempleteArea As Double
    Public BrushFaces As New List(Of CptFace)
    Public BrushArea As Double
    Public PlasterFaces As New List(Of CptFace)
    Public PlasterArea As Double
    Public DTArea As Double
    Public Flag As Boolean = False

    Public PlasterLen As Double
    Public BrushLen As Double

    ''' <summary>
    ''' Defaults to True, so the calculation it controls is on unless a caller turns it off.
    ''' </summary>
    Public IsCalcMB As Boolean = True


    ''' <summary>
    ''' Start at -1, -1, False and empty; these act as the "not yet loaded" values until InitTQD
    ''' runs.
    ''' </summary>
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


    Sub New(elem As BPObject, type As String)
        MyBase.New(elem, type)
    End Sub
End Class
