' RebarEngine.CalLevel and CalLevelManager: the storeys of the project as the engine knows them; absent from the tree,
' written from their callers (027 CalculateDocument.GetCalLevelManager, 009 TestDocument, 019 CInstance, 031's and
' 032's reports, 027 BaseGraphy/MenberVerfy), with only the members that they use.

''' <summary>
''' 计算楼层: a storey: the id of its level in the model, its name, its floor number (Index, the level's 楼层编号) and
''' its elevation in metres, with the extended data that the project keeps on the level (ExDataManager).
''' </summary>
Public Class CalLevel
    Public ReadOnly Property Id As Integer
    Public ReadOnly Property Name As String
    Public ReadOnly Property Index As Integer
    Public ReadOnly Property Elevation As Double
    Public ReadOnly Property ExDataManager As New ExDataArrayManager

    Public Sub New(id As Integer, name As String, index As Integer, elevation As Double)
        Me.Id = id
        Me.Name = name
        Me.Index = index
        Me.Elevation = elevation
    End Sub
End Class

''' <summary>楼层管理: the storeys in the order the host gives them (CalculateDocumentBase.LevelMgr).</summary>
Public Class CalLevelManager
    Private ReadOnly mLevels As New List(Of CalLevel)

    Public Sub Add(pLevel As CalLevel)
        mLevels.Add(pLevel)
    End Sub

    ''' <summary>The storeys, as a new list.</summary>
    Public Function GetLevels() As List(Of CalLevel)
        Return New List(Of CalLevel)(mLevels)
    End Function

    ''' <summary>The name of the storey of the level with this id; "" when there is none.</summary>
    Public Function GetFloorName(levelId As Integer) As String
        Dim pLevel As CalLevel = mLevels.FirstOrDefault(Function(l) l.Id = levelId)
        If pLevel Is Nothing Then Return ""
        Return pLevel.Name
    End Function
End Class

''' <summary>
''' 扩展数据: the named values that the project keeps on an element or a level (019 RebarDbClass
''' .GetExDataArrayManagerData fills them from the model); GetExData gives Nothing for a name without a value.
''' </summary>
Public Class ExDataArrayManager
    Private ReadOnly mData As New Dictionary(Of String, String)

    Public Function GetExData(name As String) As String
        Dim value As String = Nothing
        mData.TryGetValue(name, value)
        Return value
    End Function

    Public Sub SetExData(name As String, value As String)
        mData(name) = value
    End Sub
End Class
