'交付帮助文档输出格式[地宝],后期如果需要用这种输出，请自行从原来的地方生成到此
Public Class ExcelOuptElteNexResultModel_GALROLIN
    ''' <summary>
    ''' 特征内容[自己的]
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("CharacteristicContent", "特征内容", "", True, True, "", "")>
    Public Property CharacteristicContent As String
    ''' <summary>
    ''' 清单&定额编码
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("QdCode", "清单定额编码", "", True, True, "", "")>
    Public Property QdCode As String
    ''' <summary>
    ''' 清单&定额名称
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("QdDeName", "清单定额名称", "", True, True, "", "")>
    Public Property QdDeName As String
    ''' <summary>
    ''' 单位
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Dw", "单位", "", True, True, "", "")>
    Public Property Dw As String
    ''' <summary>
    ''' 类型（清单或者定额）
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("QdType", "类型", "", True, True, "", "")>
    Public Property QdType As String    '20231006修改地宝输出表格
        Get
            Return _qdType
        End Get
        Set(value As String)
            _qdType = value
            ' IsQd follows QdType only when the text is exactly "清单". Any other text,
            ' including Nothing, sets it to False. Setting IsQd directly afterwards overrides
            ' this, so when both are filled, assign QdType first.
            Me.IsQd = (_qdType = "清单")
        End Set
    End Property
    ''' <summary>
    ''' 计算结果序号 固定从1开始递增排序 清单或定额分别排序
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("OrderId", "计算结果序号", "", True, True, "", "")>
    Public Property OrderId As String

    <ColumnHelp("ID", "ID", "", False, True, "", "")>
    Public Property Id As Integer
    ''' <summary>
    ''' 起始楼层
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("FloorFrom", "起始楼层", "", True, True, "", "")>
    Public Property FloorFrom As Integer
    ''' <summary>
    ''' 结束楼层
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("FloorTo", "终止楼层", "", True, True, "", "")>
    Public Property FloorTo As Integer

    ''' <summary>
    ''' 图纸名称
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("DraWingName", "图纸名称", "", True, True, "", "")>
    Public Property DraWingName As String

    ''' <summary>
    ''' 图纸编号  '20250219添加
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("DraWingNumber", "图纸编号", "", True, True, "", "")>
    Public Property DraWingNumber As String = "0"

    ''' <summary>
    ''' 专业类型
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("SpecialtyName", "专业类型", "", True, True, "", "")>
    Public Property SpecialtyName As String

    ''' <summary>
    ''' 构件类型
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("CptClass", "构件类型", "", True, True, "", "")>
    Public Property CptClass As String

    ''' <summary>
    ''' 构件ID
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Fid", "构件ID", "", True, True, "", "")>
    Public Property Fid As Integer

    ''' <summary>
    ''' 构件名称
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("CptName", "构件名称", "", True, True, "", "")>
    Public Property CptName As String

    ''' <summary>
    ''' 位置  ''20211107
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Position", "构件位置", "", True, True, "", "")>
    Public Property Position As String

    ''' <summary>
    ''' 计算项目
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("CalcuItem", "计算项目", "", False, True, "", "")>
    Public Property CalcuItem As String
    ''' <summary>
    ''' 表达式
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Formula", "表达式", "", True, True, "", "")> ''20210323增加属性帮助，20220702表达式需要从导出
    Public Property Formula As String
    ''' <summary>
    ''' 结果
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Result", "计算结果", "", True, True, "", "")> ''20210323增加属性帮助
    Public Property Result As String
    ''' <summary>
    ''' 所属房间Id
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("RoomID", "所属房间ID", "", True, True, "", "")> ''20210323增加属性帮助
    Public Property RoomID As String = "0"


    ''' <summary>
    ''' 轴网ID
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("AxisID", "轴网ID", "", True, True, "", "")>
    Public Property AxisID As String = "0"

    ''' <summary>
    ''' 标注
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Label", "标注", "", True, True, "", "")>
    Public Property Label As String = "0"


    ''' <summary>
    ''' 构件属性Id
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("PropertyHashId", "属性ID", "", False, True, "", "")>
    Public Property PropertyHashId As Integer

    ''' <summary>
    ''' 是否手算【现实模型添加->计算结果【默认值False】；计算结果->别的项目，默认值和计算结果一样,有参模型默认值为True】
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("IsHandAdd", "是否手算", "", False, True, "", "")>
    Public Property IsHandAdd As Boolean
    ''' <summary>
    ''' 备注
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("Remark", "备注", "", False, True, "", "")>
    Public Property Remark As String

    ''' <summary>
    ''' 是否清单
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("IsQd", "是否清单", "", False, True, "", "")>
    Public Property IsQd As Boolean

    ''' <summary>
    ''' 砼强度
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("TQD", "砼强度", "", True, True, "", "")>
    Public Property TQD As String = ""

    ''' <summary>
    ''' GUID
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("UniqueId", "GUID", "", True, True, "", "")>
    Public Property UniqueId As String = ""

    ''' <summary>
    ''' 单体名称
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("IndividualName", "单体名称", "", True, True, "", "")>
    Public Property IndividualName As String = ""

    ''' <summary>
    ''' 项目名称
    ''' </summary>
    ''' <returns></returns>
    <ColumnHelp("RevitDocName", "项目名称", "", True, True, "", "")>
    Public Property RevitDocName As String = ""
    ''' <summary>
    ''' This starts empty, so IsQd stays False until QdType is assigned.
    ''' </summary>
    Private _qdType As String = String.Empty
    ''' <summary>
    ''' Only the fields listed below are copied from the calculation result. QdCode, QdDeName,
    ''' Dw, QdType, CharacteristicContent, DraWingName, TQD and Id keep their current values.
    ''' DraWingNumber, RoomID, AxisID and Label stay "0" unless they are set elsewhere.
    ''' </summary>
    Public Sub ToExcelOuptElteNexResultModel(pr As Proj_AllCalc_Result)
        ''如下赋值 CalcuItem CptClass CptName Fid FloorFrom FloorTo Formula IsHandAdd Result Remark SpecialtyName PropertyHashId OrderId Position UniqueId IndividualName RevitDocName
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
        ' OrderId is held as text for the export, so the number is converted with CStr; for
        ' example, 12 becomes "12".
        Me.OrderId = CStr(pr.OrderId)
        Me.Position = pr.Position
        Me.UniqueId = pr.UniqueId
        Me.IndividualName = pr.IndividualName
        Me.RevitDocName = pr.RevitDocName
    End Sub
End Class
