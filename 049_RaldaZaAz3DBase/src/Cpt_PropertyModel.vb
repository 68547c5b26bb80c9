Imports System.Text

Public Class Cpt_PropertyModel
    Implements IPropertyModel

    ''' <summary>
    ''' 构件类型ID
    ''' </summary>
    Public Property cptTypeId As Integer

    ''' <summary>
    ''' CptTypeHasdId+CptInstancePropertyDic的值
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property PropertyHashId As Integer Implements IPropertyModel.PropertyHashId
        Get

            ' The dictionary contributes a hash of its entries, so the hash varies with
            ' CptTypeHasdId, the instance parameter values and cptTypeId.
            Return String.Format("{0}{1}{2}", CptTypeHasdId, If(CptInstancePropertyDic Is Nothing, Nothing, GetDicToStringHasdCode(CptInstancePropertyDic)), cptTypeId).GetHashCode()
        End Get
    End Property
    ''' <summary>
    ''' 构件类型的PropertyHashId
    ''' </summary>
    Public Property CptTypeHasdId As Integer

    Public Property cptInstanceHasdId As Integer
    ''' <summary>
    ''' 保存构件类型的一组参数和对应的值
    ''' </summary>
    Public Property CptTypePropertyDic As Dictionary(Of String, String) Implements IPropertyModel.CptTypePropertyDic
    ''' <summary>
    ''' 保存构件实例的一组参数和对应的值
    ''' </summary>
    Public Property CptInstancePropertyDic As Dictionary(Of String, String) Implements IPropertyModel.CptInstancePropertyDic

    Public Sub New()

    End Sub
    ''' <summary>
    ''' The hash follows the enumeration order, so equal entries added in a different order may
    ''' hash differently. dic must not be Nothing. The result is a boxed Integer typed as
    ''' Object.
    ''' </summary>
    Public Function GetDicToStringHasdCode(dic As Dictionary(Of String, String))
        Dim sb As New StringBuilder
        For Each de In dic
            sb.Append($"{de.Key}:{de.Value};")
        Next
        Return sb.ToString.GetHashCode
    End Function
    ''' <summary>
    ''' 获取属性的值（先从类型的参数中找，找不到则再从实例中找）
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    Public Function GetValue(key As String) As String Implements IPropertyModel.GetValue
        ' A key found in the type parameters wins over the same key on the instance. Empty
        ' string when neither has it.
        If Me.CptTypePropertyDic IsNot Nothing AndAlso Me.CptTypePropertyDic.ContainsKey(key) Then

            Return Me.CptTypePropertyDic(key)
        Else
            If Me.CptInstancePropertyDic IsNot Nothing AndAlso Me.CptInstancePropertyDic.ContainsKey(key) Then
                Return CptInstancePropertyDic(key)
            Else
                Return String.Empty
            End If
        End If
    End Function
End Class
