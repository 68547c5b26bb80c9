Namespace NewUserControlProjectGongJinag
''' <summary>
''' The part's shared state, written from its callers: the category ids (BuiltInCategory values) whose types the
''' classification lists for the civil-works (TJElem) and home-decoration (JZElem, funName "家装") projects, which
''' 017's CheckClassNameFrm fills, and the add-in folder that the configuration is read from.
''' </summary>
Public Module PubModule
    Public TJElem As New List(Of Integer)
    Public JZElem As New List(Of Integer)
    ''' <summary>
    ''' The folder of this library, ending in a path separator.
    ''' </summary>
    Public SysPath As String = System.IO.Path.GetDirectoryName(GetType(PubModule).Assembly.Location) & "\"
    ''' <summary>
    ''' The 构件类型 values that the classification refuses (ChangeElemTypeFrm, 015's ChangeElemTypeClass): the ones
    ''' their messages name.
    ''' </summary>
    Public strs As New List(Of String) From {"垫层", "土方", "砖模", "后浇带", "保温", "防水", "电梯井壁", "脚手架", "屋面起卷", "楼地面起卷", "施工段"}
    ''' <summary>
    ''' The component groups of the project database (pub_cpt_type) with their classes (pub_cpt_class), which
    ''' ChangeElemTypeFrm offers and MainForm's tree shows: read on first use after the project is connected
    ''' (InitClass.Init empties it).
    ''' </summary>
    Public ReadOnly Property m_LoadDataList As List(Of CptTypeClasses)
        Get
            If m_ClassData.Count = 0 Then LoadClassData()
            Return m_ClassData
        End Get
    End Property
    Friend ReadOnly m_ClassData As New List(Of CptTypeClasses)

    ''' <summary>
    ''' Reads the groups and their classes from the project database into m_LoadDataList, in the tables' order.
    ''' A failed query leaves the list empty.
    ''' </summary>
    Private Sub LoadClassData()
        m_ClassData.Clear()
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara("select b.cpttype, a.typename from pub_cpt_class a, pub_cpt_type b where b.id = a.pid order by b.id, a.id", ds, "") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            Dim typeName As String = row(0).ToString()
            Dim item As CptTypeClasses = m_ClassData.Find(Function(x) x.typeName = typeName)
            If item Is Nothing Then
                m_ClassData.Add(New CptTypeClasses With {.typeName = typeName, .className = row(1).ToString()})
            Else
                item.className &= "<" & row(1).ToString()
            End If
        Next
    End Sub
End Module

''' <summary>
''' One component group (typeName, e.g. 墙,栏板(杆)) and its classes joined by "&lt;" (className).
''' </summary>
Public Class CptTypeClasses
    Public typeName As String = ""
    Public className As String = ""
End Class
End Namespace
