' Defines the rows that describe what a calculation project outputs: a specialty, component class,
' code, name, unit, calculation item, rule text and sort order. CopyModel duplicates these rows,
' and ToProj_CalculationProjectOutput flattens them into Proj_CalculationProjectOutput.
' Project3DInfo holds the project header settings with their defaults, and LoadData copies them
' from another instance, with optional tags that override the bill and quota names. CommonBaseInfo
' maps a calculation item to its unit string, and maps a component type name to the calculation
' items it produces.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Models.Base
Imports Newtonsoft.Json

''' <summary>
''' Properties marked Browsable(False) are hidden from a property grid. DisplayName supplies the
''' caption the grid shows for the others.
''' </summary>
<Serializable>
Public Class CalculationProjectOutputModel

    <Browsable(False), DisplayName("专业"), Description("")>
    <[ReadOnly](True)>
    Public Property SpecialtyData As SpecialtyItem

    <Browsable(False), DisplayName("构件分类"), Description("")>
    Public Property CptName As String

    ''' <summary>
    ''' The field is public and is the only way to change ProjectCode after construction. Newtonsoft
    ''' also serializes it, so a deserialized object gets its code back even though the property has
    ''' no setter.
    ''' </summary>
    Public _ProjectCode As String = String.Empty
    <DisplayName("编码"), Description("")>
    Public ReadOnly Property ProjectCode As String
        Get
            Return _ProjectCode
        End Get
    End Property
    <DisplayName("项目名称"), Description("")>
    Public Property ProjectName As String
    <DisplayName("单位"), Description("")>
    Public Property Dw As String = ""
    <DisplayName("计算项目"), Description("")>
    Public Property CalcuItem As String = ""
    <DisplayName("计算规则"), Description("")>
    Public Property Description As String = ""
    <Browsable(False), DisplayName("附加尺寸"), Description("")>
    Public Property Fjcc As String = ""
    <Browsable(False), DisplayName("排序"), Description("")>
    Public Property OrderId As Integer = 1

    ''' <summary>
    ''' Newtonsoft calls this empty constructor, then fills the values through property setters and
    ''' the public _ProjectCode field.
    ''' </summary>
    <JsonConstructor>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the read-only code. CopyModel uses it and then copies every other value itself.
    ''' </summary>
    Public Sub New(code As String)
        _ProjectCode = code
    End Sub

    ''' <summary>
    ''' SpecialtyData comes from the enum: Name is the member's name and OrderId is its numeric
    ''' value. A member with value 2 gives OrderId 2, so specialties order by their enum values.
    ''' </summary>
    Public Sub New(special As AzSpecialityType, cptName As String, code As String, name As String)
        SpecialtyData = New SpecialtyItem
        SpecialtyData.Name = special.ToString()
        SpecialtyData.OrderId = CInt(special)
        Me.CptName = cptName
        _ProjectCode = code
        ProjectName = name
    End Sub

    Public Sub New(special As AzSpecialityType, cptName As String, code As String, name As String, Unit As String)
        SpecialtyData = New SpecialtyItem
        SpecialtyData.Name = special.ToString()
        SpecialtyData.OrderId = CInt(special)
        Me.CptName = cptName
        _ProjectCode = code
        ProjectName = name
        Dw = Unit
    End Sub

    ''' <summary>
    ''' orderId defaults to 1, matching the OrderId property initializer.
    ''' </summary>
    Public Sub New(special As AzSpecialityType, cptName As String, code As String, name As String, dw As String, calcu As String, descript As String, fjcc As String, Optional orderId As Integer = 1)
        SpecialtyData = New SpecialtyItem
        SpecialtyData.Name = special.ToString()
        SpecialtyData.OrderId = CInt(special)
        Me.CptName = cptName
        _ProjectCode = code
        ProjectName = name
        Me.Dw = dw
        CalcuItem = calcu
        Description = descript
        Me.Fjcc = fjcc
        Me.OrderId = orderId
    End Sub

    ''' <summary>
    ''' SpecialtyData gets a fresh SpecialtyItem so that editing the copy's specialty leaves the
    ''' original untouched. A Nothing specialty stays Nothing in the copy.
    ''' </summary>
    Public Function CopyModel() As CalculationProjectOutputModel
        Dim m As New CalculationProjectOutputModel(ProjectCode)
        If SpecialtyData IsNot Nothing Then
            m.SpecialtyData = New SpecialtyItem
            m.SpecialtyData.Name = SpecialtyData.Name
            m.SpecialtyData.OrderId = SpecialtyData.OrderId
        End If
        m.CptName = CptName
        m.CalcuItem = CalcuItem
        m.ProjectName = ProjectName
        m.Dw = Dw
        m.Description = Description
        m.Fjcc = Fjcc
        m.OrderId = OrderId
        Return m
    End Function

    ''' <summary>
    ''' CptName becomes CptClass and Fjcc becomes fjcc. SpecialtyData must be set first, because its
    ''' Name is read without a check.
    ''' </summary>
    Public Function ToProj_CalculationProjectOutput() As Proj_CalculationProjectOutput
        Dim m As New Proj_CalculationProjectOutput()
        m.CalcuItem = CalcuItem
        m.CptClass = CptName
        m.Description = Description
        m.Dw = Dw
        m.fjcc = Fjcc
        m.ProjectCode = ProjectCode
        m.ProjectName = ProjectName
        m.SpecialtyName = SpecialtyData.Name
        m.OrderId = OrderId
        Return m
    End Function

End Class

''' <summary>
''' Default values apply to a new instance. For example, DecimalPlaces starts at 3 and VentilAccept
''' at 不需要.
''' </summary>
Public Class Project3DInfo
    Public Property Name As String = ""
    Public Property Address As String = ""
    Public Property ConstructionUnit As String = ""
    Public Property DesignOrganization As String = ""
    Public Property ConstructionOrganization As String = ""
    Public Property ProjectCategory As String = ""
    Public Property OrganizationUnit As String = ""
    Public Property CompileDate As String = ""
    Public Property OrganizePersonnel As String = ""
    Public Property CertificateNumber As String = ""
    Public Property CoveredArea As String = ""
    Public Property QuotaName As String = ""
    Public Property BillName As String = ""
    Public Property VentilAccept As VentilationAccept = VentilationAccept.不需要
    Public Property DecimalPlaces As Integer = 3
    Public Property Province As String = "福建"
    Public Property Width As String = "300"
    Public Property Level As String = "1000"
    Public Property TuyereCalculation As String = "按风口实例构件计算"

    ''' <summary>
    ''' Copies every setting from pro onto this instance and returns Me so calls can be chained; pro
    ''' itself is not changed, and pro must not be Nothing. Example: if pro.BillName is Nothing and
    ''' billTag is "", BillName becomes "". If billTag is "X", BillName becomes "X" whatever pro
    ''' held.
    ''' </summary>
    Public Function LoadData(pro As Project3DInfo, Optional billTag As String = "", Optional qutoaTag As String = "") As Project3DInfo
        Me.Address = pro.Address
        Me.BillName = pro.BillName
        ' A Nothing name from pro is normalized to an empty string.
        If String.IsNullOrEmpty(Me.BillName) Then
            Me.BillName = ""
        End If
        If Not String.IsNullOrEmpty(billTag) Then
            If billTag <> Me.BillName Then
                Me.BillName = billTag
            End If
        End If
        Me.Province = pro.Province
        Me.CertificateNumber = pro.CertificateNumber
        Me.CompileDate = pro.CompileDate
        Me.ConstructionOrganization = pro.ConstructionOrganization
        Me.ConstructionUnit = pro.ConstructionUnit
        Me.CoveredArea = pro.CoveredArea
        Me.DecimalPlaces = pro.DecimalPlaces
        Me.DesignOrganization = pro.DesignOrganization
        Me.Name = pro.Name
        Me.OrganizationUnit = pro.OrganizationUnit
        Me.OrganizePersonnel = pro.OrganizePersonnel
        Me.ProjectCategory = pro.ProjectCategory
        Me.QuotaName = pro.QuotaName
        If String.IsNullOrEmpty(Me.QuotaName) Then
            Me.QuotaName = ""
        End If
        ' As with billTag, a non-empty qutoaTag wins over the copied QuotaName, while an empty one
        ' keeps pro's value.
        If Not String.IsNullOrEmpty(qutoaTag) Then
            If qutoaTag <> Me.QuotaName Then
                Me.QuotaName = qutoaTag
            End If
        End If
        Me.VentilAccept = pro.VentilAccept
        Me.Width = pro.Width
        Me.Level = pro.Level
        Me.TuyereCalculation = pro.TuyereCalculation
        Return Me
    End Function

End Class

Public Class CommonBaseInfo
    ''' <summary>
    ''' Any item not listed here, including 未知, returns an empty string.
    ''' </summary>
    Public Shared Function CalcuItemToUnit(enu As CalcuItemEnum) As String
        Dim m As String = String.Empty
        Select Case enu
            Case CalcuItemEnum.重量 : m = "t"
            Case CalcuItemEnum.个数, CalcuItemEnum.电缆头, CalcuItemEnum.阻火圈, CalcuItemEnum.套管, CalcuItemEnum.防水套管 : m = "个"
            Case CalcuItemEnum.长度, CalcuItemEnum.管道保温材料长度, CalcuItemEnum.面周长 : m = "m"
            Case CalcuItemEnum.管道表面积, CalcuItemEnum.风管表面积, CalcuItemEnum.风管保护层面积, CalcuItemEnum.水平面积, CalcuItemEnum.构件立面投影面积, CalcuItemEnum.构件表面积, CalcuItemEnum.管道防腐, CalcuItemEnum.管道保护层 : m = "㎡"
            Case CalcuItemEnum.构件体积, CalcuItemEnum.管道保温, CalcuItemEnum.风管保温, CalcuItemEnum.挖沟槽土石方, CalcuItemEnum.回填土石方, CalcuItemEnum.余方弃置 : m = "m³"
        End Select
        Return m
    End Function

    ''' <summary>
    ''' The name is parsed with Enum.TryParse, which also accepts a numeric string such as "3". This
    ''' overload recognizes fewer items than the enum overload: only 个数, 长度, 管道保温材料长度 and the three
    ''' surface-area items give a unit, so 重量, for example, gives "" here but "t" in the other
    ''' overload.
    ''' </summary>
    Public Shared Function CalcuItemToUnit(enuStr As String) As String
        Dim m As String = String.Empty
        Dim enu As CalcuItemEnum = CalcuItemEnum.未知
        [Enum].TryParse(Of CalcuItemEnum)(enuStr, enu)
        Select Case enu
            Case CalcuItemEnum.个数 : m = "个"
            Case CalcuItemEnum.长度, CalcuItemEnum.管道保温材料长度 : m = "m"
            Case CalcuItemEnum.管道表面积, CalcuItemEnum.风管表面积, CalcuItemEnum.风管保护层面积 : m = "㎡"
        End Select
        Return m
    End Function

    ''' <summary>
    ''' Matches the type name exactly and case-sensitively, and returns a new list on each call.
    ''' "风管" gives 长度, 风管表面积 and 风管保护层面积; any unrecognized name gives only 个数.
    ''' </summary>
    Public Shared Function GetCalcuItemByCPTTypeName(typeName As String) As List(Of CalcuItemEnum)
        Dim m As New List(Of CalcuItemEnum)
        Select Case typeName
            Case "地热盘管", "避雷网", "均压环", "接地母线", "冷媒管", "配线配管"
                m.Add(CalcuItemEnum.长度)
            Case "配线", "桥架配线", "普通配线", "配管", "桥架", "母线", "金属软管", "防雷接地线"
                m.Add(CalcuItemEnum.长度)
            Case "风管"
                m.Add(CalcuItemEnum.长度)
                m.Add(CalcuItemEnum.风管表面积)
                m.Add(CalcuItemEnum.风管保护层面积)
            Case "管道"
                m.Add(CalcuItemEnum.长度)
                m.Add(CalcuItemEnum.管道保温材料长度)
                m.Add(CalcuItemEnum.管道表面积)
            Case "线"
                m.Add(CalcuItemEnum.长度)
            Case Else
                m.Add(CalcuItemEnum.个数)
        End Select
        Return m
    End Function
End Class
