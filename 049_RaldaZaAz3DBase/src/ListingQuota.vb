' Holds one flat listing-quota record tied to an element id, with its names, unit, type, formula,
' floor, system loop and calculation item. Every property has an initial value, so a new instance
' holds no Nothing fields.
Imports Newtonsoft.Json
Public Class ListingQuota
    Public Property ElemId As Integer = -1
    Public Property Qd_no As String = ""
    Public Property Qd_name As String = ""
    Public Property Qd_dw As String = ""
    Public Property Qd_type As String = ""
    ''' <summary>
    ''' OrderId starts at 1, not 0.
    ''' </summary>
    Public Property OrderId As Integer = 1
    Public Property Remark As String = ""
    Public Property Tz_nr As String = ""
    Public Property CptName As String = ""
    Public Property CptTypeName As String = ""
    Public Property Formula As String = ""
    Public Property Speciality As String = ""
    Public Property TypeName As String = ""
    Public Property FloorNumber As Integer = 0
    ''' <summary>
    ''' Multiple starts at 1, so an unset record counts once rather than zero times.
    ''' </summary>
    Public Property Multiple As Integer = 1
    Public Property SysteLoopName As String = ""
    Public Property SysteLoopId As Integer = 0
    Public Property PropertyId As Integer = 0
    Public Property CalcuItem As String = ""
    Public Property IsHandAdd As Boolean = False

End Class
