' Holds two text settings and a row ID; assigning ldzlxbzjhldjl validates the text, then writes it
' to that row through the shared g_db connection.
Imports RegexLib.RegexClass
Imports SqlDbOperating.SqlPublicModule

Public Class GirderAbdominalBoardSetClass
    Private _xzjps As String
    Private _ldzlxbzjhldjl As String
    Public id As String = ""
    ''' <summary>
    ''' Sets the fields directly, so these values skip the pattern check and trigger no database
    ''' update.
    ''' </summary>
    Public Sub New(ByVal xzjps As String, ByVal ldzlxbzjhldjl As String, ByVal id As String, ByVal typename As String)
        _xzjps = xzjps
        _ldzlxbzjhldjl = ldzlxbzjhldjl
        Me.id = id
    End Sub
    Public ReadOnly Property xzjps As String
        Get
            Return _xzjps
        End Get

    End Property
    ''' <summary>
    ''' 连续梁的中间支架位于腹板下的梁底间距
    ''' </summary>
    Public Property ldzlxbzjhldjl As String
        Get
            Return _ldzlxbzjhldjl
        End Get
        Set(value As String)
            ' Accepts only whole strings such as 120, 100+50, ## or p/3; anything else, e.g. 12a,
            ' keeps the old value.
            If CheckValue("^\d+$|^\d+[\+]\d+$|^[\#][\#]$|^[\#][\#]$|^[p]\/\d+$", value) Then
                _ldzlxbzjhldjl = value
                Dim al_SqlStr_Add_ As String
                al_SqlStr_Add_ = "UPDATE  TG梁腹板配筋设置 SET  连续梁的中间支架位于腹板下的梁底间距=@连续梁的中间支架位于腹板下的梁底间距 WHERE ID=@ID"
                ' Cleared first so parameters from earlier calls are not carried over.
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(al_SqlStr_Add_, True, "", CommandType.Text)
            Else
                MsgBox("只能输入整数或者#或者#+数量", MsgBoxStyle.OkOnly, "提示")
            End If
        End Set
    End Property

End Class
