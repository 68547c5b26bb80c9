''' <summary>
''' 单条现实模型数据
''' </summary>
Partial Public Class SingleRealityModel : Inherits ComponentsParts
    Private _formula As String = ""
    Private _quantity As Double = 0 '清单工程量
    ''' <summary>
    ''' Holds the reference passed to the constructor, not a copy. Later edits by the caller, or by
    ''' a Coppy clone that shares it, show through CtpName, CtpType and ProfessionalTypes.
    ''' </summary>
    Private ReadOnly _propertyDic As Dictionary(Of String, String)
    Private ReadOnly _isManuallyAdd As Boolean

    Public ReadOnly Property PropertyDic As Dictionary(Of String, String)
        Get
            Return _propertyDic
        End Get
    End Property

    Public ReadOnly Property IsManuallyAdd As Boolean
        Get
            Return _isManuallyAdd
        End Get
    End Property

    Friend ReadOnly Property CtpName As String
        Get
            ' Looks up the 构件名称 entry; a missing key gives an empty string instead of throwing.
            Dim dictKeyCName As String = "构件名称"
            Dim rst As String = String.Empty
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey(dictKeyCName) Then
                rst = _propertyDic(dictKeyCName)
            End If
            Return rst
        End Get
    End Property
    Public Property ProjectName As String = ""

    ''<summary>
    '' 构件类型直接读取属性中的构件类型
    ''</summary>
    Public ReadOnly Property CtpType As String
        Get
            Dim dictKey As String = "构件类型"

            Dim rst As String = String.Empty
            ' Same lookup as CtpName, keyed by 构件类型, with an empty string when the key is absent.
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey(dictKey) Then
                rst = _propertyDic(dictKey)
            End If

            Return rst
        End Get
    End Property

    Public ReadOnly Property ProfessionalTypes As String
        Get
            Dim dictKey As String = "专业类型"
            Dim rst As String = String.Empty
            ' Same lookup keyed by 专业类型; its result becomes SpecialtyName in both conversions.
            If _propertyDic.Count > 0 AndAlso _propertyDic.ContainsKey(dictKey) Then
                rst = _propertyDic(dictKey)
            End If
            Return rst
        End Get
    End Property

    ''' <summary>
    ''' 【实景模型】初始化构造
    ''' </summary>
    ''' <param name="graphicId">图形Id</param>
    ''' <param name="floorNum">楼层数</param>
    ''' <param name="systemId">附属系统Id</param>
    ''' <param name="propertyId">属性Id</param>
    ''' <param name="calcutItem">清单</param>
    ''' <param name="realityPropertyDic">实景模型属性字典</param>
    Public Sub New(ByVal graphicId As Integer, ByVal floorNum As SByte, ByVal systemId As Integer,
                   ByVal propertyId As Integer, ByVal calcutItem As CalcuItemEnum,
                   ByVal realityPropertyDic As Dictionary(Of String, String), Optional ByVal regionId As Long = 0)
        MyBase.New(graphicId, floorNum, systemId, propertyId, calcutItem, regionId)
        _propertyDic = realityPropertyDic

        ' ProjectName defaults to the calculation item's enum member name and can be overwritten
        ' afterwards, as Coppy does.
        ProjectName = calcutItem.ToString()
        ' This overload always marks the model as not manually added; use the other overload to
        ' set the flag.
        _isManuallyAdd = False
    End Sub
    Public Sub New(ByVal graphicId As Integer, ByVal floorNum As SByte, ByVal systemId As Integer,
                   ByVal propertyId As Integer, ByVal calcutItem As CalcuItemEnum,
                   ByVal realityPropertyDic As Dictionary(Of String, String), ByVal isManuallyAdd As Boolean, Optional ByVal regionId As Long = 0)
        MyBase.New(graphicId, floorNum, systemId, propertyId, calcutItem, regionId)
        _propertyDic = realityPropertyDic

        ProjectName = calcutItem.ToString()
        _isManuallyAdd = isManuallyAdd
    End Sub

    Public Function Coppy() As SingleRealityModel
        ' The clone shares this instance's property dictionary and gets regionId 0 instead of this
        ' model's region. Beyond the constructor arguments, only ProjectName and Formula are
        ' copied.
        Dim coppyModel As New SingleRealityModel(Me.GraphicId, Me.FloorNum, Me.SystemId, Me.PropertyId, Me.ComputeItemName, Me.PropertyDic, Me.IsManuallyAdd, 0)
        coppyModel.ProjectName = Me.ProjectName
        coppyModel.Formula = Me.Formula
        Return coppyModel
    End Function

    ''' <summary>
    ''' 转换为计算结果
    ''' </summary>
    ''' <returns></returns>
    Public Function ToProj_AllCalc_Result() As Proj_AllCalc_Result
        Dim rst As New Proj_AllCalc_Result

        rst.CalcuItem = Me.ComputeItemName.ToString()
        rst.CptClass = Me.CtpType
        rst.CptName = Me.CtpName
        rst.Fid = Me.GraphicId
        ' The model covers a single floor: FloorFrom and FloorTo both take FloorNum, so floor 3
        ' gives the range 3 to 3.
        rst.FloorFrom = Me.FloorNum
        rst.FloorTo = Me.FloorNum
        rst.Formula = Me.Formula '公式存到数据库中
        rst.IsHandAdd = Me.IsManuallyAdd
        ' CStr formats the Double Quantity using the current culture.
        rst.Result = CStr(Me.Quantity)
        rst.SpecialtyName = Me.ProfessionalTypes
        rst.PropertyHashId = PropertyId

        rst.ProjectName = Me.ProjectName

        Return rst
    End Function
    ''' <summary>
    ''' 转换为Excel输出的计算结果
    ''' </summary>
    ''' <returns></returns>
    Public Function ToExcelOuptElteNexResultModel() As ExcelOuptElteNexResultModel
        Dim rst As New ExcelOuptElteNexResultModel

        ' Fills the same fields as ToProj_AllCalc_Result from the same sources, including
        ' ProjectName, so the two mappings stay field-for-field identical.
        rst.CalcuItem = Me.ComputeItemName.ToString()
        rst.CptClass = Me.CtpType
        rst.CptName = Me.CtpName
        rst.Fid = Me.GraphicId
        rst.FloorFrom = Me.FloorNum
        rst.FloorTo = Me.FloorNum
        rst.Formula = Me.Formula
        rst.IsHandAdd = Me.IsManuallyAdd
        rst.Result = CStr(Me.Quantity)
        rst.SpecialtyName = Me.ProfessionalTypes
        rst.PropertyHashId = PropertyId

        rst.ProjectName = Me.ProjectName

        Return rst
    End Function
End Class
