''' <summary>
''' 属性表中的一项: PropertyFile 把每个 PropertyData 交给 PropertyGrid 时用的描述符。项名为 AttributeName,
''' 分组为 AttributeGroup, 值为 AttributeValue 的文本; 在属性表里改值即改同一个 PropertyData。
''' </summary>
Public Class PropertyText
    Inherits System.ComponentModel.PropertyDescriptor

    Private ReadOnly _data As PropertyData

    Sub New(data As PropertyData, attributes() As System.Attribute)
        MyBase.New(data.AttributeName, attributes)
        _data = data
    End Sub

    Public Overrides ReadOnly Property Category As String
        Get
            Return _data.AttributeGroup
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType As Type
        Get
            Return GetType(PropertyFile)
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType As Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Function CanResetValue(component As Object) As Boolean
        Return False
    End Function

    Public Overrides Function GetValue(component As Object) As Object
        Return _data.AttributeValue
    End Function

    Public Overrides Sub ResetValue(component As Object)
    End Sub

    Public Overrides Sub SetValue(component As Object, value As Object)
        _data.AttributeValue = value
        OnValueChanged(component, EventArgs.Empty)
    End Sub

    Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
        Return False
    End Function
End Class
