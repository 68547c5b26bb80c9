''' <summary>
''' Plain data holders for a quantity computation rule, a bill or quota item that extends it, and a
''' pipe-fitting record. The constructors set marker defaults so callers can tell unset fields
''' apart: -1 for rule ids, Revit id and floors, empty strings for text, and zero for numbers.
''' QdOrDeItem inherits every rule field and calls the base constructor first, so those defaults are
''' in place before its own fields are set.
''' </summary>
Public Class ComputationRuleModel
    Public Sub New()
        RevitID = -1
        CalcRuleID = -1
        CalcRuleName = ""
        CalcRuleDw = ""
        IsQD = False
        IsSelect = False
        CalcRuleFormula = ""
        CalcRuleResult = 0
        FloorFrom = -1
        FloorTo = -1 'FloorTo=FloorFrom就意味着只有一层的数据
        CPTClassName = ""
        MatrixingCondition = ""
        PropertyStr = ""
        CPTName = ""
        ProfessionalTypes = ""
        SystemType = ""
        LoopNumber = ""

    End Sub
    '=============================================================================================
    Public Property RevitID As Integer '=-1时表示还没有同步到link监控中
    Public Property CalcRuleID As Integer '计算规则ID
    Public Property CalcRuleName As String '计算规则名称
    Public Property CalcRuleDw As String '计算规则单位
    Public Property IsQD As Boolean '是否清单项，默认为false
    Public Property IsSelect As Boolean '是否启用当前规则
    Public Property CalcRuleFormula As String '计算规则公式
    Public Property CalcRuleResult As Double '计算规则结果
    Public Property FloorFrom As Integer '楼层从-1表示空
    Public Property FloorTo As Integer '楼层到--1表示空
    Public Property CPTClassName As String '类名
    Public Property MatrixingCondition As String '赋值条件
    Public Property PropertyStr As String '添加的属性
    Public Property CPTName As String '构件名称
    Public Property ProfessionalTypes As String '定额专业
    Public Property SystemType As String '系统类别
    Public Property LoopNumber As String '所属回路
End Class
'清单项始终为数量，单位自定
Public Class QdOrDeItem
    Inherits ComputationRuleModel
    Public Sub New()
        ' Runs the base defaults first, so an item starts as an unset, disabled, non-bill rule
        ' with its own fields then blanked.
        MyBase.New()
        ' The item id starts at 0, unlike the inherited rule ids, which start at -1.
        QdOrDeID = 0
        QdOrDeNo = ""
        QdOrDeName = ""
        QdOrDeDw = ""
        QdOrDeProperty = ""
    End Sub
    Public Property QdOrDeID As Integer '清单编号ID
    Public Property QdOrDeNo As String
    Public Property QdOrDeName As String
    Public Property QdOrDeDw As String '清单项的单位,清单项的数量总是计算规则所在层的个数，定额则总是以增加计算规则所在楼层对应的层高。
    Public Property QdOrDeProperty As String '清单的扩展属性。空值不显示。有多个的话，用分号隔开

End Class
Public Class PipeFittingTypeModel
    Public Sub New()
        ElementId = 0
        ' The category uses -1 as its unset marker, while the element id defaults to 0.
        BuiltInCategory = -1
        YCXLength = 0
    End Sub
    Public Property ElementId As Integer 'ElementId.IntergerValue
    Public Property BuiltInCategory As Integer 'ElementId.IntegerVaue
    Public Property YCXLength As Double '隐蔽线长度，默认为0
End Class
