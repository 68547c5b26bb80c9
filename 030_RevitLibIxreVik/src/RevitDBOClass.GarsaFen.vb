Imports Autodesk.Revit.DB

' The member of RevitDBOClass that 015 GarsaFen (TPClass, grouping ceilings by name) calls; the first commit lacks it.
Partial Public Class RevitDBOClass
    ''' <summary>
    ''' The host's built-in parameter behind a parameter name of the host's Chinese interface, given as
    ''' "&lt;class&gt;.&lt;name&gt;" or as the name alone ("天棚.名称": the name of a ceiling, which is its type's
    ''' name, ELEM_TYPE_PARAM); INVALID for a name it does not know.
    ''' </summary>
    Public Shared Function FromChineseToBuiltInParam(ByVal name As String) As BuiltInParameter
        If name Is Nothing Then Return BuiltInParameter.INVALID
        Dim paramName As String = name.Substring(name.LastIndexOf("."c) + 1)
        Select Case paramName
            Case "名称"
                Return BuiltInParameter.ELEM_TYPE_PARAM
            Case Else
                Return BuiltInParameter.INVALID
        End Select
    End Function
End Class
