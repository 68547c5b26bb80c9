' Holds one family's category, file name, type name and property list for serialization, and can
' flatten them into a query-style string.
Imports Newtonsoft.Json

''' <summary>
''' 族文件信息(序列化使用)
''' </summary>
Public Class FamilyItemInfoJson
    Implements IFamilyParameterData

    ''' <summary>
    ''' 族类别名称
    ''' </summary>
    Public Property FamilyCategoryName As String Implements IFamilyParameterData.FamilyCategoryName

    ''' <summary>
    ''' 族文件名称
    ''' </summary>
    Public Property FamilyName As String Implements IFamilyParameterData.FamilyName

    ''' <summary>
    ''' 族类型名称
    ''' </summary>
    Public Property FamilySymbolName As String Implements IFamilyParameterData.FamilySymbolName

    ''' <summary>
    ''' 所属分组集合
    ''' </summary>
    Public Property PropertyList As List(Of PropertyData)

    '添加数据
    Public Sub AddData(list As List(Of PropertyData)) Implements IFamilyParameterData.AddData
        ' Appends to an existing list, otherwise adopts the passed list object itself, so later
        ' appends also change the caller's list.
        If PropertyList IsNot Nothing Then
            PropertyList.AddRange(list)
        Else
            PropertyList = list
        End If
    End Sub


    '开发者可以自己定义输出规则
    Public Function TransformationString() As String Implements IFamilyParameterData.TransformationString
        ' Example: category "Doors", family "D1" and one property Width=900 give
        ' "GroupName=Doors&FamilyName=D1&P=Width;900". The type name is not included, and
        ' PropertyList must be set before calling.
        Dim mainStr As String = String.Format("GroupName={0}&FamilyName={1}", FamilyCategoryName, FamilyName)
        For Each p In PropertyList
            mainStr = String.Format("{0}&P={1};{2}", mainStr, p.AttributeName, p.AttributeValue)
        Next
        Return mainStr
    End Function
End Class
