''' <summary>
''' 输出String的计算结果
''' </summary>
Public Class ExcelOuptElteNexResultModel
    <ColumnHelp("QdCode", "清单定额编码")>
    Public Property QdCode As String

    <ColumnHelp("QdDeName", "清单定额名称")>
    Public Property QdDeName As String
    <ColumnHelp("Dw", "单位")>
    Public Property Dw As String

    ''' <summary>
    ''' The field starts empty rather than Nothing, so IsQd stays False until QdType is assigned.
    ''' </summary>
    Private _qdType As String = String.Empty
    <ColumnHelp("QdType", "类型")>
    Public Property QdType As String
        Get
            Return _qdType
        End Get
        Set(value As String)
            _qdType = value
            ' IsQd is True only when the value equals "清单" exactly. Any other text, including
            ' Nothing, sets it to False. IsQd also has its own public setter, which can later make
            ' it disagree with QdType.
            Me.IsQd = If(_qdType = "清单", True, False)
        End Set
    End Property
    <ColumnHelp("CharacteristicContent", "特征内容")>
    Public Property CharacteristicContent As String
    ''' <summary>
    ''' The two extra arguments, "" and False, appear on the internal columns Id, PropertyHashId,
    ''' Remark and IsQd.
    ''' </summary>
    <ColumnHelp("ID", "ID", "", False)>
    Public Property Id As Integer
    <ColumnHelp("FloorFrom", "起始楼层")>
    Public Property FloorFrom As Integer
    <ColumnHelp("FloorTo", "终止楼层")>
    Public Property FloorTo As Integer
    <ColumnHelp("SpecialtyName", "专业类型")>
    Public Property SpecialtyName As String
    <ColumnHelp("CptClass", "构件类型")>
    Public Property CptClass As String
    <ColumnHelp("Fid", "构件ID")>
    Public Property Fid As Integer
    <ColumnHelp("CptName", "构件名称")>
    Public Property CptName As String
    <ColumnHelp("ProjectName", "项目名称")>
    Public Property ProjectName As String
    <ColumnHelp("CalcuItem", "计算项目")>
    Public Property CalcuItem As String
    <ColumnHelp("Position", "位置")>
    Public Property Position As String
    <ColumnHelp("Formula", "表达式")>
    Public Property Formula As String
    <ColumnHelp("Result", "计算结果")>
    Public Property Result As String
    <ColumnHelp("PropertyHashId", "属性ID", "", False)>
    Public Property PropertyHashId As Integer
    <ColumnHelp("OrderId", "计算结果序号")>
    Public Property OrderId As String
    <ColumnHelp("IsHandAdd", "是否手算")>
    Public Property IsHandAdd As Boolean
    <ColumnHelp("Remark", "备注", "", False)>
    Public Property Remark As String
    <ColumnHelp("IsQd", "是否清单", "", False)>
    Public Property IsQd As Boolean
    <ColumnHelp("Remarks", "标注")>
    Public Property Remarks As String

    ''' <summary>
    ''' These three columns start as "" instead of Nothing, so they read as empty text before they
    ''' are assigned.
    ''' </summary>
    <ColumnHelp("UniqueId", "GUID")>
    Public Property UniqueId As String = ""

    <ColumnHelp("IndividualName", "单体名称")>
    Public Property IndividualName As String = ""

    <ColumnHelp("RevitDocName", "工程名称")>
    Public Property RevitDocName As String = ""

    Public Sub New()
    End Sub

    ''' <summary>
    ''' 根据实体赋值
    ''' </summary>
    ''' <param name="pr"></param>
    Public Sub ToExcelOuptElteNexResultModel(pr As Proj_AllCalc_Result)

        ' Copies only the calculation fields from pr. QdCode, QdDeName, Dw, QdType,
        ' CharacteristicContent, Id, Remarks and IsQd keep whatever values they already had.
        Me.CalcuItem = pr.CalcuItem
        Me.CptClass = pr.CptClass
        Me.CptName = pr.CptName
        Me.Fid = pr.Fid
        Me.FloorFrom = pr.FloorFrom
        Me.FloorTo = pr.FloorTo
        Me.Formula = pr.Formula
        Me.IsHandAdd = pr.IsHandAdd
        Me.Result = pr.Result
        Me.Remark = pr.Remark
        Me.SpecialtyName = pr.SpecialtyName
        Me.PropertyHashId = pr.PropertyHashId
        Me.ProjectName = pr.ProjectName
        Me.OrderId = pr.OrderId
        Me.Position = pr.Position
        Me.UniqueId = pr.UniqueId
        Me.IndividualName = pr.IndividualName
        Me.RevitDocName = pr.RevitDocName
    End Sub

End Class
