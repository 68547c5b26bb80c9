' Holds the calculation parameters for one component rule, identified by specialty, category,
' attribute, alias and size, with its numeric or formula setting kept in ChangeValue. The
' ChangeValue setter checks input against a regular expression. On empty or non-matching text it
' throws with a message listing sample formats and stores nothing. The pattern depends on
' RulesClassificationName, so that property has to be set before ChangeValue. CopyModel copies
' every field and writes the backing field directly, so the copy skips validation.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D
Imports System.Text.RegularExpressions

Public Class CalculationParametersModel
    ''' <summary>
    ''' 所属专业
    ''' </summary>
    <Browsable(False)>
    <DisplayName("专业")>
    <Description("")>
    Public Property SpecialtyData As SpecialtyItem

    ''' <summary>
    ''' 所属分类
    ''' </summary>
    <Browsable(False)>
    <DisplayName("构件分类")>
    <Description("")>
    <[ReadOnly](True)>
    Public Property CptName As String

    ''' <summary>
    ''' 构件类别
    ''' </summary>
    <DisplayName("构件类别")>
    <Description("对应参数设置构件类别。")>
    <[ReadOnly](True)>
    Public Property RulesClassificationName As String
    <Browsable(False)>
    Public Property RulesAttributeName As String
    ''' <summary>
    ''' 子类别
    ''' </summary>
    <DisplayName("子类别")>
    <Description("构件类别的属性值")>
    <[ReadOnly](True)>
    Public Property RulesAttributeValue As String

    <Browsable(False)>
    Public Property AttributeName As String
    <Browsable(False)>
    Public Property AttributeValue As String
    <Browsable(False)>
    Public Property AliasAttributeValue As String

    ''' <summary>
    ''' 尺寸
    ''' </summary>
    <DisplayName("构件尺寸")>
    <Description("规则构件的尺寸")>
    <[ReadOnly](True)>
    Public Property Size As String
    ''' <summary>
    ''' 规则名称
    ''' </summary>
    <DisplayName("规则名称")>
    <Description("规则名称")>
    <[ReadOnly](True)>
    Public Property RuleName As String
    <Browsable(False)>
    Public Property IncreaseAndDecreaseValue As String
    ''' <summary>
    ''' 原值
    ''' </summary>
    <Browsable(False)>
    Public Property OriginalValue As String
    ''' <summary>
    ''' Written only by the validating setter and by CopyModel.
    ''' </summary>
    Private _changeValue As String
    ''' <summary>
    ''' 改变后的数值
    ''' </summary>
    <DisplayName("数值")>
    <Description("设置的值")>
    Public Property ChangeValue As String
        Get
            Return Me._changeValue
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then Throw New Exception("输入格式不规范，请输入新的格式，如：200，-200，0，W+H，-d-200，-h-200，L*2.5％")

            ' Accepted forms: a signed integer such as -200; W+H in either case; an optional sign,
            ' then d, D, h or H, an optional sign and digits, such as -d-200; or L with *, x or X
            ' followed by a decimal and optional % signs, such as L*2.5%.
            Dim strPattern As String = "^(\-|\+)?\d+$|^[Ww]\+[Hh]$|^(\-|\+)?[dDHh](\-|\+)?\d+$|^([Ll](\*|[xX]))\d+(\.\d+)?((\%){0,})?$"
            ' The 风管配件 category also accepts text made only of CJK ideographs; an empty value has
            ' already been rejected above.
            If Me.RulesClassificationName = "风管配件" Then
                strPattern = "^[\u4e00-\u9fa5]{0,}$|^(\-|\+)?\d+$|^[Ww]\+[Hh]$|^(\-|\+)?[dDHh](\-|\+)?\d+$|^([Ll](\*|[xX]))\d+(\.\d+)?((\%){0,})?$"
            End If

            Dim reg As New Regex(strPattern)
            ' On a mismatch the previous value stays; for example 200mm matches no alternative and
            ' throws.
            If reg.IsMatch(value) Then
                Me._changeValue = value
            Else
                Throw New Exception("输入格式不规范，请输入新的格式，如：200，-200，0，W+H，-d-200，-h-200，L*2.5％")
            End If
        End Set
    End Property
    Public Sub New()
    End Sub
    ''' <summary>
    ''' RulesClassificationName, RuleName, the rule attribute fields and ChangeValue stay Nothing
    ''' until they are set.
    ''' </summary>
    Public Sub New(ByVal special As AzSpecialityType, cptName As String, attributeName As String, attributeValue As String, aliasAttributeValue As String, size As String)
        Me.SpecialtyData = New SpecialtyItem
        Me.SpecialtyData.Name = special.ToString
        Me.SpecialtyData.OrderId = special
        Me.CptName = cptName
        Me.AttributeName = attributeName
        Me.AttributeValue = attributeValue
        Me.AliasAttributeValue = aliasAttributeValue
        Me.Size = size
    End Sub

    Public Function CopyModel() As CalculationParametersModel
        Dim model = New CalculationParametersModel
        ' SpecialtyData must be non-null here; the copy gets its own SpecialtyItem.
        model.SpecialtyData = New SpecialtyItem
        model.SpecialtyData.Name = Me.SpecialtyData.Name
        model.SpecialtyData.OrderId = Me.SpecialtyData.OrderId
        model.CptName = Me.CptName
        model.AttributeName = Me.AttributeName
        model.AttributeValue = Me.AttributeValue
        model.AliasAttributeValue = Me.AliasAttributeValue
        model.Size = Me.Size
        model.RuleName = Me.RuleName
        model.OriginalValue = Me.OriginalValue
        model.RulesAttributeName = Me.RulesAttributeName
        model.RulesAttributeValue = Me.RulesAttributeValue
        ' The ChangeValue setter reads it to choose the pattern.
        model.RulesClassificationName = Me.RulesClassificationName
        ' Copies the stored value directly, so a model whose ChangeValue was never set copies as Nothing.
        model._changeValue = Me._changeValue
        model.IncreaseAndDecreaseValue = Me.IncreaseAndDecreaseValue
        Return model
    End Function
End Class
