''' <summary>
''' 发文稿管控资源
''' </summary>
Public Class TitleResource
    ''' <summary>
    ''' ID and title name are fixed here and exposed read-only, so ApplyTitleName is the only value
    ''' that can change after construction.
    ''' </summary>
    Sub New(ByVal id As Integer, ByVal titleName As String)
        _id = id
        _titleName = titleName
    End Sub
    ''' <summary>
    ''' Starts as an empty string, so ApplyTitleName returns "" rather than Nothing until it is
    ''' assigned.
    ''' </summary>
    Private _applyTitleName As String = ""
    Private _id As Integer
    Private _titleName As String = ""
    Public ReadOnly Property ID() As Integer
        Get
            Return _id
        End Get
    End Property
    Public Property ApplyTitleName() As String
        Get
            Return _applyTitleName
        End Get
        Set(ByVal value As String)
            _applyTitleName = value
        End Set
    End Property
    Public ReadOnly Property TitleName() As String
        Get
            Return _titleName
        End Get
    End Property
End Class
