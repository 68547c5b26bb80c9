' Value structures with public fields hold floor ranges, component results, case types and report
' rows; having no constructors, their fields start at zero or Nothing, and assigning one copies
' all fields.
Imports System.Windows.Forms
Imports System.Data.SQLite

''' <summary>
''' No structure here checks that layerfrom is not greater than layerto.
''' </summary>
Public Structure floorFromTo
    Public layerfrom As Integer
    Public layerto As Integer

End Structure
Public Structure MCDtable
    Public id As Integer
    Public gj_name As String
    Public descript As String
    Public floorfrom As Integer
    Public floorto As Integer
    Public num As Integer
    Public result As Double
End Structure
''' <summary>
''' 工况类型
''' </summary>
Public Structure CptType
    Public countitem As String 'countitem
    Public cptclass As String
    Public type As String
End Structure
Public Structure FloorValue
    Public type As String
    Public layerfrom As Integer
    Public layerto As Integer
    Public value As String
End Structure
''' <summary>
''' 选筋或输出信息
''' </summary>
Public Structure ZsHzDs
    Public fj_id As Integer
    Public fj_name As String
    Public parent_no As String
    Public qd_no As String
    Public qd_na As String
    Public qd_dw As String
    Public pro As String
    ''' <summary>
    ''' Floors are Strings here, unlike the Integers in MCDtable, so comparing or sorting them is
    ''' textual unless they are converted first.
    ''' </summary>
    Public floorfrom As String
    Public floorto As String
    Public Gjname As String
    Public position As String
    Public result As Double
    Public formula As String
    Public qdde_orderid As Integer
    Public ps_orderid As Integer
    Public gj_id As Integer
    Public fid As Integer
    Public cpt_orderid As Integer
    Public count_id As Integer

End Structure
