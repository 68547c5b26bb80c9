' Holds one row of the combined calculation table across specialties: floor range, component,
' calculation item, position, formula and result text, plus hand-added and IsQd flags. The core
' properties set no initial values, so their strings start as Nothing. The four trailing
' properties link the row to a Revit element and document and start as empty text or False.
Imports Newtonsoft.Json
''' <summary>
''' 定额综合计算表 所有工种-
''' </summary>
Public Class Proj_AllCalc_Result
    Public Property Id As Integer
    Public Property FloorFrom As Integer
    Public Property FloorTo As Integer
    Public Property SpecialtyName As String
    Public Property CptClass As String
    Public Property Fid As Integer
    Public Property CptName As String
    Public Property ProjectName As String
    Public Property CalcuItem As String
    Public Property Position As String
    ''' <summary>
    ''' Formula and Result are both kept as text rather than numbers.
    ''' </summary>
    Public Property Formula As String
    Public Property Result As String
    Public Property PropertyHashId As Integer
    Public Property OrderId As Integer
    Public Property IsHandAdd As Boolean
    Public Property Remark As String
    Public Property IsQd As Boolean

    ''' <summary>
    ''' Revit唯一标识
    ''' </summary>
    ''' <returns></returns>
    Public Property UniqueId As String = ""
    ''' <summary>
    ''' 个性化标识
    ''' </summary>
    ''' <returns></returns>
    Public Property IndividualName As String = ""
    ''' <summary>
    ''' RevitDoc名称--目前用于线缆分组
    ''' </summary>
    ''' <returns></returns>
    Public Property RevitDocName As String = ""
    ''' <summary>
    ''' 是否线路图因文件
    ''' </summary>
    ''' <returns></returns>
    Public Property IsRevitLineDoc As Boolean = False

End Class
