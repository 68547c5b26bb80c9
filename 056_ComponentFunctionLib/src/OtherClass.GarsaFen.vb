' The members of OtherClass that 015 GarsaFen calls (InspectNumValue: the sizes of its post-cast strip types; InspectValue:
' its finishes windows check a property value typed into their grids),
' written from its callers: the value is checked against the property's definition in the component's property set
' (RevitDBOClass.m_GJPropertyColl: its value type and its list of values).
Partial Public Class OtherClass
    ''' <summary>
    ''' Whether the value fits the property of the class: a list property (value type 1 or 4) takes a value of its list,
    ''' a unit value (3) a number, an empty value always fits; a property the class's set does not define isn't checked.
    ''' A value that does not fit is told to the user.
    ''' </summary>
    Public Shared Function InspectValue(ByVal className As String, ByVal propertyName As String, ByVal value As String) As Boolean
        If value Is Nothing OrElse value = "" Then Return True
        If className Is Nothing OrElse Not RevitLibIxreVik.RevitDBOClass.m_GJPropertyColl.ContainsKey(className) Then Return True
        Dim propertys As Collection = RevitLibIxreVik.RevitDBOClass.m_GJPropertyColl(className)
        If propertys Is Nothing OrElse Not propertys.Contains(propertyName) Then Return True
        Dim prop As RevitLibIxreVik.PropertyData = CType(propertys(propertyName), RevitLibIxreVik.PropertyData)
        Dim fits As Boolean = True
        Select Case prop.valueType
            Case 1, 4
                fits = prop.valueList Is Nothing OrElse prop.valueList.Length = 0 OrElse prop.valueList.Contains(value)
            Case 3
                fits = IsNumeric(value)
        End Select
        If Not fits Then MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
        Return fits
    End Function

    ''' <summary>
    ''' Whether a size typed for a post-cast strip (后浇带) type is a number (a negative one is a fraction of the member's
    ''' height, "h/n" as HjdDrawForm.ConvertValue gives it); an empty or other value is told to the user under the
    ''' size's name (e.g. "梁后浇带-总截宽").
    ''' </summary>
    Public Shared Function InspectNumValue(ByVal name As String, ByVal value As String) As Boolean
        If value IsNot Nothing AndAlso IsNumeric(value) Then Return True
        MsgBox(name & "输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
        Return False
    End Function
End Class
