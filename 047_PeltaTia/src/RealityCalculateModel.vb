' Holds one element's calculation record: its names, formula and result, unit, element id, floor
' number and a map of string properties.
Imports AzRevitBase.ModelComparison.CalculateModel

Public Class RealityCalculateModel
    Public Property ElemName As String = ""
    Public Property ElemTypeName As String = ""
    Public Property SpecialityName As String = CommParam.NoneText
    Private _typeName As String = String.Empty
    Public Property TypeName As String
        Get
            ' A null or empty value is replaced by CommParam.NoneText and cached, so the getter
            ' never returns an empty string.
            If String.IsNullOrEmpty(_typeName) Then _typeName = CommParam.NoneText
            Return _typeName
        End Get
        Set(value As String)
            _typeName = value
        End Set
    End Property
    Public Property FamilyName As String = ""
    Public Property Formula As String = ""
    Public Property CalculateResult As Double = 0.0
    Public Property OtherFormula As String = ""
    ''' <summary>
    ''' Defaults to id -1, which Revit treats as an invalid element id until a real element is
    ''' assigned.
    ''' </summary>
    Public Property ElemId As New Autodesk.Revit.DB.ElementId(-1)
    Public Property Unit As String = ""
    Public Property ProertyHashCode As Integer = -1 '归总时，如果不筛选外部传入属性时，根据属性哈希值分类
    Public Property PropertyDic As New Dictionary(Of String, String)

    Public Property FloorNumber As Integer = 0
    '小计的名称
    Public Property CalcuItemName As String = ""

End Class
