' Gives the property grid drop-down suggestions for string properties. Each converter reports that
' standard values exist, returns a fixed list and marks the list non-exclusive, so the user may
' pick an entry or type any other text. The lists come from EnumData fields, except in
' ValueConverter_, which builds its own six-entry array.
Imports System.ComponentModel

Public Class ValueConverter_QTZCZ
    Inherits StringConverter
    ''' <summary>
    ''' Returning True makes the grid offer a drop-down for the property.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(EnumData.QTZCZ)
    End Function

    ''' <summary>
    ''' False lets typed text that is not in the list be accepted.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Same as ValueConverter_QTZCZ except that the list comes from EnumData.DGD; the classes below
''' differ in the same way.
''' </summary>
Public Class ValueConverter_DGD
    Inherits StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(EnumData.DGD)
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

Public Class ValueConverter_LDMDGD
    Inherits StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(EnumData.LDMDGD)
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

Public Class ValueConverter_
    Inherits StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        ' Inline array rather than an EnumData field, so changes to EnumData do not reach this
        ' converter.
        Return New StandardValuesCollection({"", "", "", "", "", ""})
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

Public Class ValueConverter_YFElem
    Inherits StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(EnumData.YFElem)
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
