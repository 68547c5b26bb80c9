' Types of the rebar engine that its files use and the tree lacks, written from their callers (028, and in 019, 027):
' the style of a bar, a formula with its value, a bar's bend adjustment and the parameters of a shaped bar.

''' <summary>钢筋样式: how the host lays the bar (Standard and StirrupTie as the host names them).</summary>
Public Enum CxRebarStyle
    Standard = 0
    StirrupTie = 1
    Stirrup = 2
    HorseShoe = 3
    Spiral = 4
    无形状筋 = 5
End Enum

''' <summary>Where a record came from: read from the database, or new and still to be added.</summary>
Public Enum EOperatorType
    DbDefault = 0
    Add = 1
End Enum

''' <summary>计算式结果: a length formula (in terms of d, the bar diameter, and the like) and its value.</summary>
Public Class JssResult
    Public Express As String
    Public Value As Double
    Public Sub New(ByVal express As String, ByVal value As Double)
        Me.Express = express
        Me.Value = value
    End Sub
End Class

''' <summary>弯曲调整值: the bend adjustment of a bar as a formula and its value.</summary>
Public Class BarBendingMultiplier
    Public jssResult As JssResult
End Class

''' <summary>参数存储: the named parameters of a shaped bar, each with the host's parameter code and its value.</summary>
Public Class CxParaStorage
    Public ReadOnly Names As New List(Of String)
    Public ReadOnly Codes As New List(Of Integer)
    Public ReadOnly Values As New List(Of Double)
    Public Sub AddParameter(ByVal name As String, ByVal code As Integer, ByVal value As Double)
        Names.Add(name)
        Codes.Add(code)
        Values.Add(value)
    End Sub
End Class

''' <summary>钢筋端部弯钩: the helper that DbGjInfo uses to read its point lists.</summary>
Public Class ReinEndHookClass
    ''' <summary>The numbers of a split list such as "3,7,12"; an empty entry reads as 0.</summary>
    Public Shared Function StringArrToInteger(ByVal arr As String()) As Integer()
        Dim result(arr.Length - 1) As Integer
        For i As Integer = 0 To arr.Length - 1
            result(i) = CInt(Val(arr(i)))
        Next
        Return result
    End Function
End Class
