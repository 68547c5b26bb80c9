' Holds one calculated component entry: a name, a formula string, a set count and a numeric
' result, tagged with floor, speciality and type, plus two lists of CalcuRulesFormula items. Most
' properties carry ColumnHelp attributes, while Id, HashID, ElemId, OrderID, IsHandAdd and the two
' lists carry none.
Namespace Model
Public Class Cpt_CalcSingle
    Public Property Id As Integer = 0
    <ColumnHelp("ParentId", "父级Id", "", False, True, "", "")>
    Public Property ParentId As Integer = 0
    <ColumnHelp("CptName", "名称", "", True, True, "", "")>
    Public Property CptName As String = ""
    ''' <summary>
    ''' The pattern matches any run of + - * / operators, parentheses, signed decimal numbers, and
    ''' 【…】 tokens that must be followed by a number. The token may hold CJK letters or ASCII
    ''' letters and digits, or nothing. The whole group is starred, so an empty formula also
    ''' matches.
    ''' </summary>
    <ColumnHelp("Formula", "计算式", "", True, True, "(((\-|\+|\*|\/)|\(|【([\u4e00-\u9fa5]{0,}|[A-Za-z0-9]{0,})】(-?\d+)(\.\d+)?)|\)|(-?\d+)(\.\d+)?)*", "")>
    Public Property Formula As String = ""
    <ColumnHelp("Multiple", "套数", "", False, True, "", "")>
    Public Property Multiple As Integer = 0
    <ColumnHelp("CalcResult", "计算结果", "", True, False, "", "")>
    Public Property CalcResult As Double = 0.0
    <ColumnHelp("FloorNumber", "楼层编号", "", False, True, "", "")>
    Public Property FloorNumber As Integer = 0
    <ColumnHelp("IsCanle", "取消汇总", "", True, True, "", "")>
    Public Property IsCanle As Boolean = False
    <ColumnHelp("Speciality", "专业", "", False, True, "", "")>
    Public Property Speciality As String = ""
    <ColumnHelp("TypeName", "构件类型", "", False, True, "", "")>
    Public Property TypeName As String = ""
    Public Property HashID As Integer = 0
    ''' <summary>
    ''' The model element (graphic) id the entry belongs to: ProjectDocument3D.RemoveCptCalcSingle removes the
    ''' entries of deleted elements by it. The first commit lacks the property; nothing in the tree sets it, so
    ''' entries keep 0.
    ''' </summary>
    Public Property ElemId As Integer = 0
    Public Property OrderID As Integer = 0
    ''' <summary>
    ''' IsHandAdd is a plain get/set over this field with no side effects, so it starts False.
    ''' </summary>
    Dim _isHandAdd As Boolean = False
    Public Property IsHandAdd As Boolean
        Get
            Return _isHandAdd
        End Get
        Set(value As Boolean)
            _isHandAdd = value
        End Set
    End Property
    ''' <summary>
    ''' Each instance gets its own empty list, so callers can add items without a null check unless
    ''' the property is reassigned.
    ''' </summary>
    Public Property QdRulesFormulaList As New List(Of CalcuRulesFormula)
    Public Property DeRulesFormulaList As New List(Of CalcuRulesFormula)
End Class
End Namespace
