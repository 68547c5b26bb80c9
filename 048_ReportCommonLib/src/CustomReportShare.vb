''' <summary>
''' Helpers that the custom summary table (自定义汇总表: ZdyhzView) and 034's setting windows (FilterFrm, OrderFrm,
''' ParameterSettingFrm) share. Written from their callers (the module is not in the tree).
''' </summary>
Public Module CustomReportShare

    ''' <summary>
    ''' The characteristics (ReportCharacter, isCharacter) or count items (ReportCountItem) set for one element type:
    ''' the entries of dic under classname (the dictionaries are keyed by type name, as UserDefineReportSettingFrm
    ''' loads them) that belong to specName, all of them when specName is empty. The entries themselves are handed
    ''' out, in a new list, so a caller's sort leaves the dictionary's order as it is. calcMode names the calculation
    ''' the caller shows; the settings are the same for every mode.
    ''' </summary>
    Public Function GetDicCharacterAndCountItemByList(ByVal dic As Dictionary(Of String, ArrayList), ByVal classname As String,
                                                      ByVal calcMode As CalculationMode, ByVal isCharacter As Boolean,
                                                      Optional ByVal specName As String = "") As ArrayList
        Dim result As New ArrayList
        If dic Is Nothing OrElse classname Is Nothing OrElse Not dic.ContainsKey(classname) Then Return result
        For Each item In dic(classname)
            Dim itemSpec As String = If(isCharacter, CType(item, ReportCharacter).specName, CType(item, ReportCountItem).specName)
            If String.IsNullOrEmpty(specName) OrElse itemSpec = specName Then result.Add(item)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The installation project's database, which holds the installation results (ins_compute_*): the project
    ''' database that the report classes of this library read as g_db.
    ''' </summary>
    Public ReadOnly Property g_Azdb As SqlDB.DbClass
        Get
            Return g_db
        End Get
    End Property
End Module

''' <summary>
''' How the custom summary table totals its rows (ReportCharacter.totalMode; the window's three style buttons set 0, 1
''' and 2).
''' </summary>
Public Enum zdyhzTotalMode
    关闭合计选项 = 0
    单参数汇总 = 1
    多参数汇总 = 2
End Enum

''' <summary>
''' One calculation rule that the rule windows (034 SetGuiZeForm, AZSetGuiZeForm) list: its specialty, element type,
''' rule (count item) name and unit. Written from its callers.
''' </summary>
Public Class RuleModelData
    Public Property SpecName As String
    Public Property CPTType As String
    Public Property RuleName As String
    Public Property Unit As String
End Class
