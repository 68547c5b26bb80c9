''' <summary>
''' The classification table of the modelling module (Data\AiFmData\Config\AiFmAutoClassifyConfig.xml): for each
''' kind of element ("柱", "梁", "门窗洞", "砌体墙", "砼墙") the classes it can take (构件类型) and the keyword in a
''' type name that gives that class. ElementCreate fills it from the file and asks it which class a new type takes.
''' </summary>
Public Class OutoClassifyManager
    Private ReadOnly m_Types As New Dictionary(Of String, OutoClassifyTypeManager)

    ''' <summary>
    ''' Adds one class of a kind with its keyword; the classes of a kind are asked in the order added.
    ''' </summary>
    Public Sub Add(ByVal typeName As String, ByVal classifyName As String, ByVal keyWord As String)
        GetTypeManager(typeName).Add(classifyName, keyWord)
    End Sub

    ''' <summary>
    ''' The classes of one kind of element; a kind the table does not hold has none, so its elements keep the
    ''' class the caller gives them by default.
    ''' </summary>
    Public Function GetTypeManager(ByVal typeName As String) As OutoClassifyTypeManager
        Dim manager As OutoClassifyTypeManager = Nothing
        If Not m_Types.TryGetValue(typeName, manager) Then
            manager = New OutoClassifyTypeManager(typeName)
            m_Types.Add(typeName, manager)
        End If
        Return manager
    End Function
End Class

''' <summary>
''' The classes of one kind of element, each with the keyword that a type name holds when it is of that class.
''' </summary>
Public Class OutoClassifyTypeManager
    Private ReadOnly m_Items As New List(Of KeyValuePair(Of String, String))

    Public Sub New(ByVal typeName As String)
        Me.TypeName = typeName
    End Sub

    Public ReadOnly Property TypeName As String

    Friend Sub Add(ByVal classifyName As String, ByVal keyWord As String)
        m_Items.Add(New KeyValuePair(Of String, String)(classifyName, keyWord))
    End Sub

    ''' <summary>
    ''' The class of a type by its name: the first class whose keyword the name holds. True and classifyType set
    ''' to it when one fits; False and classifyType left as the caller's default when none does. An empty keyword
    ''' fits no name.
    ''' </summary>
    Public Function IsMappingType(ByVal name As String, ByRef classifyType As String) As Boolean
        If String.IsNullOrEmpty(name) Then Return False
        For Each item In m_Items
            If String.IsNullOrEmpty(item.Value) Then Continue For
            If name.Contains(item.Value) Then
                classifyType = item.Key
                Return True
            End If
        Next
        Return False
    End Function
End Class
