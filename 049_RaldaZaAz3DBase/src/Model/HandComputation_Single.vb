' Holds one manually entered component calculation: a formula, set count, result, floor,
' speciality and type, with a string dictionary of extra properties. CptName and PropertyDic are
' linked. The name falls back to the dictionary's 构件名称 entry while it is empty, and setting the
' name writes through to that entry only when the entry already exists. PropertyDic is created on
' first read, so its getter never returns Nothing. CoppyTo builds a separate instance with its own
' copy of the dictionary.
Namespace Model
Public Class HandComputation_Single
    <ColumnHelp("ID", "ID", "", False, True, "", "")>
    Public Property Id As Integer = 0
    <ColumnHelp("ParentId", "父级Id", "", False, True, "", "")>
    Public Property ParentId As Integer = 0
    Private _cptName As String = ""
    <ColumnHelp("CptName", "名称", "", True, True, "", "")>
    Public Property CptName As String
        Get
            ' The fallback value is cached in _cptName. Example: with 构件名称="A" and no name set,
            ' the first read returns "A" and stores it, so later dictionary edits are not seen
            ' until the setter runs.
            If String.IsNullOrEmpty(_cptName) Then
                If PropertyDic IsNot Nothing Then
                    If PropertyDic.ContainsKey("构件名称") Then
                        _cptName = PropertyDic.Item("构件名称")
                    End If
                End If
            End If
            Return _cptName
        End Get
        Set(value As String)
            _cptName=value
            If PropertyDic IsNot Nothing Then
                ' A missing key is not added, so a name set on an empty dictionary lives only in
                ' _cptName.
                If PropertyDic.ContainsKey("构件名称") Then
                    If PropertyDic.Item("构件名称")<>value Then
                        PropertyDic.Item("构件名称")=value
                    End If
                End If
            End If
        End Set
    End Property
    <ColumnHelp("Formula", "计算式", "", True, True, "(((\-|\+|\*|\/)|\(|【([\u4e00-\u9fa5]{0,}|[A-Za-z0-9]{0,})】(-?\d+)(\.\d+)?)|\)|(-?\d+)(\.\d+)?)*", "")>
    Public Property Formula As String = ""
    <ColumnHelp("Multiple", "套数", "", False, True, "", "")>
    Public Property Multiple As Integer = 0
    <ColumnHelp("CalcResult", "计算结果", "", True, False, "", "")>
    Public Property CalcResult As Double = 0.0
    <ColumnHelp("FloorNumber", "楼层编号", "", False, True, "", "")>
    Public Property FloorNumber As Integer = 0
    <ColumnHelp("IsCanle", "取消汇总", "", True, True, "", "")>
    Public Property IsCanle As Boolean = False
    <ColumnHelp("Speciality", "专业", "", False, True, "", "")>
    Public Property Speciality As String = ""
    <ColumnHelp("TypeName", "构件类型", "", False, True, "", "")>
    Public Property TypeName As String = ""
    Private _propertyDic As Dictionary(Of String, String)
    Public Property PropertyDic As Dictionary(Of String, String)
        Get
            ' Setting PropertyDic to Nothing is allowed; the next read then replaces it with a
            ' fresh empty dictionary.
            If _propertyDic Is Nothing Then
                _propertyDic = New Dictionary(Of String, String)
            End If
            Return _propertyDic
        End Get
        Set(value As Dictionary(Of String, String))
            _propertyDic = value
        End Set
    End Property
    ''' <summary>
    ''' 构件ID,
    ''' </summary>
    Public Property HashID As Integer = 0
    Public Property OrderID As Integer = 0
    Public Property IsData As Boolean = False
    Public Property IsDele As Boolean = False

    ''' <summary>
    ''' Returns a new instance carrying the same scalar values; only the dictionary is copied entry
    ''' by entry.
    ''' </summary>
    Public Function CoppyTo() As HandComputation_Single
        Dim m As New HandComputation_Single
        m.CalcResult = CalcResult
        If m.PropertyDic IsNot Nothing Then
            m.PropertyDic.Clear()
            ' Entries are copied into the new instance's own dictionary, so edits to the copy's
            ' dictionary leave the source untouched.
            For Each dic In PropertyDic
                m.PropertyDic.Add(dic.Key, dic.Value)
            Next
        End If
        ' This runs after the dictionary is filled, so the setter also brings the copy's 构件名称
        ' entry in line with the name. Reading CptName here may first fill the source's cached
        ' name from its dictionary.
        m.CptName = CptName
        m.FloorNumber = FloorNumber
        m.Formula = Formula
        m.HashID = HashID
        m.Id = Id
        m.IsCanle = IsCanle
        m.IsData = IsData
        m.IsDele = IsDele
        m.Multiple = Multiple
        m.OrderID = OrderID
        m.ParentId = ParentId
        m.Speciality = Speciality
        m.TypeName = TypeName
        Return m
    End Function

End Class
End Namespace
