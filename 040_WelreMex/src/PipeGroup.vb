''' <summary>
''' 管道直径分组 类
''' </summary>
''' <remarks></remarks>
Public Class PipeGroup
    ''' <summary>
    ''' 直径上限
    ''' </summary>
    Private _maxDiameter As String

    ''' <summary>
    ''' 直径下限
    ''' </summary>
    Private _minDiameter As String

    ''' <summary>
    ''' 数量下限: DN15(1~3)  --> 1
    ''' </summary>
    Private _minQuantity As Integer

    ''' <summary>
    ''' 数量上限
    ''' </summary>
    Private _maxQuantity As Integer

    ''' <summary>
    ''' 管道直径（如 "DN15"）
    ''' </summary>
    Public Property MinDiameter() As String
        Get
            Return _minDiameter
        End Get
        Set(value As String)
            ' IsValidDiameter accepts only a case-sensitive "DN" prefix followed by text that
            ' Integer.TryParse reads as a positive number. For example "DN15" is stored, while
            ' "dn15", "DN" and "DN0" throw and leave the previous value in place.
            If IsValidDiameter(value) Then
                _minDiameter = value
            Else
                Throw New ArgumentException("请检查输入的值.")
            End If
        End Set
    End Property

    Public Property MaxDiameter() As String
        Get
            Return _maxDiameter
        End Get
        Set(value As String)
            If IsValidDiameter(value) Then
                _maxDiameter = value
            Else
                Throw New ArgumentException("请检查输入的值.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property wraps a plain Integer field, so the getter never returns Nothing. A field that
    ''' has never been set reads as 0.
    ''' </summary>
    Public Property MinQuantity() As Integer?
        Get
            Return _minQuantity
        End Get
        Set(value As Integer?)
            ' Comparing Nothing with 0 gives Nothing, which If treats as False, so a Nothing value
            ' throws here just as 0 or a negative value does.
            If value > 0 Then
                _minQuantity = value
            Else
                Throw New ArgumentException("请检查输入的值.")
            End If
        End Set
    End Property

    Public Property MaxQuantity() As Integer?
        Get
            Return _maxQuantity
        End Get
        Set(value As Integer?)
            If value > 0 Then
                _maxQuantity = value
            Else
                Throw New ArgumentException("请检查输入的值.")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 构造函数初始化.
    ''' </summary>
    ''' <param name="minDiameter"></param>
    ''' <param name="maxDiameter"></param>
    ''' <param name="minQuantity"></param>
    ''' <param name="maxQuantity"></param>
    Public Sub New(ByVal minDiameter As String, ByVal maxDiameter As String, ByVal minQuantity As Integer?, ByVal maxQuantity As Integer?)
        ' The constructor assigns through the property setters so that the same validation runs.
        ' The first invalid argument throws, and later arguments are not checked.
        Me.MinDiameter = minDiameter
        Me.MaxDiameter = maxDiameter
        Me.MinQuantity = minQuantity
        Me.MaxQuantity = maxQuantity
    End Sub

    ''' <summary>
    ''' The parameterless constructor skips all validation, which leaves both diameters Nothing and
    ''' both quantities 0.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 返回直径范围与数量范围的字符串.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Equal bounds collapse to a single value. ("DN15","DN15",1,3) gives "DN15(1~3)", and
        ' ("DN20","DN25",3,3) gives "DN20~DN25(3)". These bracketed forms are the ones
        ' ExtractQuantityRange parses.
        If MinDiameter = MaxDiameter Then
            If MinQuantity = MaxQuantity Then
                Return String.Format("{0}({1})", MinDiameter, MinQuantity)
            Else
                Return String.Format("{0}({1}~{2})", MinDiameter, MinQuantity, MaxQuantity)
            End If
        Else
            If MinQuantity = MaxQuantity Then
                Return String.Format("{0}~{1}({2})", MinDiameter, MaxDiameter, MinQuantity)
            Else
                Return String.Format("{0}~{1}({2}~{3})", MinDiameter, MaxDiameter, MinQuantity, MaxQuantity)
            End If
        End If
    End Function


    ''' <summary>
    ''' 判断是否是有效的字符.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Private Function IsValidDiameter(ByVal value As String) As Boolean
        If value.StartsWith("DN") Then
            Dim numericPart As String = value.Substring(2)
            Dim number As Integer
            ' With default parsing, surrounding spaces and a leading sign are allowed, so "DN 15"
            ' passes. A number too large for Integer fails and is treated as invalid.
            If Integer.TryParse(numericPart, number) AndAlso number > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


End Class
