''' <summary>定 义 Column</summary>
Public Class ColumnHelpAttribute : Inherits Attribute
    ''' <summary>正则表达式</summary>
    Private _RegexStr As String

    ''' <summary>正则表达式</summary>
    Public Property RegexStr As String
        Get
            ' Reads the value passed to the constructor as regexStr, which is an empty string when
            ' omitted.
            Return Me._RegexStr
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>是否显示</summary>
    Private _Visible As Boolean

    ''' <summary>是否显示</summary>
    Public Property Visible As Boolean
        Get
            ' Defaults to True through the constructor's visible argument.
            Return Me._Visible
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>是否可见</summary>
    Protected _Enabled As Boolean

    ''' <summary>是否可见</summary>
    Public Property Enabled As Boolean
        Get
            ' Defaults to True through the constructor's enabled argument.
            Return Me._Enabled
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>字段Name</summary>
    Protected _FieldName As String

    ''' <summary>字段Name</summary>
    Public Property FieldName As String
        Get
            ' Equals columnName unless a non-empty fieldName was given.
            Return Me._FieldName
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>字段标题</summary>
    Protected _Caption As String

    ''' <summary>字段标题</summary>
    Public Property Caption As String
        Get
            ' Equals columnName unless a non-empty caption was given.
            Return Me._Caption
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>字段名</summary>
    Protected _ColumnName As String

    ''' <summary>字段名</summary>
    Public Property ColumnName As String
        Get
            Return Me._ColumnName
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>列描述信息</summary>
    Protected _description As String

    '''<summary>列描述信息</summary>
    Public Property Description As String
        Get
            ' An empty string unless a description was passed.
            Return Me._description
        End Get
        Set(value As String)
        End Set

    End Property
#Region "构造函数"
    ''' <summary>构造函数</summary>
    ''' <param name="columnName">字段名</param>
    ''' <param name="caption">字段标题</param>
    ''' <param name="visible">是否显示</param>
    Public Sub New(columnName As String, Optional caption As String = "", Optional fieldName As String = "",
                   Optional visible As Boolean = True, Optional enabled As Boolean = True, Optional regexStr As String = "", Optional description As String = "")
        ' Caption and field name fall back to columnName when passed as Nothing or empty.
        ' New("Qty") therefore gives caption "Qty", field name "Qty", Visible and Enabled True,
        ' and an empty regex and description.
        Me._ColumnName = columnName
        Me._Caption = If(String.IsNullOrEmpty(caption), columnName, caption)
        Me._FieldName = If(String.IsNullOrEmpty(fieldName), columnName, fieldName)
        Me._RegexStr = regexStr
        Me._Visible = visible
        Me._Enabled = enabled
        Me._description = description
    End Sub
#End Region
End Class
