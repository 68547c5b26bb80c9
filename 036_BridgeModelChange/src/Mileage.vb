''' <summary>
''' Stores a mileage position as absolute metres A, plus a kilometre count Z and a remainder D,
''' which are derived only in the Double constructor. Z = Fix(a / 1000) truncates toward zero and D
''' = a Mod 1000 keeps the sign of a, so 12345.6 gives Z = 12, D = 345.6, and -1500 gives Z = -1, D
''' = -500. Setting A later leaves Z and D unchanged. Add and Subtract copy the instance, shift A
''' and rebuild through that constructor, so the original stays untouched and the result's Z and D
''' match its new A. The operators delegate to these, and every comparison reads A alone.
''' </summary>
Public Class Mileage

    ''' <summary>
    ''' 绝对里程：单位米
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property A As Double
    ''' <summary>
    ''' 里程余数：米
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property D As Double
    ''' <summary>
    ''' 里程顺序数：取整千米
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Z As Double

    Public Sub New(ByVal a As Double)
        Me.A = a
        Me.Z = Fix(a / 1000)
        Me.D = (a Mod 1000)
    End Sub

    Public Sub New(ByVal other As Mileage)
        Me.A = other.A
        Me.D = other.D
        Me.Z = other.Z
    End Sub

    Public Function Add(ByVal other As Mileage) As Mileage
        Dim y = New Mileage(Me)
        y.A += other.A
        Return New Mileage(y.A)
    End Function
    Public Function Add(ByVal d As Double) As Mileage
        Dim y = New Mileage(Me)
        y.A += d
        Return New Mileage(y.A)
    End Function

    Public Function Subtract(ByVal other As Mileage) As Mileage
        Dim y = New Mileage(Me)
        y.A -= other.A
        Return New Mileage(y.A)
    End Function
    Public Function Subtract(ByVal dd As Double) As Mileage
        Dim y = New Mileage(Me)
        y.A -= dd
        Return New Mileage(y.A)
    End Function
    Public Shared Operator +(ByVal m1 As Mileage, ByVal m2 As Double) As Mileage
        Return m1.Add(m2)
    End Operator
    Public Shared Operator -(ByVal m1 As Mileage, ByVal m2 As Double) As Mileage
        Return m1.Subtract(m2)
    End Operator

    Public Shared Operator +(ByVal m1 As Mileage, ByVal m2 As Mileage) As Mileage
        Return m1.Add(m2)
    End Operator
    Public Shared Operator -(ByVal m1 As Mileage, ByVal m2 As Mileage) As Mileage
        Return m1.Subtract(m2)
    End Operator


    Public Shared Operator >(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A > m2.A
    End Operator
    Public Shared Operator <(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A < m2.A
    End Operator
    Public Shared Operator =(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A = m2.A
    End Operator
    Public Shared Operator >=(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A >= m2.A
    End Operator
    Public Shared Operator <=(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A <= m2.A
    End Operator
    Public Shared Operator <>(ByVal m1 As Mileage, ByVal m2 As Mileage) As Boolean
        Return m1.A <> m2.A
    End Operator

End Class
