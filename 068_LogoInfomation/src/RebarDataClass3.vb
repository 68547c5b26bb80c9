' Stores a record made of five Double values and two string lists, with no logic beyond storing
' and returning them. Callers read and write each value through its property. A new instance
' starts with both lists empty and not Nothing, and with every Double at 0.
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Public Class RebarDataClass3
    Private _GJBH As List(Of String)
    Private _NumberZ As Double
    Private _NumberQ As Double
    Private _NumberL As Double
    Private _NumberB As Double
    Private _NumberJ As Double

    Private _Host As List(Of String)
    ''' <summary>
    ''' Both lists are created here, so callers can add to GJBH and Host right away without first
    ''' checking for Nothing.
    ''' </summary>
    Public Sub New()
        _GJBH = New List(Of String)
        _Host = New List(Of String)
    End Sub
    Public Property NumberJ() As Double
        Get
            Return _NumberJ
        End Get
        Set(ByVal value As Double)
            _NumberJ = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored list itself, so items a caller adds or removes change this
    ''' object. The setter swaps in the caller's list, which may be Nothing.
    ''' </summary>
    Public Property GJBH() As List(Of String)
        Get
            Return _GJBH
        End Get
        Set(ByVal value As List(Of String))
            _GJBH = value
        End Set
    End Property

    Public Property Host() As List(Of String)
        Get
            Return _Host
        End Get
        Set(ByVal value As List(Of String))
            _Host = value
        End Set
    End Property



    Public Property NumberZ() As Double
        Get
            Return _NumberZ
        End Get
        Set(ByVal value As Double)
            _NumberZ = value
        End Set
    End Property
    Public Property NumberQ() As Double
        Get
            Return _NumberQ
        End Get
        Set(ByVal value As Double)
            _NumberQ = value
        End Set
    End Property

    ''' <summary>
    ''' NumbeL is the accessor for _NumberL, so code that reads or writes that value must use this
    ''' spelling.
    ''' </summary>
    Public Property NumbeL() As Double
        Get
            Return _NumberL
        End Get
        Set(ByVal value As Double)
            _NumberL = value
        End Set
    End Property


    Public Property NumberB() As Double
        Get
            Return _NumberB
        End Get
        Set(ByVal value As Double)
            _NumberB = value
        End Set
    End Property


End Class
