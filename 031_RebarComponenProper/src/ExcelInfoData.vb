''' <summary>
''' Groups eight string values, each starting as an empty string rather than Nothing.
''' </summary>
Public Class ExcelInfoData
    Public Ks As String = ""

    Public LeftValue As String = ""

    Public CenterValue As String = ""

    Public RightValue As String = ""

    Public DownValue As String = ""

    Public SideValue As String = ""

    Public HooppjValue As String = ""

    Public LjjValue As String = ""
End Class
