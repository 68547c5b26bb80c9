' Holds one calculation rule for a component category in a specialty. Its add-or-deduct options
' are kept as IncreaseAndDecreaseEnum values and written as names joined by the ideographic comma
' 、. The constructor and the string helpers convert between that text and enum lists, sorting by
' enum value so that option order does not matter. IsUpdateChangeValue uses the same parse to
' decide whether ChangeValue differs from OriginalValue, and CopyModel makes an independent copy.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D

''' <summary>
''' The System.ComponentModel attributes control how a property grid lists each property:
''' Browsable(False) hides it, DisplayName gives its caption and ReadOnly(True) blocks editing
''' there.
''' </summary>
Public Class CalcuRulesModel
    ''' <summary>
    ''' 所属专业
    ''' </summary>
    <Browsable(False)>
    <DisplayName("专业")>
    <Description("")>
    <[ReadOnly](True)>
    Public Property SpecialtyData As SpecialtyItem
    ''' <summary>
    ''' 所属分类
    ''' </summary>
    <Browsable(False)>
    <DisplayName("构件分类")>
    <Description("")>
    Public Property CptName As String
    ''' <summary>
    ''' 计算项目
    ''' </summary>
    <DisplayName("计算项目")>
    <Description("")>
    Public Property CalcuItem As CalcuItemEnum
    ''' <summary>
    ''' 加减选项
    ''' </summary>
    <Browsable(False)>
    <DisplayName("加减选项")>
    <Description("")>
    Public Property IncreaseAndDecreaseList As List(Of IncreaseAndDecreaseEnum)
    ''' <summary>
    ''' 原值
    ''' </summary>
    <Browsable(False)>
    <DisplayName("原值")>
    <Description("")>
    Public Property OriginalValue As String
    ''' <summary>
    ''' 改变后的数值
    ''' </summary>
    <DisplayName("数值")>
    <Description("设置的值")>
    Public Property ChangeValue As String
    ''' <summary>
    ''' 描述
    ''' </summary>
    <DisplayName("描述")>
    <Description("")>
    Public Property Description As String
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Enum.Parse throws ArgumentException for a calcuItem, or for any option piece, that is not a
    ''' member of its enum.
    ''' </summary>
    Public Sub New(ByVal special As AzSpecialityType, cptName As String, calcuItem As String, increaseAndDecreaseList As String, oValue As String, cValue As String, description As String)
        Me.SpecialtyData = New SpecialtyItem
        Me.SpecialtyData.Name = special.ToString
        Me.SpecialtyData.OrderId = special
        Me.CptName = cptName
        Me.CalcuItem = [Enum].Parse(GetType(CalcuItemEnum), calcuItem)
        Me.IncreaseAndDecreaseList = New List(Of IncreaseAndDecreaseEnum)
        ' Null or empty option text leaves an empty list rather than Nothing.
        If Not String.IsNullOrEmpty(increaseAndDecreaseList) Then
            Dim strAry As String() = increaseAndDecreaseList.Split("、")
            For Each item As String In strAry
                Me.IncreaseAndDecreaseList.Add([Enum].Parse(GetType(IncreaseAndDecreaseEnum), item))
            Next
        End If
        Me.OriginalValue = oValue
        Me.ChangeValue = cValue
        Me.Description = description
    End Sub

    ''' <summary>
    ''' Needs SpecialtyData and IncreaseAndDecreaseList to be set, which the empty constructor does
    ''' not do; the copy gets its own SpecialtyItem and its own list.
    ''' </summary>
    Public Function CopyModel() As CalcuRulesModel
        Dim model = New CalcuRulesModel
        model.SpecialtyData = New SpecialtyItem
        model.SpecialtyData.Name = Me.SpecialtyData.Name
        model.SpecialtyData.OrderId = Me.SpecialtyData.OrderId
        model.CptName = Me.CptName
        model.CalcuItem = [Enum].Parse(GetType(CalcuItemEnum), CalcuItem)
        model.IncreaseAndDecreaseList = New List(Of IncreaseAndDecreaseEnum)
        If Me.IncreaseAndDecreaseList.Count > 0 Then
            For Each item As IncreaseAndDecreaseEnum In Me.IncreaseAndDecreaseList
                model.IncreaseAndDecreaseList.Add(item)
            Next
        End If
        model.OriginalValue = Me.OriginalValue
        model.ChangeValue = Me.ChangeValue
        model.Description = Me.Description
        Return model
    End Function

    ''' <summary>
    ''' Sorts by enum value, appends each name plus strSplit and then trims the last separator, so
    ''' with X ordered before Y, [Y, X] gives "X、Y"; an empty list gives an empty string.
    ''' </summary>
    Public Function ToToIncreaseAndDecreaseString(list As List(Of IncreaseAndDecreaseEnum), Optional strSplit As String = "、") As String
        Dim value As String = String.Empty
        For Each item In list.OrderBy(Function(x) x)
            value += String.Format("{0}{1}", item.ToString, strSplit)
        Next
        If Not String.IsNullOrEmpty(value) Then
            value = value.Substring(0, value.Length - strSplit.Length)
        End If
        Return value
    End Function

    Public Function ToIncreaseAndDecreaseStringList(list As List(Of IncreaseAndDecreaseEnum)) As List(Of String)
        ' A null list gives Nothing, not an empty list.
        If list Is Nothing Then Return Nothing
        Dim newList As List(Of String) = list.Select(Function(x) x.ToString).ToList
        Return newList
    End Function
    ''' <summary>
    ''' Null or empty text gives Nothing; pieces keep their written order and duplicates, and a
    ''' piece that is not a member makes Enum.Parse throw.
    ''' </summary>
    Public Function ToIncreaseAndDecreaseStringList(strData As String, Optional strSplit As String = "、") As List(Of IncreaseAndDecreaseEnum)
        If String.IsNullOrEmpty(strData) Then Return Nothing
        Dim newList As New List(Of IncreaseAndDecreaseEnum)
        Dim strs = strData.Split(strSplit)
        For Each item As String In strs
            newList.Add([Enum].Parse(GetType(IncreaseAndDecreaseEnum), item))
        Next
        Return newList
    End Function

    Public Function IsUpdateChangeValue() As Boolean
        ' VB string equality treats Nothing and an empty string as equal, so that pair counts as
        ' unchanged.
        If Me.ChangeValue = Me.OriginalValue Then Return False

        ' Clearing a value that was set counts as a change.
        If String.IsNullOrEmpty(Me.ChangeValue) Then
            Return True
        ElseIf String.IsNullOrEmpty(Me.OriginalValue) Then
            ' Setting a value where none was set counts as a change.
            Return True
        Else
            ' OriginalValue is non-empty here, so neither parse returns Nothing.
            Dim oldList = ToIncreaseAndDecreaseStringList(Me.OriginalValue).OrderBy(Function(x) x).ToList
            Dim newList = ToIncreaseAndDecreaseStringList(Me.ChangeValue).OrderBy(Function(x) x).ToList
            ' Duplicates are counted, so one entry against the same entry twice counts as a
            ' change.
            If oldList.Count <> newList.Count Then
                Return True
            Else
                ' Example: "X、Y" against "Y、X" has equal counts and every entry is found, so the
                ' method returns False.
                Dim result As Boolean = True
                For Each item In newList
                    result = oldList.Contains(item)
                    If Not result Then
                        Return True
                    End If
                Next
                ' Reached only when every entry was found, so this returns False.
                Return Not result
            End If
        End If
    End Function

    ''' <summary>
    ''' Rewrites option text in enum order, e.g. "Y、X" becomes "X、Y" when X sorts first; null or
    ''' empty input gives an empty string.
    ''' </summary>
    Public Function ToSortChangeValue(strData$, Optional strSplit$ = "、") As String
        Dim list As List(Of IncreaseAndDecreaseEnum) = ToIncreaseAndDecreaseStringList(strData, strSplit)
        Dim value As String = String.Empty
        If list Is Nothing OrElse list.Count = 0 Then
            Return value
        End If
        For Each item In list.OrderBy(Function(x) x)
            value += String.Format("{0}{1}", item.ToString, strSplit)
        Next
        If Not String.IsNullOrEmpty(value) Then
            value = value.Substring(0, value.Length - strSplit.Length)
        End If
        Return value
    End Function

End Class
