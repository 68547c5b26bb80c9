' Reads a quota catalog, its quotas and their material contents from a SQLite file into in-memory
' collections and dictionaries. Connection must run first, because each loader that queries goes
' through the database object it creates. Disconnection releases that object again.
' GetAllRationCatalog fills a flat list that GetRationCatalogLevel1, Level2 and Level3 then split
' into a three-level tree; they must run in that order, since each level is chosen by looking up
' parentId in the previous level's dictionary. Each loader starts from a fresh container, so a
' repeat call discards earlier results. The last three classes are plain records filled by the
' loaders.
Imports System.Collections.Generic
Imports System.Data
''' <summary>
''' 定额数据
''' </summary>
Public Class RationDataClass
    ''' <summary>
    ''' Empty constructor: every field stays Nothing until m_filePath is assigned and the loaders
    ''' run.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' SQLite数据库文件地址
    ''' </summary>
    Public m_filePath As String

    ''' <summary>
    ''' 定额目录集合
    ''' </summary>
    Public m_colRationCatalog As Collection

    ''' <summary>
    ''' 定额目录字典（第一层） Key:id
    ''' </summary>
    Public m_dicRationCatalog1 As Dictionary(Of Integer, RationCatalog)

    ''' <summary>
    ''' 定额目录字典（第二层） Key:id
    ''' </summary>
    Public m_dicRationCatalog2 As Dictionary(Of Integer, RationCatalog)

    ''' <summary>
    ''' 定额目录字典（第三层）：Key:id
    ''' </summary>
    Public m_dicRationCatalog3 As Dictionary(Of Integer, RationCatalog)

    ''' <summary>
    ''' 定额集合 Key：定额目录Id
    ''' </summary>
    Public m_dicRation As Dictionary(Of Integer, Collection)

    ''' <summary>
    ''' 定额内容 Key: 定额Id
    ''' </summary>
    Public m_dicRationContent As Dictionary(Of Integer, Collection)

    ''' <summary>
    ''' SQLite数据库操作对象
    ''' </summary>
    Dim m_sqliteDbClass As SQLiteDbClass

    ''' <summary>
    ''' 数据库连接函数
    ''' </summary>
    Public Sub Connection()
        ' A new database object is created on every call. DbLogin is skipped when m_filePath is
        ' Nothing, empty or whitespace, so the path must be set before Connection is called.
        m_sqliteDbClass = New SQLiteDbClass()
        If Not String.IsNullOrWhiteSpace(m_filePath) Then
            m_sqliteDbClass.DbLogin(m_filePath, "394")
        End If
    End Sub

    ''' <summary>
    ''' 断开数据库连接函数
    ''' </summary>
    Public Sub Disconnection()
        ' Requires an earlier Connection. Setting the field to Nothing means any loader called
        ' after this point has no database object to query.
        m_sqliteDbClass.Dispose()
        m_sqliteDbClass = Nothing
    End Sub

    ''' <summary>
    ''' 获取数据库所有定额目录
    ''' </summary>
    Public Sub GetAllRationCatalog()
        ' The collection is replaced before the query runs. If the query yields no DataSet or no
        ' tables, the result is an empty collection rather than Nothing.
        m_colRationCatalog = New Collection
        Dim strSql As String = "select * from RationCatalog"
        Dim ds As DataSet = Nothing
        m_sqliteDbClass.QueryInterfacePara(strSql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim range As String = ""
                ' A row missing id or CatalogName is dropped entirely. A null ParentId becomes 0
                ' and a null Range becomes an empty string. Because of that 0, such a row can
                ' never be top level, which requires -1.
                If Not IsDBNull(dr("id")) AndAlso Not IsDBNull(dr("CatalogName")) Then
                    Dim id As Integer = dr("id")
                    Dim catalogName As String = dr("CatalogName")
                    Dim parentId As Integer = 0
                    If Not IsDBNull(dr("ParentId")) Then
                        parentId = dr("ParentId")
                    End If
                    If Not IsDBNull(dr("Range")) Then
                        range = dr("Range")
                    End If
                    Dim rationCatalog As New RationCatalog()
                    rationCatalog.id = id
                    rationCatalog.catalogName = catalogName
                    rationCatalog.parentId = parentId
                    rationCatalog.range = range
                    m_colRationCatalog.Add(rationCatalog)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取定额目录层级1： 字典，主键：Id
    ''' </summary>
    Public Sub GetRationCatalogLevel1()
        m_dicRationCatalog1 = New Dictionary(Of Integer, RationCatalog)
        ' With no catalog list loaded, level 1 ends up as an empty dictionary, and the later
        ' levels then stay empty too.
        If Me.m_colRationCatalog IsNot Nothing AndAlso Me.m_colRationCatalog.Count > 0 Then
            For Each value As RationCatalog In Me.m_colRationCatalog
                ' Only parentId -1 marks a top-level entry. When an id appears more than once, the
                ' first occurrence is kept and later ones are ignored.
                If value.parentId = -1 AndAlso Not Me.m_dicRationCatalog1.ContainsKey(value.id) Then
                    Me.m_dicRationCatalog1.Add(value.id, value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取定额目录层级2： 字典，主键：Id
    ''' </summary>
    Public Sub GetRationCatalogLevel2()
        m_dicRationCatalog2 = New Dictionary(Of Integer, RationCatalog)
        ' When level 1 is empty, this method leaves an empty dictionary instead of Nothing, so
        ' GetRationCatalogLevel3 also finds nothing.
        If Me.m_colRationCatalog IsNot Nothing AndAlso Me.m_colRationCatalog.Count > 0 AndAlso
                Me.m_dicRationCatalog1 IsNot Nothing AndAlso Me.m_dicRationCatalog1.Count > 0 Then
            For Each value As RationCatalog In Me.m_colRationCatalog
                ' Example: with {id 5, parentId -1} in level 1, the entry {id 12, parentId 5}
                ' lands here, and {id 40, parentId 12} is placed by the next method. An entry with
                ' parentId 40 is in none of the three dictionaries.
                If Me.m_dicRationCatalog1.ContainsKey(value.parentId) AndAlso Not Me.m_dicRationCatalog2.ContainsKey(value.id) Then
                    Me.m_dicRationCatalog2.Add(value.id, value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取定额目录层级3： 字典，主键：Id
    ''' </summary>
    Public Sub GetRationCatalogLevel3()
        m_dicRationCatalog3 = New Dictionary(Of Integer, RationCatalog)
        If Me.m_colRationCatalog IsNot Nothing AndAlso Me.m_colRationCatalog.Count > 0 AndAlso
                Me.m_dicRationCatalog2 IsNot Nothing AndAlso Me.m_dicRationCatalog2.Count > 0 Then
            For Each value As RationCatalog In Me.m_colRationCatalog
                ' The same parent lookup as level 2, one step down. Entries whose parent is not in
                ' level 2 are left out of this dictionary.
                If Me.m_dicRationCatalog2.ContainsKey(value.parentId) AndAlso Not Me.m_dicRationCatalog3.ContainsKey(value.id) Then
                    Me.m_dicRationCatalog3.Add(value.id, value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取Key为定额目录Id的定额集合
    ''' </summary>
    Public Sub GetRationKeyIsRationCatalogId()
        ' Quotas are grouped by catalog id, not by their own id. A catalog id with no quotas has
        ' no key at all, so callers must check ContainsKey before using Item.
        m_dicRation = New Dictionary(Of Integer, Collection)
        Dim strSql As String = "select * from Ration"
        Dim ds As DataSet = Nothing
        m_sqliteDbClass.QueryInterfacePara(strSql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Dim colRation As Collection = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim rationCatalogId As Integer = 0
                If Not IsDBNull(dr("RationCatalogId")) Then
                    rationCatalogId = dr("RationCatalogId")
                End If
                ' Rows whose RationCatalogId is null or 0 are skipped, and so are rows whose id is
                ' null or 0. A stored quota therefore always has a non-zero id and catalog id.
                If rationCatalogId <> 0 Then
                    Dim id As Integer = 0
                    If Not IsDBNull(dr("id")) Then
                        id = dr("id")
                    End If
                    If id <> 0 Then
                        ' Get-or-create: the first quota for a catalog id creates and registers
                        ' that catalog's collection. Later rows add to that same collection, so
                        ' each group keeps the row order the query returned.
                        If m_dicRation.ContainsKey(rationCatalogId) Then
                            colRation = m_dicRation.Item(rationCatalogId)
                        Else
                            colRation = New Collection
                            m_dicRation.Add(rationCatalogId, colRation)
                        End If
                        Dim bh As String = ""
                        Dim rationName As String = ""
                        Dim unit As String = ""
                        Dim workId As Integer = 0
                        ' Each text column falls back to an empty string when null, and WorkId
                        ' falls back to 0.
                        If Not IsDBNull(dr("bh")) Then
                            bh = dr("bh")
                        End If
                        If Not IsDBNull(dr("RationName")) Then
                            rationName = dr("RationName")
                        End If
                        If Not IsDBNull(dr("Unit")) Then
                            unit = dr("Unit")
                        End If
                        If Not IsDBNull(dr("RationCatalogId")) Then
                            rationCatalogId = dr("RationCatalogId")
                        End If
                        If Not IsDBNull(dr("WorkId")) Then
                            workId = dr("WorkId")
                        End If
                        Dim ration As New Ration()
                        ration.id = id
                        ration.bh = bh
                        ration.rationName = rationName
                        ration.unit = unit
                        ration.rationCatalogId = rationCatalogId
                        ration.workId = workId
                        colRation.Add(ration)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取定额内容
    ''' </summary> 
    Public Sub GetRationContent()
        ' Content rows are grouped by the quota id they belong to, which matches the id key used
        ' inside m_dicRation's quotas. A quota with no content rows has no key here.
        m_dicRationContent = New Dictionary(Of Integer, Collection)
        Dim strSql As String = "select * from RationContent"
        Dim ds As DataSet = Nothing
        m_sqliteDbClass.QueryInterfacePara(strSql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Dim colRationContent As Collection = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim rationId As Integer = 0
                If Not IsDBNull(dr("RationId")) Then
                    rationId = dr("RationId")
                End If
                ' Only a null or 0 RationId excludes a row. Unlike the quota loader, a null id
                ' does not drop the row; it is kept with id 0.
                If rationId <> 0 Then
                    ' The same get-or-create grouping as in GetRationKeyIsRationCatalogId. Because
                    ' colRationContent is reassigned on every row, it never carries over the
                    ' previous row's group.
                    If m_dicRationContent.ContainsKey(rationId) Then
                        colRationContent = m_dicRationContent.Item(rationId)
                    Else
                        colRationContent = New Collection
                        m_dicRationContent.Add(rationId, colRationContent)
                    End If

                    Dim id As Integer = 0
                    Dim matBH As String = ""
                    Dim matName As String = ""
                    Dim matUnit As String = ""
                    Dim matStander As String = ""
                    ' Numeric fields default to 0 when the column is null. A stored price or
                    ' conversion factor of 0 therefore cannot be told apart from a missing value.
                    Dim matPrice As Double = 0
                    Dim matCategory As String = ""
                    Dim matElem As String = ""
                    Dim matTransformUnit As Double = 0

                    If Not IsDBNull(dr("id")) Then
                        id = dr("id")
                    End If
                    If Not IsDBNull(dr("matBH")) Then
                        matBH = dr("matBH")
                    End If
                    If Not IsDBNull(dr("matName")) Then
                        matName = dr("matName")
                    End If
                    If Not IsDBNull(dr("matUnit")) Then
                        matUnit = dr("matUnit")
                    End If
                    If Not IsDBNull(dr("matStander")) Then
                        matStander = dr("matStander")
                    End If
                    If Not IsDBNull(dr("matPrice")) Then
                        matPrice = dr("matPrice")
                    End If
                    If Not IsDBNull(dr("matCategory")) Then
                        matCategory = dr("matCategory")
                    End If
                    If Not IsDBNull(dr("matElem")) Then
                        matElem = dr("matElem")
                    End If
                    If Not IsDBNull(dr("matTransformUnit")) Then
                        matTransformUnit = dr("matTransformUnit")
                    End If
                    Dim content As New RationContent
                    content.id = id
                    content.rationId = rationId
                    content.matBH = matBH
                    content.matName = matName
                    content.matUnit = matUnit
                    content.matStander = matStander
                    content.matPrice = matPrice
                    content.matCategory = matCategory
                    content.matElem = matElem
                    content.matTransformUnit = matTransformUnit
                    colRationContent.Add(content)
                End If
            Next
        End If
    End Sub

End Class
''' <summary>
''' 定额目录
''' </summary>
Public Class RationCatalog
    ''' <summary>
    ''' One catalog row. parentId -1 marks a top-level entry; 0 means the ParentId column was null
    ''' when GetAllRationCatalog loaded the row.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 目录Id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 目录名称
    ''' </summary>
    Public catalogName As String

    ''' <summary>
    ''' 父目录Id
    ''' </summary>
    Public parentId As Integer

    ''' <summary>
    ''' 描述
    ''' </summary>
    Public desc As String

    ''' <summary>
    ''' 专业范围
    ''' </summary>
    Public range As String

End Class
''' <summary>
''' 定额
''' </summary>
Public Class Ration
    ''' <summary>
    ''' One quota row, filed in m_dicRation under its rationCatalogId. The loader fills every field,
    ''' using an empty string or 0 when a column is null.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' 定额Id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 定额编号
    ''' </summary>
    Public bh As String

    ''' <summary>
    ''' 定额名称
    ''' </summary>
    Public rationName As String

    ''' <summary>
    ''' 计量单位
    ''' </summary>
    Public unit As String

    ''' <summary>
    ''' 定额目录Id
    ''' </summary>
    Public rationCatalogId As Integer

    ''' <summary>
    ''' 专业Id
    ''' </summary>
    Public workId As Integer

End Class
''' <summary>
''' 定额内容
''' </summary>
Public Class RationContent
    ''' <summary>
    ''' One material line of a quota, filed in m_dicRationContent under rationId, which the loader
    ''' keeps non-zero. Missing text columns are empty strings and missing numbers are 0.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' 定额内容Id
    ''' </summary>
    Public id As Integer

    ''' <summary>
    ''' 定额Id
    ''' </summary>
    Public rationId As Integer

    ''' <summary>
    ''' 材料编号
    ''' </summary>
    Public matBH As String

    ''' <summary>
    ''' 材料名称
    ''' </summary>
    Public matName As String

    ''' <summary>
    ''' 计量单位
    ''' </summary>
    Public matUnit As String

    ''' <summary>
    ''' 规格
    ''' </summary>
    Public matStander As String

    ''' <summary>
    ''' 价格
    ''' </summary>
    Public matPrice As Double

    ''' <summary>
    ''' 类别
    ''' </summary>
    Public matCategory As String


    ''' <summary>
    ''' 材质
    ''' </summary>
    Public matElem As String

    ''' <summary>
    ''' 到项目工程量折算系数
    ''' </summary>
    Public matTransformUnit As Double

End Class
