' Holds the HVAC calculation parameters of one kind project, on top of those inherited from
' PlumbingKindProject: the air duct insulation thickness, plus air-conditioning pipe, duct hanger,
' paint, insulation, protective layer, valve deduction and duct thickness settings. Each of the
' latter is a private field where Nothing means "no local override", and its read-only property
' then returns the matching value from SingleProject.ProjectDocument.CalculateParameter instead.
' Fields are filled by the two CopyCalculateParameter overloads or by ReadCalcParamFromXml, and
' saved by WriteCalcParamToXml. Each of these overrides calls the base first, so the inherited
' parameters are handled before the HVAC ones.
Imports System.Xml
Imports NetExtension.XmlExtend
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzDataBase
Imports RaldaZa.AzBase3D.BaseData
Namespace AzData
''' <summary>
''' 暖通项目
''' </summary>
Public Class HvacKindProject
    Inherits PlumbingKindProject

#Region "ICalcParam"
#Region "属性"
    ''' <summary>
    ''' Defaults to 15.0, and ReadCalcParamFromXml falls back to the same 15.0 when the attribute is
    ''' missing or cannot be parsed.
    ''' </summary>
    Private _airDuctInsulateThickness As Double = 15.0
    ''' <summary>
    ''' 风管保温厚度
    ''' </summary>
    Public Property AirDuctInsulateThickness As Double
        Get
            Return _airDuctInsulateThickness
        End Get
        Set(value As Double)
            ' Rounding happens before the sign check, so a tiny negative input such as -0.00001
            ' rounds to zero and is accepted as 0 instead of throwing.
            value = Math.Round(value, 4)
            If value < 0 Then
                ' Throwing leaves the stored thickness unchanged.
                Throw New Exception("风管保温厚度值不能小于0！")
            Else
                _airDuctInsulateThickness = value
            End If
        End Set
    End Property
#End Region
#End Region

#Region "AirDuctCalcParam"
#Region "属性"
    ''' <summary>
    ''' 冷媒管径
    ''' </summary>
    Private _airConditionPipe As CalcParameter.AirConditionPipeModelA
    ''' <summary>
    ''' 冷媒管径
    ''' </summary>
    Public ReadOnly Property AirConditionPipe As CalcParameter.AirConditionPipeModelA
        Get
            ' A Nothing field means this kind project has no override, so the project-wide value
            ' is returned live. A later change to the project-wide parameter is therefore seen
            ' here until an override is copied or read in. The getters below follow the same rule.
            If _airConditionPipe Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirConditionPipe
            Else
                Return _airConditionPipe
            End If
        End Get
    End Property

    ''' <summary>
    ''' 风管支架
    ''' </summary>
    Private _airDuctHanger As IConvertParam
    ''' <summary>
    ''' 风管支架
    ''' 说明:换算格式:TheAirDuctHanger[Width:,Height:,Surface:,Hanger:]
    '''           TheHanger[Volume:,Surface:] ,一类构件
    ''' </summary>
    Public ReadOnly Property AirDuctHanger As IConvertParam
        Get
            ' The summary's conversion format describes how the hanger parameter is meant to be
            ' converted. This getter only chooses between the local override and the project-wide
            ' value.
            If _airDuctHanger Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctHanger
            Else
                Return _airDuctHanger
            End If
        End Get
    End Property
    ''' <summary>
    ''' 风管支架刷漆
    ''' </summary>
    Private _airDuctHangerPaint As IConvertParam
    ''' <summary>
    ''' 风管支架刷漆
    ''' </summary>
    Public ReadOnly Property AirDuctHangerPaint As IConvertParam
        Get
            If _airDuctHangerPaint Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctHangerPaint
            Else
                Return _airDuctHangerPaint
            End If
        End Get
    End Property
    ''' <summary>
    ''' 风管保温
    ''' </summary>
    Private _airDuctInsulate As IConvertParam
    ''' <summary>
    ''' 风管保温
    ''' </summary>
    Public ReadOnly Property AirDuctInsulate As IConvertParam
        Get
            If _airDuctInsulate Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctInsulate
            Else
                Return _airDuctInsulate
            End If
        End Get
    End Property
    ''' <summary>
    ''' 风管刷漆
    ''' </summary>
    Private _airDuctPaint As IConvertParam
    ''' <summary>
    ''' 风管刷漆
    ''' </summary>
    Public ReadOnly Property AirDuctPaint As IConvertParam
        Get
            If _airDuctPaint Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctPaint
            Else
                Return _airDuctPaint
            End If
        End Get
    End Property
    ''' <summary>
    ''' 风管保护层
    ''' </summary>
    Private _airDuctProtectiveLayer As IConvertParam
    ''' <summary>
    ''' 风管保护层
    ''' </summary>
    Public ReadOnly Property AirDuctProtectiveLayer As IConvertParam
        Get
            If _airDuctProtectiveLayer Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctProtectiveLayer
            Else
                Return _airDuctProtectiveLayer
            End If
        End Get
    End Property
    ''' <summary>
    ''' 风管阀门扣减
    ''' 说明:风管阀门在一类构件中计算,不能计算时,置放在此处
    ''' </summary>
    Private _airDuctValveDeduct As IConvertParam
    ''' <summary>
    ''' 风管阀门扣减
    ''' </summary>
    ''' <remarks>说明:风管阀门在一类构件中计算,不能计算时,置放在此处</remarks>
    Public ReadOnly Property AirDuctValveDeduct As IConvertParam
        Get
            If _airDuctValveDeduct Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctValveDeduct
            Else
                Return _airDuctValveDeduct
            End If
        End Get
    End Property

    ''' <summary>
    ''' 风管厚度
    ''' </summary>
    Private _airDuctThickness As CalcParameter.AirDuctThicknessModelA
    ''' <summary>
    ''' 风管厚度
    ''' </summary>
    Public ReadOnly Property AirDuctThickness As CalcParameter.AirDuctThicknessModelA
        Get
            If _airDuctThickness Is Nothing Then
                Return SingleProject.ProjectDocument.CalculateParameter.AirDuctThickness
            Else
                Return _airDuctThickness
            End If
        End Get
    End Property

