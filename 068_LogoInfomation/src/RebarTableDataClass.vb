' Holds one row of rebar table data: a type string, an image tag, the Integer values RebarBmpw and
' RebarBmph, a per-bar length, and totals for count, length and weight. There is no constructor,
' so strings start as Nothing and numbers start at 0 until a caller sets them. No property checks
' or derives any value.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Public Class RebarTableDataClass
    Private _RebarType As String
    Private _RebarBmpw As Integer
    Private _RebarBmph As Integer

    Private _Rebarlength As Double
    ''' <summary>
    ''' _Index is a Double, but it is read and written only through the Integer Index property, so
    ''' it always holds a whole number.
    ''' </summary>
    Private _Index As Double


    ''' <summary>
    ''' The three totals are plain stored values. Nothing here sums them from Rebarlength or any
    ''' other property, so whoever fills the row must keep them consistent.
    ''' </summary>
    Private _Totalnumber As Integer
    Private _Totallength As Double
    Private _Totalweight As Double
    Private _imgTag As String
    Public Property Totalweight() As Double
        Get
            Return _Totalweight
        End Get
        Set(ByVal value As Double)
            _Totalweight = value
        End Set
    End Property
    Public Property ImgTag() As String
        Get
            Return _imgTag
        End Get
        Set(ByVal value As String)
            _imgTag = value
        End Set
    End Property
    Public Property Totallength() As Double
        Get
            Return _Totallength
        End Get
        Set(ByVal value As Double)
            _Totallength = value
        End Set
    End Property
    Public Property Totalnumber() As Integer
        Get
            Return _Totalnumber
        End Get
        Set(ByVal value As Integer)
            _Totalnumber = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only receives Integer values, so CInt in the getter returns exactly what was
    ''' stored. For example, setting 7 stores 7.0 and reads back 7.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return CInt(_Index)
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    Public Property RebarType() As String
        Get
            Return _RebarType
        End Get
        Set(ByVal value As String)
            _RebarType = value
        End Set
    End Property
    Public Property RebarBmpw() As Integer
        Get
            Return _RebarBmpw
        End Get
        Set(ByVal value As Integer)
            _RebarBmpw = value
        End Set
    End Property

    Public Property RebarBmph() As Integer
        Get
            Return _RebarBmph
        End Get
        Set(ByVal value As Integer)
            _RebarBmph = value
        End Set
    End Property
    Public Property Rebarlength() As Double
        Get
            Return _Rebarlength
        End Get
        Set(ByVal value As Double)
            _Rebarlength = value
        End Set
    End Property

End Class
