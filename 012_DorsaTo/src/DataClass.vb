' Holds one clear-height band in metres, a lower and an upper bound, together with the fill colour
' and fill style string tied to that band; values arrive through the four-argument constructor or
' through the properties.
Imports System.Drawing

Public Class DataClass

    ''' <summary>
    ''' 设置净高范围
    ''' </summary>
    Public Sub New(HeightMin As Double, HeightMax As Double, Fillcolor As Color, Fillstyle As String)
        ' Writes the backing fields directly, so the negative-value check in the height setters
        ' does not run for constructor arguments.
        _HeightMax = HeightMax
        _HeightMin = HeightMin
        _Fillcolor = Fillcolor
        _Fillstyle = Fillstyle
    End Sub

    ''' <summary>
    ''' Leaves both heights at 0, Fillcolor at the default Color (Color.Empty) and Fillstyle at
    ''' Nothing until the properties are set.
    ''' </summary>
    Public Sub New()

    End Sub

    Dim _HeightMin As Double

    ''' <summary>
    ''' 净高小值（米）
    ''' </summary>
    Public Property HeightMin As Double
        Get
            Return _HeightMin
        End Get
        Set(value As Double)
            ' Only negatives throw; zero passes, so 0 is stored while -0.5 raises the exception.
            If value < 0 Then
                Throw New Exception("净高值需大于0")
            End If
            _HeightMin = value
        End Set
    End Property

    Dim _HeightMax As Double

    ''' <summary>
    ''' 净高大值（米）
    ''' </summary>
    Public Property HeightMax As Double
        Get
            Return _HeightMax
        End Get
        Set(value As Double)
            ' Same rule as HeightMin: 0 is accepted, any negative value throws.
            If value < 0 Then
                Throw New Exception("净高值需大于0")
            End If
            _HeightMax = value
        End Set
    End Property


    Dim _Fillcolor As Color

    ''' <summary>
    ''' 背景颜色
    ''' </summary>
    Public Property Fillcolor As Color
        Get
            Return _Fillcolor
        End Get
        Set(value As Color)
            _Fillcolor = value
        End Set
    End Property

    Dim _Fillstyle As String

    ''' <summary>
    ''' 填充样式
    ''' </summary>
    Public Property Fillstyle As String
        Get
            Return _Fillstyle
        End Get
        Set(value As String)
            _Fillstyle = value
        End Set
    End Property

End Class