#End Region
#End Region

#Region "复制"
    ''' <summary>
    ''' Copies from the project-wide parameter manager. Each value is cloned by CopyCalcParam, so
    ''' later edits on either side stay separate.
    ''' </summary>
    Public Overrides Sub CopyCalculateParameter(calcParamManager As CalculateParameter)
        MyBase.CopyCalculateParameter(calcParamManager)
        CopyCalcParam(calcParamManager.AirConditionPipe, calcParamManager.AirDuctHanger,
                      calcParamManager.AirDuctHangerPaint, calcParamManager.AirDuctInsulate, calcParamManager.AirDuctPaint,
                       calcParamManager.AirDuctProtectiveLayer, calcParamManager.AirDuctThickness, calcParamManager.AirDuctValveDeduct)
    End Sub
    Public Overrides Sub CopyCalculateParameter(kindProject As KindProjectBase)
        MyBase.CopyCalculateParameter(kindProject)
        ' DirectCast throws InvalidCastException when the source is not an HvacKindProject. The
        ' source's public properties are read, not its fields, so a source without overrides
        ' yields copies of the project-wide defaults. Those copies then become explicit overrides
        ' here.
        Dim hvacKindProject = DirectCast(kindProject, HvacKindProject)
        CopyCalcParam(hvacKindProject.AirConditionPipe, hvacKindProject.AirDuctHanger,
                      hvacKindProject.AirDuctHangerPaint, hvacKindProject.AirDuctInsulate, hvacKindProject.AirDuctPaint,
                       hvacKindProject.AirDuctProtectiveLayer, hvacKindProject.AirDuctThickness, hvacKindProject.AirDuctValveDeduct)
    End Sub

    ''' <summary>
    ''' A Nothing argument clears the override, so this project falls back to the project-wide
    ''' value. The two model-typed parameters are copied only when FormatType is "A"; any other
    ''' format also clears the field. Every IConvertParam is deep-cloned, so this project never
    ''' shares an instance with its source.
    ''' </summary>
    Private Sub CopyCalcParam(airConditionPipe As CalcParameter.AirConditionPipeModelA, airDuctHanger As IConvertParam,
                              airDuctHangerPaint As IConvertParam, airDuctInsulate As IConvertParam, airDuctPaint As IConvertParam,
                              airDuctProtectiveLayer As IConvertParam, airDuctThickness As CalcParameter.AirDuctThicknessModelA, airDuctValveDeduct As IConvertParam)
        Dim config As CalcParameter.AzProjConfigModel
        If airConditionPipe Is Nothing Then
            _airConditionPipe = Nothing
        ElseIf airConditionPipe.FormatType = "A" Then
            ' A fresh instance is created and filled by the source's CopyTo through a base-typed
            ' AzProjConfigModel variable. Afterwards _airConditionPipe holds an independent copy.
            _airConditionPipe = New CalcParameter.AirConditionPipeModelA()
            config = _airConditionPipe
            airConditionPipe.CopyTo(config)
        Else
            _airConditionPipe = Nothing
        End If
        If airDuctHanger Is Nothing Then
            _airDuctHanger = Nothing
        Else
            _airDuctHanger = DirectCast(airDuctHanger.DeepClone(), IConvertParam)
        End If
        If airDuctHangerPaint Is Nothing Then
            _airDuctHangerPaint = Nothing
        Else
            _airDuctHangerPaint = DirectCast(airDuctHangerPaint.DeepClone(), IConvertParam)
        End If
        If airDuctInsulate Is Nothing Then
            _airDuctInsulate = Nothing
        Else
            _airDuctInsulate = DirectCast(airDuctInsulate.DeepClone(), IConvertParam)
        End If
        If airDuctPaint Is Nothing Then
            _airDuctPaint = Nothing
        Else
            _airDuctPaint = DirectCast(airDuctPaint.DeepClone(), IConvertParam)
        End If
        If airDuctProtectiveLayer Is Nothing Then
            _airDuctProtectiveLayer = Nothing
        Else
            _airDuctProtectiveLayer = DirectCast(airDuctProtectiveLayer.DeepClone(), IConvertParam)
        End If
        If airDuctValveDeduct Is Nothing Then
            _airDuctValveDeduct = Nothing
        Else
            _airDuctValveDeduct = DirectCast(airDuctValveDeduct.DeepClone(), IConvertParam)
        End If
        If airDuctThickness Is Nothing Then
            _airDuctThickness = Nothing
        ElseIf airDuctThickness.FormatType = "A" Then
            _airDuctThickness = New CalcParameter.AirDuctThicknessModelA()
            config = _airDuctThickness
            airDuctThickness.CopyTo(config)
        Else
            _airDuctThickness = Nothing
        End If
    End Sub
