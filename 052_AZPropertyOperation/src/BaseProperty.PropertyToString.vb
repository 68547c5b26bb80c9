' Serializes an element's parameter properties into semicolon-separated name=value strings, using
' the parameter type in mXmlCptyTypeModel whose Name matches the property code.
' PropertyOldNameToString works from a caller-supplied dictionary, while PropertyToString reads
' mPropertyValueDictionary for CurrElem. When no model or matching type exists, PropertyToString
' falls back to PropertyIsNull, which returns a hash ID instead of pairs. The two string formats
' differ: one writes "name=value;" per entry, the other ";name=value".
Imports System.Text
Imports PeltaTia.CommonClass
Imports RaldaZa.Az3D.Base
Imports AZExtendProperty

Partial Public Class BaseProperty
    '用于连接属性的字典
    ''' <summary>
    ''' 导出旧属性
    ''' </summary>
    Public Function PropertyOldNameToString(dic As Dictionary(Of String, String)) As String
        Dim sbPropertyStr As New StringBuilder
        Dim iPropertyIDNum = String.Empty
        If dic.ContainsKey("属性编码") Then
            iPropertyIDNum = dic("属性编码")
        End If
        Dim mHxheightNum As Double = 0
        ' When no parameter type matches the code, nothing is appended and an empty string is
        ' returned.
        Dim aFrameHexType = (From item In mXmlCptyTypeModel.ParamTypeList Where item.Name = iPropertyIDNum).FirstOrDefault
        If aFrameHexType IsNot Nothing Then
            For Each item As KeyValuePair(Of String, String) In dic
                ' Keys with no matching OldName are still written, with their raw value.
                Dim current = (From item2 In aFrameHexType.ParamPropertyList Where item2.OldName = item.Key).FirstOrDefault
                If current IsNot Nothing Then
                    If current.NumTag = "是" Then
                        mHxheightNum = 0
                        ' A value that fails to parse is written as 0, so "abc" gives "H=0;".
                        Double.TryParse(dic(current.OldName), mHxheightNum)
                        sbPropertyStr.Append(String.Format("{0}={1};", current.OldName, mHxheightNum))
                    Else
                        sbPropertyStr.Append(String.Format("{0}={1};", current.OldName, dic(current.OldName)))
                    End If
                Else
                    sbPropertyStr.Append(String.Format("{0}={1};", item.Key, item.Value))
                End If
            Next
        End If

        Return sbPropertyStr.ToString
    End Function

    ''' <summary>
    ''' 把参数属性值合并成字符串 方便以后转换属性值
    ''' </summary>
    Public Function PropertyToString() As String
        Dim propertyStr As String = ""
        Dim iPropertyIDNum As String = mPropertyOperate.GetPropertyValue(CurrElem, g_strPropertyIDNumName)

        ' Without a type model there is no property list, so the hash ID from PropertyIsNull is
        ' returned instead.
        If mXmlCptyTypeModel Is Nothing Then Return PropertyIsNull()

        ' Only properties of the matched type that are in mPropertyValueDictionary and flagged
        ' IsExport "是" are emitted, in ParamPropertyList order. Each one adds a leading separator,
        ' so two exports give ";A=1;B=2".
        Dim paramType = (From item In mXmlCptyTypeModel.ParamTypeList Where item.Name = iPropertyIDNum).FirstOrDefault
        If paramType Is Nothing Then
            propertyStr = PropertyIsNull()
        Else
            '遍历属性对象
            For Each ParamProperty_obj As ParamProperty In paramType.ParamPropertyList
                '判断属性字典内是否含有该属性
                If mPropertyValueDictionary.ContainsKey(ParamProperty_obj.Name) Then
                    '判断此属性是否导出
                    If ParamProperty_obj.IsExport = "是" Then
                        '拼接属性
                        propertyStr = String.Format("{0};{1}={2}", propertyStr, ParamProperty_obj.OldName, mPropertyValueDictionary(ParamProperty_obj.Name))
                    End If
                End If
            Next
        End If
        ' Empty when no property qualifies.
        Return propertyStr
    End Function
    Private Function PropertyIsNull() As String
        Dim propertyStr As String = ""
        ' An existing dictionary is hashed as it is. Only a missing one is built from CurrElem,
        ' with facility ID, property code and element name.
        If mPropertyValueDictionary Is Nothing Then
            mPropertyValueDictionary = New Dictionary(Of String, String)
            mPropertyValueDictionary.Add(g_FacilityIDName, mPropertyOperate.GetPropertyValue(CurrElem, g_FacilityIDName))
            mPropertyValueDictionary.Add(g_strPropertyIDNumName, mPropertyOperate.GetPropertyValue(CurrElem, g_strPropertyIDNumName))
            mPropertyValueDictionary.Add(g_strAssemblyName, CurrElem.Name)
        End If
        ' The result is the hash ID as a string, not name=value pairs.
        propertyStr = CStr(GetPropertyHashID(mPropertyValueDictionary))
        Return propertyStr
    End Function

End Class
