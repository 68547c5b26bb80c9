Public Class RebarInfoClass
#Region "变量和属性"
    ''' <summary>
    ''' 0面筋 1腰筋 2 箍筋
    ''' </summary>
    ''' <remarks></remarks>
    Public gs As Integer = 0
    Public RebarIdValue As String = ""
    Public isUp As Boolean = True
    ''' <summary>
    ''' Declared without a type, so this field is Object, not Integer.
    ''' </summary>
    Public typeIndex = 0
#End Region
End Class