#End Region

#Region "读写数据"
    ''' <summary>
    ''' 从Xml的节点读取计算参数
    ''' </summary>
    Friend Overrides Sub ReadCalcParamFromXml(nodeData As XmlElement, Optional paramItem As HashSet(Of CalculateParameterType) = Nothing)
        ' The paramItem filter is passed on, so the base class reads only the listed parameters
        ' on a partial read.
        MyBase.ReadCalcParamFromXml(nodeData, paramItem)

        ' This assigns the field directly, so the setter's rounding and non-negative check are not
        ' applied to the value read from XML. The thickness is read on every call, whatever
        ' paramItem contains.
        If Not Double.TryParse(nodeData.GetAttribute("AirDuctInsulateThickness"), _airDuctInsulateThickness) Then
            _airDuctInsulateThickness = 15.0
        End If
        ' With paramItem Nothing every HVAC parameter is read; otherwise only the listed ones, and
        ' the other fields keep their current values. When no Parameter element with that DataName
        ' exists, SelectSingleNode gives Nothing, and that is passed as is to the reader whose
        ' result replaces the field.
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.冷媒管径) Then
            Dim node13 = nodeData.SelectSingleNode("./Parameter[@DataName='冷媒管径']")
            _airConditionPipe = CalculateParameter.ReadAirPipeCaliber(node13)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管支架) Then
            Dim node14 = nodeData.SelectSingleNode("./Parameter[@DataName='风管支架']")
            _airDuctHanger = CalculateParameter.ReadAirDuctHanger(node14)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管支架刷漆) Then
            Dim node15 = nodeData.SelectSingleNode("./Parameter[@DataName='风管支架刷漆']")
            _airDuctHangerPaint = CalculateParameter.ReadAirDuctHangerPaint(node15)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管保温) Then
            Dim node16 = nodeData.SelectSingleNode("./Parameter[@DataName='风管保温']")
            _airDuctInsulate = CalculateParameter.ReadAirDuctInsualte(node16)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管刷漆) Then
            Dim node17 = nodeData.SelectSingleNode("./Parameter[@DataName='风管刷漆']")
            _airDuctPaint = CalculateParameter.ReadAirDuctPaint(node17)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管保护层) Then
            Dim node18 = nodeData.SelectSingleNode("./Parameter[@DataName='风管保护层']")
            _airDuctProtectiveLayer = CalculateParameter.ReadAirDuctProtectiveLayer(node18)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管阀门扣减) Then
            Dim node19 = nodeData.SelectSingleNode("./Parameter[@DataName='风管阀门扣减']")
            _airDuctValveDeduct = CalculateParameter.ReadAirDuctValvDeduct(node19)
        End If
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.风管厚度) Then
            Dim node20 = nodeData.SelectSingleNode("./Parameter[@DataName='风管厚度']")
            _airDuctThickness = CalculateParameter.ReadAirDuctThickness(node20)
        End If
    End Sub

    ''' <summary>
    ''' 实体属性写数据
    ''' </summary>
    Friend Overrides Function WriteCalcParamToXml(nodeParent As XmlElement) As XmlElement
        ' The base writes its own parameters and returns the config element, so the HVAC attribute
        ' and child nodes land in the same element. The thickness is written through the property,
        ' that is, the stored value, formatted by ToString with the current culture.
        Dim nodeConfig As XmlElement = MyBase.WriteCalcParamToXml(nodeParent)
        nodeConfig.SetAttribute("AirDuctInsulateThickness", Me.AirDuctInsulateThickness.ToString())

        ' Only local overrides are written, and a Nothing field produces no node. After a reload
        ' such a field stays Nothing and again falls back to the project-wide value.
        If _airConditionPipe IsNot Nothing Then
            _airConditionPipe.WriteXmlNode(nodeConfig)
        End If
        ' IConvertParam values are written as "Parameter" elements, the element name that
        ' ReadCalcParamFromXml selects with its ./Parameter[@DataName=...] paths.
        If _airDuctHanger IsNot Nothing Then
            _airDuctHanger.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctHangerPaint IsNot Nothing Then
            _airDuctHangerPaint.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctInsulate IsNot Nothing Then
            _airDuctInsulate.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctPaint IsNot Nothing Then
            _airDuctPaint.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctProtectiveLayer IsNot Nothing Then
            _airDuctProtectiveLayer.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctValveDeduct IsNot Nothing Then
            _airDuctValveDeduct.WriteXmlNode(nodeConfig, "Parameter")
        End If
        If _airDuctThickness IsNot Nothing Then
            _airDuctThickness.WriteXmlNode(nodeConfig)
        End If
        Return nodeConfig
    End Function
#End Region

#Region "构造函数"
    ''' <summary>
    ''' 暖通项目数据构造函数
    ''' </summary>
    ''' <param name="singleProjData">单位工程数据</param>
    ''' <param name="kindProjId">分项工程ID</param>
    <CLSCompliant(False)> Protected Friend Sub New(singleProjData As SingleProject, kindProjId As Byte)
        ' The speciality category is fixed to 通风空调 for every HvacKindProject, so callers only
        ' supply the owning project and the kind project id.
        MyBase.New(singleProjData, kindProjId, AzSpecialityCategory.通风空调)
    End Sub
    ''' <summary>
    ''' 暖通项目数据构造函数
    ''' </summary>
    ''' <param name="singleProjData">单位工程数据</param>
    ''' <param name="kindProjId">分项工程ID</param>
    <CLSCompliant(False)> Protected Sub New(singleProjData As SingleProject, kindProjId As Byte, systemManager As AzSystemManager)
        ' Same as the constructor above, but also passes an AzSystemManager on to the base.
        MyBase.New(singleProjData, kindProjId, AzSpecialityCategory.通风空调, systemManager)
    End Sub
#End Region

End Class
End Namespace
