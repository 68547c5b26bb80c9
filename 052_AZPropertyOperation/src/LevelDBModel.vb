' Plain data record for one floor, holding its numbering, naming, height and elevation values
' together with the Revit level ElementIds that belong to it. No member computes or checks
' anything, so keeping story height consistent with the two elevations is left to the code that
' fills it.
Imports Autodesk.Revit.DB
Public Class LevelDBModel
    ''' <summary>
    ''' 楼层编号
    ''' </summary>
    Public Property Number As INTEGER
        Get
            Return m_Number
        End Get
        Set(value As INTEGER)
            m_Number = value
        End Set
    End Property
    Private m_Number As INTEGER
    ''' <summary>
    ''' 排序Id
    ''' </summary>
    Public Property SortId As INTEGER
        Get
            Return m_SortId
        End Get
        Set(value As INTEGER)
            m_SortId = value
        End Set
    End Property
    Private m_SortId As INTEGER
    ''' <summary>
    ''' 楼层名称
    ''' </summary>
    Public Property LevelName As String
        Get
            Return m_LevelName
        End Get
        Set(value As String)
            m_LevelName = value
        End Set
    End Property
    Private m_LevelName As String
    ''' <summary>
    ''' 层高
    ''' </summary>
    Public Property StoryHeight As Double
        Get
            Return m_StoryHeight
        End Get
        Set(value As Double)
            m_StoryHeight = value
        End Set
    End Property
    Private m_StoryHeight As Double

    ''' <summary>
    ''' 底高程
    ''' </summary>
    Public Property BottomElevation As Double
        Get
            Return m_BottomElevation
        End Get
        Set(value As Double)
            m_BottomElevation = value
        End Set
    End Property
    Private m_BottomElevation As Double

    ''' <summary>
    ''' 底高程层id
    ''' </summary>
    Public Property BottomElevationLevelId As Integer = -1

    ''' <summary>
    ''' 顶高程
    ''' </summary>
    Public Property TopElevation As Double
        Get
            Return m_TopElevation
        End Get
        Set(value As Double)
            m_TopElevation = value
        End Set
    End Property
    ''' <summary>
    ''' 顶高程
    ''' </summary>
    Private m_TopElevation As Double

    ''' <summary>
    ''' False unless a caller sets it; nothing here decides which floor is first.
    ''' </summary>
    Public Property IsFirst As Boolean = False
    ''' <summary>
    ''' 所属楼层id
    ''' </summary>
    Public Property LevelIdList As IList(Of ElementId) = New List(Of ElementId)()
End Class
