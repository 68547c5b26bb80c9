''' <summary>
''' Holds one row that pairs two items, each with a name, an id, a gjlx value and a gjid value, plus
''' a shared bg text and a number xh. The constructor takes everything except xh, which is assigned
''' afterwards; all other values are then read-only.
''' </summary>
Public Class CheckRebarClass
    Private _xh As String
    Private _bg As String
    Public id1 As String
    Private _name1 As String
    Private _gjlx1 As String
    Private _gjid1 As String
    Public id2 As String
    Private _name2 As String
    Private _gjlx2 As String
    Private _gjid2 As String

    ''' <summary>
    ''' For the second item the order is name2 before id2, the reverse of id1 before name1, so
    ''' callers must pass those two arguments swapped relative to the first item.
    ''' </summary>
    Public Sub New(bg As String, id1 As String, name1 As String, gjlx1 As String, gjid1 As String, name2 As String, id2 As String, gjlx2 As String, gjid2 As String)
        _bg = bg
        Me.id1 = id1
        _name1 = name1
        _gjlx1 = gjlx1
        _gjid1 = gjid1
        _name2 = name2
        Me.id2 = id2
        _gjlx2 = gjlx2
        _gjid2 = gjid2
    End Sub
    ''' <summary>
    ''' Kept as text in _xh and converted on each access, so setting 5 stores "5" and reading it
    ''' back returns 5.
    ''' </summary>
    Public Property xh As Integer
        Get
            Return CInt(_xh)
        End Get
        Set(value As Integer)
            _xh = CStr(value)
        End Set
    End Property
    Public ReadOnly Property bg As String
        Get
            Return _bg
        End Get
    End Property
    Public ReadOnly Property name1 As String
        Get
            ' Appends the id in parentheses, so name1 "Beam" with id1 "12" reads as "Beam(12)";
            ' name2 is built the same way.
            Return _name1 & "(" & id1 & ")"
        End Get
    End Property
    Public ReadOnly Property gjlx1 As String
        Get
            Return _gjlx1
        End Get
    End Property
    Public ReadOnly Property gjid1 As String
        Get
            Return _gjid1
        End Get
    End Property

    Public ReadOnly Property name2 As String
        Get
            Return _name2 & "(" & id2 & ")"
        End Get
    End Property
    Public ReadOnly Property gjlx2 As String
        Get
            Return _gjlx2
        End Get
    End Property
    Public ReadOnly Property gjid2 As String
        Get
            Return _gjid2
        End Get
    End Property

End Class
