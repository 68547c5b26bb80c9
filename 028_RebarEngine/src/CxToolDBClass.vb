' Stores and reloads the rebar tool's data for a CAD element through the global g_db handle.
' Sections live in CxTool_PX, keyed by element id (eid), and their steel rows live in
' CxTool_Steel_Propterty, keyed by section (pid). CxTool_cjinfo and CxTool_gjinfo rows point both
' at a steel row (pid) and at a section (pxId), and CxTool_xdata and CxTool_PX_Range hold
' key/value rows and range lines. Most methods share the single g_db.SqlParameters collection:
' each clears it and refills it in the order of the ? placeholders before its statement, so calls
' must not interleave. New keys come from max(id)+1 lookups made just before an insert. Loading
' turns section rows into view objects and then fetches each view's steel rows, and clearing
' deletes child tables before parents.
Imports CadLib
Imports DataStructureLib
Imports RebarEngine.CxTool
Imports System.Windows.Forms

''' <summary>
''' Holds no state of its own; everything lives in the database reached through
''' SqlDbOperating.SqlPublicModule.g_db, so results depend on whatever that shared handle is
''' connected to.
''' </summary>
Public Class CxToolDBClass
    ''' <summary>
    ''' 是否有需要加载的筋和断面
    ''' </summary>
    ''' <returns>返回true有需要加载的断面及筋</returns>
    ''' <remarks></remarks>
    Public Shared Function HasDbCxViews(eleId As Integer) As Boolean
        ' Uses the same query as LoadDbCxViews but only tests whether any CxTool_PX row carries
        ' this eid, so it answers without building views or reading the steel table.
        Dim sqlStr As String = "select * from CxTool_PX where  eid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        ' The single value fills the lone ?; clearing first stops parameters left by an earlier
        ' call on the shared g_db from shifting into this statement.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eleId, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        Dim reLst As New List(Of CxView)

        ' A failed query gives False, the same answer as an element with no sections, so a caller
        ' cannot tell the two apart from this result.
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "") Then
            Return False
        End If

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds every stored view of an element: each CxTool_PX row with this eid goes through
    ''' GetCuttingPlane, then the view's own id is used as pid to fetch its steel rows. Returns an
    ''' empty list, never Nothing, when the query fails or the element has no sections.
    ''' </summary>
    Public Shared Function LoadDbCxViews(eleId As Integer) As List(Of CxView)
        Dim sqlStr As String = "select * from CxTool_PX where  eid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eleId, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        Dim reLst As New List(Of CxView)

        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "") Then
            Return reLst
        End If

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

                Dim rowA As DataRow = ds.Tables(0).Rows(i)
                ' A row for which GetCuttingPlane returns Nothing is left out, and the loop moves
                ' on to the next section row.
                Dim cutView As CxView = GetCuttingPlane(rowA)
                If cutView Is Nothing Then
                    Continue For
                Else
                    ' Must follow GetCuttingPlane because the steel rows are found through
                    ' cutView.Id, the CxTool_PX key read from the row. This inner query clears and
                    ' reuses the shared parameters, which is harmless here only because the outer
                    ' loop walks the already filled ds.
                    Dim rebars As List(Of CxToolRebar) = CxToolDBClass.Load_CxTool_Steel_Propterty(cutView.Id)
                    ' A view with no steel rows is still passed an empty list rather than Nothing,
                    ' since Load_CxTool_Steel_Propterty always returns a list.
                    cutView.InitListRebar(rebars)
                    reLst.Add(cutView)
                End If
            Next
            Return reLst
        End If
    End Function

#Region "CxTool_PX表"
    ''' <summary>
    ''' 获得CxTool_PX表的下一个id
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Get_CxTool_PX_NextID() As Integer
        ' Next key for CxTool_PX is one above the largest id in the whole table, e.g. max(id) 12
        ' gives 13; on an empty table max returns NULL and the method returns 1.
        Dim sqlStr As String = "select max(id) from CxTool_PX"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing

        ' The Boolean result is not checked; the outcome is judged only from ds in the test below.
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If

        Dim nextId As Integer = CInt(ds.Tables(0).Rows(0)(0)) + 1
        Return nextId
    End Function
    ''' <summary>
    ''' 添加到设置断面表
    ''' </summary>
    ''' <param name="id">自增的主键</param>
    ''' <param name="eleID">构件的实体Id</param>
    ''' <param name="name">主屏，主梁名称</param>
    ''' <param name="isOverLook">是否是平面视图</param>
    ''' <param name="x1">top刚</param>
    ''' <param name="y1">bottom刚</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Add_CxTool_PX(id As Integer, eleID As Integer, name As String, isOverLook As Integer, x1 As Double, y1 As Double) As Boolean
        ' eleID goes through ToString and back to Integer by implicit conversion, so realEleID
        ' holds the same number as eleID.
        Dim realEleID As Integer = eleID.ToString
        ' This form writes only id, name, eid, isOverLook, x1 and y1, leaving x2 and y2 out of the
        ' statement. It fits plane views, for which GetCuttingPlane reads x1 back as TopLevel and
        ' y1 as BottonLevel.
        Dim sqlStr As String = "insert into CxTool_PX(id,name,eid,isOverLook,x1,y1) values(?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        ' Values are added in the order of the column list in the SQL text (id, name, eid, ...),
        ' not in the method's argument order; reordering the Add calls would put values into the
        ' wrong columns.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(realEleID, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isOverLook, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        ' Returns ExecSQLPara's result. The id is the row's primary key and comes from the caller,
        ' e.g. from Get_CxTool_PX_NextID, so it must not already be in use.
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "添加失败", CommandType.Text)
        Return b
    End Function
    ''' <summary>
    ''' 添加到设置断面表
    ''' </summary>
    ''' <param name="id">自增的主键</param>
    ''' <param name="eleID">构件的实体Id</param>
    ''' <param name="x1">矩形的起始X</param>
    ''' <param name="y1">矩形的起始Y</param>
    ''' <param name="x2">矩形的终止X</param>
    ''' <param name="y2">矩形的终止Y</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Add_CxTool_PX(id As Integer, eleID As Integer, x1 As Double, y1 As Double, x2 As Double, y2 As Double, name As String, isOverLook As Integer) As Boolean
        Dim realEleID As Integer = eleID.ToString
        ' Eight-column form for views defined by two points: GetCuttingPlane reads (x1,y1) and
        ' (x2,y2) back as Pt1 and Pt2 when isOverLook is 0 or 3. The argument order differs from
        ' the six-argument overload, with coordinates before name and isOverLook, while the Add
        ' calls follow the SQL column list.
        Dim sqlStr As String = "insert into CxTool_PX(id,eid,x1,y1,x2,y2,name,isOverLook) values(?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(realEleID, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x2, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y2, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isOverLook, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "添加失败", CommandType.Text)
        Return b
    End Function
    ''' <summary>
    ''' 得到剖面图
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCuttingPlane(row As DataRow) As CxView
        Dim cutView As CxView = Nothing
        Dim id As Integer = row("id") '//主键,唯一
        Dim isOverLook As Integer = CInt(row("isOverLook")) '//是否是平面视图
        Dim name As String = CStr(row("name").ToString) '//主筋主梁
        ' isOverLook picks the view type: 0 builds a CutView and 3 an AssistView, both from the
        ' points (x1,y1) and (x2,y2), while 1 builds a PlaneView from the two levels. For example,
        ' a row with isOverLook 1, x1 3.5 and y1 -0.2 gives TopLevel 3.5 and BottonLevel -0.2.
        Select Case isOverLook
            Case 0
                Dim cutplane As New CutView()
                Dim pt1 As New PointDouble(CDbl(row("x1")), CDbl(row("y1")))
                Dim pt2 As New PointDouble(CDbl(row("x2")), CDbl(row("y2")))
                cutplane.Pt1 = pt1
                cutplane.Pt2 = pt2
                cutView = cutplane
            Case 1
                Dim plane As New PlaneView()
                If row("x1") Is Nothing OrElse row("y1") Is Nothing Then
                    Return cutView
                End If
                plane.TopLevel = CDbl(row("x1"))
                plane.BottonLevel = CDbl(row("y1"))
                cutView = plane
            Case 3
                Dim cutplane As New AssistView()
                Dim pt1 As New PointDouble(CDbl(row("x1")), CDbl(row("y1")))
                Dim pt2 As New PointDouble(CDbl(row("x2")), CDbl(row("y2")))
                cutplane.Pt1 = pt1
                cutplane.Pt2 = pt2
                cutView = cutplane
            Case Else
                '//目前没有其他类型的剖面图
        End Select

        ' Name and Id are set after the Select so every built view type gets them the same way;
        ' this Id is what LoadDbCxViews then uses as pid for the steel rows.
        cutView.Name = name
        cutView.Id = id

        Return cutView
    End Function
    ''' <summary>
    ''' Updates one column of one section row. A ? parameter can only stand for a value, so the
    ''' column name is spliced into the SQL text and must pass IsSafeColumnName first; a rejected
    ''' name returns False without running anything. Arguments are (id, column, value), unlike
    ''' Update_CxTool_Steel_Propterty, which takes (id, value, column).
    ''' </summary>
    Public Shared Function Update_CxTool_PX(id As Integer, column As String, value As String) As Boolean
        If Not IsSafeColumnName(column) Then
            Return False
        End If
        Dim sqlStr As String = "update CxTool_PX set " & column & "=? where id=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        ' Value first and id second, matching "set column=? where id=?"; the value is always
        ' passed as a String whatever the column's type.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "更新失败", CommandType.Text)
        Return b
    End Function
    Public Shared Function Delete_CxTool_PX(id As Integer) As Boolean
        ' Removes only the CxTool_PX row itself. Its steel, cjinfo and gjinfo rows stay unless
        ' they are removed separately, as ClearingSingleRebarTool does before calling this.
        Dim sqlStr As String = "delete from CxTool_PX where id=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function

    Public Shared Function Delete_CxTool_PX_ByEid(eid As Integer) As Boolean
        ' Removes every section of an element. ClearingRebarTool calls this last, because its
        ' other eid-based deletes find their rows through CxTool_PX by subquery.
        Dim sqlStr As String = "delete from CxTool_PX where eid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
#End Region

#Region "CxTool_Steel_Propterty表"
    ''' <summary>
    ''' 加载CxTool_Steel_Propterty钢筋的属性 - 返回DB属性
    ''' </summary>
    ''' <param name="dr">传入的表行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load_CxTool_Steel_ProptertyAsDb(dr As DataRow) As DbPropertyArray
        ' Turns one steel row into name/value pairs: column names are lower-cased, values are
        ' trimmed, and blank values are skipped. For example, a column "Name" holding " A1 " is
        ' added as ("name", "A1"), while a DBNull, whose ToString is empty, or an all-space value
        ' adds nothing.
        Dim dbParm As New DbPropertyArray
        For Each dc As DataColumn In dr.Table.Columns
            Dim c As String = dc.ColumnName.ToLower
            Dim v As String = dr(dc.ColumnName).ToString.Trim
            If IsDBNull(v) OrElse String.IsNullOrWhiteSpace(v) Then
                Continue For
            End If
            dbParm.Add(c, v)
        Next

        Return dbParm
    End Function
    ''' <summary>
    ''' 加载CxTool_Steel_Propterty钢筋的属性
    ''' </summary>
    ''' <param name="pid">属于哪个剖面图的筋的Id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load_CxTool_Steel_Propterty(pid As Integer) As List(Of CxToolRebar)

        ' pid is the CxTool_PX id of the owning section, as LoadDbCxViews passes it. Each row
        ' becomes a CxToolRebar through CxToolRebar.CreateByDb, and an empty list comes back on
        ' query failure or when the section has no steel rows.
        Dim sqlStr As String = "select * from CxTool_Steel_Propterty where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        Dim reLst As New List(Of CxToolRebar)

        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "") Then
            Return reLst
        End If

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim rebar As CxToolRebar = CxToolRebar.CreateByDb(dr)
                reLst.Add(rebar)
            Next
            Return reLst
        End If
    End Function
    ''' <summary>
    ''' Unlike the pid loader, this returns the raw DataTable, and it returns Nothing rather than an
    ''' empty table when the query fails or no row has this id, so callers must test for Nothing.
    ''' </summary>
    Public Shared Function Load_CxTool_Steel_Propterty_ById(id As Integer) As DataTable
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = "select * from CxTool_Steel_Propterty where id=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        If Not SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "") Then
            Return Nothing
        End If
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return Nothing
        Else
            Return ds.Tables(0)
        End If
    End Function
    Public Shared Function Delete_CxTool_Steel_Propterty(pid As Integer) As Boolean
        ' Deletes every steel row of one section, because pid holds the section id; the cjinfo and
        ' gjinfo rows that point at those steel rows are not touched here.
        Dim sqlStr As String = "delete from CxTool_Steel_Propterty where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' Finds its rows through a subquery on CxTool_PX, so it only matches while the element's
    ''' section rows still exist; ClearingRebarTool therefore calls it before
    ''' Delete_CxTool_PX_ByEid.
    ''' </summary>
    Private Shared Function Delete_CxTool_Steel_Property_ByEid(eid As Integer) As Boolean
        '//根据对象的Id，删除所有属于当前对象的筋信息
        Dim sqlStr As String = "delete from CxTool_Steel_Propterty where pid in (select id from CxTool_PX where eid=?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' 删除跟id相同的属性
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Delete_CxTool_Steel_Propterty_byId(id As Integer) As Boolean
        ' Removes a single steel row by its own id. Insert_CxTool_Steel_Propterty(cxRebar) calls
        ' this first, so saving an existing rebar replaces its row instead of adding a second one.
        Dim sqlStr As String = "delete from CxTool_Steel_Propterty where id=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' Returns max(id)+1 rather than the maximum itself, e.g. 41 when the largest stored id is 40,
    ''' or 1 for an empty table.
    ''' </summary>
    Public Shared Function Get_CxTool_Steel_Propterty_MaxId() As Integer
        Dim sqlStr As String = "select max(id) from CxTool_Steel_Propterty"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing

        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If

        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' 插入设置信息
    ''' </summary>
    ''' <param name="cxRebar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Insert_CxTool_Steel_Propterty(cxRebar As CxToolRebar) As Boolean
        ' Delete-then-insert makes this a replace. The delete's result is ignored, so a rebar with
        ' no stored row is simply inserted. The two statements run as separate calls, so if the
        ' insert fails, the old row has already been removed.
        Delete_CxTool_Steel_Propterty_byId(cxRebar.Id)
        ' There is no column list, so the 22 values must follow the table's own column order: pid,
        ' id, name and the rest exactly as added below. A change to the table's columns needs a
        ' matching change to the placeholder count and to the Add sequence.
        Dim sqlStr As String = "insert into CxTool_Steel_Propterty  values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.Id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.Name, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.gjxx, Nothing, Nothing, Nothing)
        ' gjlx is converted to a String before it is stored.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(CStr(cxRebar.gjlx), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.bzfs, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.qbjl, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.djfs, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.jsjd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.sHook, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.eHook, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.ColorID, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.ShowGraphy, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cxRebar.RangeView, Nothing, Nothing, Nothing)

        ' Each of the last eight string fields is replaced by an empty string when it is Nothing,
        ' so these eight columns always receive a string value.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.qdyscd Is Nothing, "", cxRebar.qdyscd), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.zdyscd Is Nothing, "", cxRebar.zdyscd), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.qdysfx Is Nothing, "", cxRebar.qdysfx), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.zdysfx Is Nothing, "", cxRebar.zdysfx), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.qdwzcd Is Nothing, "", cxRebar.qdwzcd), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.zdwzcd Is Nothing, "", cxRebar.zdwzcd), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.qdwzfx Is Nothing, "", cxRebar.qdwzfx), Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(If(cxRebar.zdwzfx Is Nothing, "", cxRebar.zdwzfx), Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)
    End Function
    Public Shared Function Insert_CxTool_Steel_Propterty(pid As Integer, id As Integer, gjmc As String, gjxx As String, gjlx As String, bzfs As String, qbjl As String, djfs As String, jsjd As String,
                                                         shook As String, ehook As String, colorID As String, showGraphy As String, rangeView As String, qdyscd As String, zdyscd As String,
                                                         qdysfx As String, zdysfx As String, qdwzcd As String, zdwzcd As String, qdwzfx As String, zdwzfx As String) As Boolean
        ' Field-by-field form of the same 22-value insert. Unlike the CxToolRebar overload, it
        ' neither deletes an existing row with this id first nor replaces Nothing with empty
        ' strings, so the caller must supply an unused id and every value.
        Dim sqlStr As String = "insert into CxTool_Steel_Propterty  values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjmc, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjxx, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjlx, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(bzfs, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(qbjl, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(djfs, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(jsjd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(shook, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ehook, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(colorID, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(showGraphy, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeView, Nothing, Nothing, Nothing)

        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(qdyscd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(zdyscd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(qdysfx, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(zdysfx, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(qdwzcd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(zdwzcd, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(qdwzfx, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(zdwzfx, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)
    End Function
    ''' <summary>
    ''' 批量更新到钢筋信息表
    ''' 更新设置信息
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Update_CxTool_Steel_Propterty(id As Integer, value As String, column As String) As Boolean
        ' The column must pass IsSafeColumnName before it is concatenated into the SQL; otherwise
        ' False is returned and no statement runs.
        If Not IsSafeColumnName(column) Then
            Return False
        End If
        Dim sqlStr As String = "update CxTool_Steel_Propterty set " & column & "=? where id=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "更新失败", CommandType.Text)
        Return b
    End Function
#End Region

#Region "cjinfo表"
    ''' <summary>
    ''' In CxTool_cjinfo, pid refers to a CxTool_Steel_Propterty id, as the eid-based subquery below
    ''' shows, so this removes the rows of one steel entry; Delete_CxTool_cjinfo_ByPx removes rows
    ''' by section instead.
    ''' </summary>
    Private Shared Function Delete_CxTool_cjinfo(pid As Integer) As Boolean
        Dim sqlStr As String = "delete from CxTool_cjinfo where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    Private Shared Function Delete_CxTool_cjinfo_ByPx(pxId As Integer) As Boolean
        Dim sqlStr As String = "delete from CxTool_cjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    Private Shared Function Delete_CxTool_cjinfo_ByEid(eid As Integer) As Boolean
        ' Walks two levels of subquery, from element to sections to steel rows, so it only matches
        ' while those parent rows exist; this is why ClearingRebarTool runs it first.
        Dim sqlStr As String = "delete from CxTool_cjinfo where pid in (select id from CxTool_Steel_Propterty where pid in (select id from CxTool_PX where eid=?))"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function

    Public Shared Function Load_CxTool_cjinfo_pId(pid As Integer) As List(Of CxToolPointRebar)

        ' Returns every cjinfo row of one steel entry. The Boolean from QueryInterfacePara is not
        ' checked, so a failed query and an empty result both give an empty list.
        Dim sqlStr As String = "select * from CxTool_cjinfo where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "")
        Dim reLst As New List(Of CxToolPointRebar)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim cjinfo As CxToolPointRebar = CreateCxToolCjinfo(dr)
                reLst.Add(cjinfo)
            Next

            Return reLst
        End If
    End Function

    Public Shared Function Load_CxTool_cjinfo_pxId(pxid As Integer) As List(Of CxToolPointRebar)

        ' Same as Load_CxTool_cjinfo_pId, but it selects by the owning section (pxId), so the rows
        ' of all that section's steel entries come back together.
        Dim sqlStr As String = "select * from CxTool_cjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxid, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "")
        Dim reLst As New List(Of CxToolPointRebar)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim cjinfo As CxToolPointRebar = CreateCxToolCjinfo(dr)
                reLst.Add(cjinfo)
            Next

            Return reLst
        End If
    End Function

    Public Shared Function CreateCxToolCjinfo(cjDr As DataRow) As CxToolPointRebar
        ' These columns are converted by implicit conversion with no DBNull check, so they must
        ' hold values; only radius is allowed to be null.
        Dim id As Integer = cjDr("id")
        Dim linexh As String = cjDr("linexh").ToString
        Dim dfb As Double = cjDr("dfb")
        Dim isjj As Integer = cjDr("isjj")
        Dim linexh1 As String = cjDr("linexh1").ToString
        Dim dfb1 As Double = cjDr("dfb1")
        Dim ratio As Double = cjDr("ratio")
        Dim isShow As Integer = cjDr("isShow")
        If cjDr("pid") = "" Then
            cjDr("pid") = 0
        End If

        Dim sPid As Integer = cjDr("pid")
        Dim pxId As Integer = cjDr("pxId")

        Dim r As Integer = 0
        ' A null radius becomes 0 here, while new rows written by Insert_CxTool_cjinfo get Radius
        ' 10 unless the caller passes another value.
        If Not IsDBNull(cjDr("radius")) Then
            r = cjDr("radius")
        End If

        ' Caption fields go into cj.cjCaption, while the keys id, Pid and PxId and the radius R
        ' are set on the object itself. These are the same fields that the CxToolPointRebar
        ' overload of Insert_CxTool_cjinfo writes back.
        Dim cj As New CxToolPointRebar()
        cj.cjCaption.linexh = linexh
        cj.cjCaption.dfb = dfb
        cj.cjCaption.linexh1 = linexh1
        cj.cjCaption.dfb1 = dfb1
        cj.cjCaption.ratio = ratio
        cj.cjCaption.isShow = isShow
        cj.cjCaption.isjj = isjj
        cj.id = id
        cj.Pid = sPid
        cj.PxId = pxId
        cj.R = r
        Return cj
    End Function

    ''' <summary>
    ''' pid arrives as a String and is stored as given, while pxId is an Integer and also selects
    ''' the per-section id sequence.
    ''' </summary>
    Public Shared Function Insert_CxTool_cjinfo(pid As String, pxId As Integer, lineXh As String, dfb As Double, isJJ As Integer, lineXh1 As String,
                                           dfb1 As Double, ratio As Double, isShow As Integer, Optional ByVal Radius As Integer = 10) As Integer
        ' The id comes from the section's own numbering and is what the caller receives when the
        ' insert succeeds. A failed insert returns 0, which is never a generated id.
        Dim id As Integer = Get_CxTool_cjinfo_NextID(pxId)
        ' Thirteen positional values with no column list: id, then the seven caption fields, pid
        ' and pxId, a fixed 0 and an empty string, and the radius last. Their order must match the
        ' table's columns.
        Dim sqlStr As String = "insert into CxTool_cjinfo values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(lineXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(dfb, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isJJ, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(lineXh1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(dfb1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ratio, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isShow, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        ' The 11th and 12th values are 0 and an empty string in all three cjinfo inserts in this
        ' class, and CreateCxToolCjinfo does not read those columns back.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Radius, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)
        If Not b Then
            Return 0
        End If

        Return id
    End Function

    ''' <summary>
    ''' Same insert with a caller-chosen id, so no next-id query is made. The function is declared
    ''' Integer but returns the Boolean b, which VB converts to -1 on success and 0 on failure.
    ''' </summary>
    Public Shared Function Insert_CxTool_cjinfo1(id As Integer, pid As String, pxId As Integer, lineXh As String, dfb As Double, isJJ As Integer, lineXh1 As String,
                                       dfb1 As Double, ratio As Double, isShow As Integer, Optional ByVal Radius As Integer = 10) As Integer
        Dim sqlStr As String = "insert into CxTool_cjinfo values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(lineXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(dfb, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isJJ, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(lineXh1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(dfb1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ratio, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(isShow, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Radius, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)

        Return b
    End Function

    ''' <summary>
    ''' Writes a CxToolPointRebar with its own id instead of generating one. The returned value is
    ''' cjInfo.id whatever ExecSQLPara reports in b.
    ''' </summary>
    Public Shared Function Insert_CxTool_cjinfo(cjInfo As CxToolPointRebar) As Integer
        Dim id As Integer = cjInfo.id
        Dim sqlStr As String = "insert into CxTool_cjinfo values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.linexh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.dfb, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.isjj, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.linexh1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.dfb1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.ratio, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.cjCaption.isShow, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.Pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.PxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjInfo.R, Nothing, Nothing, Nothing)
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)

        Return id
    End Function


    Public Shared Function Get_CxTool_cjinfo_NextID(pxId As Integer) As Integer
        ' Ids in CxTool_cjinfo are numbered per section, because the maximum is taken only over
        ' rows with this pxId. For example, if section 5 holds ids 1 to 4 and section 6 holds 1 to
        ' 9, the next id for section 5 is 5, and a section with no rows starts at 1; id alone
        ' therefore does not identify a row across sections.
        Dim sqlStr As String = "select max(id) from CxTool_cjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing

        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If

        Dim nextId As Integer = CInt(ds.Tables(0).Rows(0)(0)) + 1
        Return nextId
    End Function

#End Region

#Region "gjinfo表"

    ''' <summary>
    ''' Removes the gjinfo rows of one steel entry, because pid is a CxTool_Steel_Propterty id, as
    ''' the eid subquery below shows.
    ''' </summary>
    Private Shared Function Delete_CxTool_gjinfo(pid As Integer) As Boolean
        Dim sqlStr As String = "delete from CxTool_gjinfo where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' 根据PXId删除gjinfo数据
    ''' <para>可用于更新gjinfo数据：先全部删除再添加！</para>
    ''' </summary>
    ''' <param name="pxId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Delete_CxTool_gjinfo_ByPx(pxId As Integer) As Boolean
        Dim sqlStr As String = "delete from CxTool_gjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    Private Shared Function Delete_CxTool_gjinfo_ByEid(eid As Integer) As Boolean
        ' Same two-level subquery as Delete_CxTool_cjinfo_ByEid; it must run before the steel and
        ' section rows are deleted, or it finds nothing to remove.
        Dim sqlStr As String = "delete from CxTool_gjinfo where pid in (select id from CxTool_Steel_Propterty where pid in (select id from CxTool_PX where eid=?))"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(eid, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    Public Shared Function Load_CxTool_gjinfo_pId(pId As Integer) As List(Of CxToolHoopRebar)

        ' Returns the gjinfo rows of one steel entry as CxToolHoopRebar objects; a failed query or
        ' no rows gives an empty list.
        Dim sqlStr As String = "select * from CxTool_gjinfo where pid=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pId, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "")
        Dim reLst As New List(Of CxToolHoopRebar)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim gjRebar As CxToolHoopRebar = CreateCxToolGjinfo(dr)
                If gjRebar Is Nothing Then
                    Continue For
                Else
                    reLst.Add(gjRebar)
                End If
            Next
            Return reLst
        End If
    End Function

    Public Shared Function Load_CxTool_gjinfo_pxId(pxId As Integer) As List(Of CxToolHoopRebar)

        ' Selects by section instead, so the hoop rows of every steel entry in that section come
        ' back together.
        Dim sqlStr As String = "select * from CxTool_gjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "")
        Dim reLst As New List(Of CxToolHoopRebar)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return reLst
        Else

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim gjRebar As CxToolHoopRebar = CreateCxToolGjinfo(dr)
                If gjRebar Is Nothing Then
                    Continue For
                Else
                    reLst.Add(gjRebar)
                End If
            Next
            Return reLst
        End If
    End Function
    ''' <summary>
    ''' Copies columns by name into a new CxToolHoopRebar, passing each value through its string
    ''' form. An empty pid, which is also what a DBNull gives, is stored as 0.
    ''' </summary>
    Private Shared Function CreateCxToolGjinfo(gjDr As DataRow) As CxToolHoopRebar

        Dim gjRebar As New CxToolHoopRebar()

        gjRebar.cjxh = gjDr("cjxh").ToString

        If gjDr("pid").ToString = "" Then
            gjRebar.Pid = 0
        Else
            gjRebar.Pid = gjDr("pid").ToString
        End If

        gjRebar.PxId = gjDr("pxId").ToString
        gjRebar.id = gjDr("id").ToString
        gjRebar.BeginXh = gjDr("beginCjxh").ToString
        gjRebar.EndXh = gjDr("endCjxh").ToString

        Return gjRebar
    End Function
    ''' <summary>
    ''' Writes a hoop row. An id of 0 is replaced by the next per-section id from
    ''' Get_CxTool_gjinfo_NextID, but that id is not written back to gjInfo. The result is
    ''' ExecSQLPara's Boolean, returned as Object.
    ''' </summary>
    Public Shared Function Insert_CxTool_gjinfo(gjInfo As CxToolHoopRebar) As Object
        Dim id As Integer = gjInfo.id
        If id = 0 Then
            id = Get_CxTool_gjinfo_NextID(gjInfo.PxId)
        End If
        ' Eight values with no column list: id, cjxh, BeginXh, EndXh, Pid and PxId, then 0 and an
        ' empty string in the two positions that the other overload fills from showGraphy and
        ' rangeView.
        Dim sqlStr As String = "insert into CxTool_gjinfo values(?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjInfo.cjxh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjInfo.BeginXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjInfo.EndXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjInfo.Pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(gjInfo.PxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function

    ''' <summary>
    ''' The caller supplies every value including id, so no next-id lookup is made; showGraphy and
    ''' rangeView fill the last two columns.
    ''' </summary>
    Public Shared Function Insert_CxTool_gjinfo(id As Integer, cjxh As String, BeginXh As String, EndXh As String, Pid As String, PxId As Integer, showGraphy As String, rangeView As String) As Object
        Dim sqlStr As String = "insert into CxTool_gjinfo values(?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(cjxh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(BeginXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(EndXh, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Pid, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(PxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(showGraphy, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeView, Nothing, Nothing, Nothing)
        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function

    Public Shared Function Get_CxTool_gjinfo_NextID(pxId As Integer) As Integer
        ' Per-section numbering as for cjinfo: max(id)+1 among rows with this pxId, or 1 when the
        ' section has none.
        Dim sqlStr As String = "select max(id) from CxTool_gjinfo where pxId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing

        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If

        Dim nextId As Integer = CInt(ds.Tables(0).Rows(0)(0)) + 1
        Return nextId
    End Function

#End Region

    ''' <summary>
    ''' 清理所选实体的所有数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ClearingRebarTool(eid As Integer)
        ' Order matters. The cjinfo and gjinfo deletes find their rows through
        ' CxTool_Steel_Propterty and CxTool_PX, and the steel delete through CxTool_PX, so each
        ' must run while its parent rows still exist; deleting CxTool_PX first would leave the
        ' child rows behind. Each delete runs on its own, and its result is not checked.
        Delete_CxTool_cjinfo_ByEid(eid)
        Delete_CxTool_gjinfo_ByEid(eid)
        Delete_CxTool_Steel_Property_ByEid(eid)
        Delete_CxTool_PX_ByEid(eid)
    End Sub

    ''' <summary>
    ''' 根据剖面Id清理DB中的数据
    ''' </summary>
    ''' <param name="pxId">剖面Id</param>
    ''' <remarks></remarks>
    Public Shared Sub ClearingSingleRebarTool(pxId As Integer)
        ' Clears one section. The cjinfo and gjinfo deletes here filter directly on pxId, and the
        ' steel delete on pid equal to the section id, so unlike ClearingRebarTool they do not
        ' depend on the section row; that row is removed last.
        Delete_CxTool_cjinfo_ByPx(pxId)
        Delete_CxTool_gjinfo_ByPx(pxId)
        Delete_CxTool_Steel_Propterty(pxId)
        Delete_CxTool_PX(pxId)
    End Sub
    ''' <summary>
    ''' Removes only a section's cjinfo and gjinfo rows and keeps the section and its steel rows,
    ''' e.g. before a fresh set is written with the insert methods, as the note on
    ''' Delete_CxTool_gjinfo_ByPx describes.
    ''' </summary>
    Public Shared Sub ClearingCutPlaneDbDate(pxId As Integer)
        Delete_CxTool_cjinfo_ByPx(pxId)
        Delete_CxTool_gjinfo_ByPx(pxId)
    End Sub

    ''' <summary>
    ''' 根据pid清理DB中的数据
    ''' </summary>
    ''' <param name="id">剖面筋的CDb主键</param>
    ''' <remarks></remarks>
    Public Shared Sub ClearingSingleRebar(id As Integer)
        ' id is a CxTool_Steel_Propterty id, matched against the pid column of both child tables;
        ' the steel row itself is kept.
        Delete_CxTool_cjinfo(id)
        Delete_CxTool_gjinfo(id)
    End Sub

    ''' <summary>
    ''' Inserts one key/value row under a new table-wide id from Get_CxTool_xdata_NextID, in the
    ''' column order id, CategoryId, ObjectId, Name, Value, Remark. CategoryId is a String here,
    ''' while Get_CxTool_xdata and Delete_CxTool_xdata take it as Integer.
    ''' </summary>
    Public Shared Function Insert_CxTool_xdata(CategoryId As String, ObjectId As Integer, Name As String, Value As String, Remark As String) As Boolean
        Dim id As Integer = Get_CxTool_xdata_NextID()
        Dim sqlStr As String = "insert into CxTool_xdata values(?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(CategoryId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(ObjectId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Name, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Value, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(Remark, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "插入失败", CommandType.Text)
    End Function


    ''' <summary>
    ''' Upsert keyed on the object's Id. An Id of -1 marks a property not yet stored: it is inserted
    ''' under a new id, and only if the insert succeeds does SetDbId record that id, so the next
    ''' call updates instead of inserting again. Any other id updates only the value column and
    ''' leaves name, remark, category and object as stored.
    ''' </summary>
    Public Shared Function Update_CxTool_xdata(xdata As CxToolXdataProperty) As Boolean
        Dim id As Integer = xdata.Id
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If id = -1 Then
            id = Get_CxTool_xdata_NextID()
            Dim sqlStr1 As String = "insert into CxTool_xdata values(?,?,?,?,?,?)"
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.CategoryId, Nothing, Nothing, Nothing)
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.ObjectId, Nothing, Nothing, Nothing)
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.Name, Nothing, Nothing, Nothing)
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.Value, Nothing, Nothing, Nothing)
            ' A Nothing remark is stored as an empty string; Get_CxTool_xdata later reads Remark
            ' straight into a String.
            If xdata.Remark Is Nothing Then
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
            Else
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.Remark, Nothing, Nothing, Nothing)
            End If

            Dim bb As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr1, True, "插入失败", CommandType.Text)
            If bb Then
                xdata.SetDbId(id)
            End If
            Return bb
        Else
            Dim sqlStr As String = "update CxTool_xdata set value=?  where id=?"
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(xdata.Value, Nothing, Nothing, Nothing)
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
            Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "更新失败", CommandType.Text)
        End If
    End Function

    Public Shared Function Get_CxTool_xdata_NextID() As Integer
        ' Table-wide numbering: max(id)+1 over all CxTool_xdata rows, or 1 when the table is
        ' empty.
        Dim sqlStr As String = "select max(id) from CxTool_xdata "
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Dim nextId As Integer = CInt(ds.Tables(0).Rows(0)(0)) + 1
        Return nextId
    End Function
    ''' <summary>
    ''' Returns all rows for one category and object as CxToolXdataProperty objects, in query order.
    ''' No row-count test is needed, because an empty table just makes the loop run zero times.
    ''' </summary>
    Public Shared Function Get_CxTool_xdata(categoryId As Integer, objectId As Integer) As List(Of CxToolXdataProperty)
        Dim sqlStr As String = "select * from CxTool_xdata where categoryId=? and objectId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(categoryId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(objectId, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        Dim reLst As New List(Of CxToolXdataProperty)
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then
            Return reLst
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim dr As DataRow = ds.Tables(0).Rows(i)
            ' Values are assigned by implicit conversion from the row's objects, so Name, Value
            ' and Remark must be non-null for the String conversions to succeed.
            Dim id As Integer = dr("id")
            Dim cId As Integer = dr("categoryId")
            Dim oId As Integer = dr("objectId")
            Dim name As String = dr("Name")
            Dim value As String = dr("Value")
            Dim remark As String = dr("Remark")
            Dim xdata As New CxToolXdataProperty(id, cId, oId, name, value, remark)
            reLst.Add(xdata)
        Next
        Return reLst
    End Function

    Public Shared Function Delete_CxTool_xdata(categoryId As Integer, objectId As Integer) As Boolean
        ' Removes every xdata row for the category and object pair, so all named values of that
        ' object in that category go at once.
        Dim sqlStr As String = "delete from CxTool_xdata where categoryId=? and objectId=?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(categoryId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(objectId, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "更新失败", CommandType.Text)
    End Function

#Region "CxTool_PX_Range表"

    ''' <summary>
    ''' 返回下一个范围线Id
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Get_CxTool_PX_Range_NextId() As Integer
        ' Range lines are keyed by rangeId, numbered across the whole table: max(rangeId)+1, or 1
        ' when the table is empty.
        Dim sqlStr As String = "select max(rangeId) from CxTool_PX_Range "
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If

        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function


    Public Shared Function Insert_CxTool_PX_Range(pxId As Integer, rangeName As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Boolean
        Dim id As Integer = Get_CxTool_PX_Range_NextId()

        ' Input checks show a prompt box and return False before any insert: a pxId of 0 means no
        ' section was given, and a range line must have a name.
        If pxId = 0 Then
            MessageBox.Show("剖面不能为空，请重新添加！", "提示")
            Return False
        End If
        ' In VB a Nothing string compares equal to "", so the first test already catches Nothing;
        ' both forms are rejected.
        If rangeName = "" OrElse rangeName Is Nothing Then
            MessageBox.Show("布置范围线名称不能为空，请重新添加！", "提示")
            Return False
        End If

        ' Seven values with no column list, in table column order: rangeId, pxId, name, x1, y1,
        ' x2, y2.
        Dim sqlStr As String = "insert into CxTool_PX_Range values(?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeName, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x2, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y2, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "添加失败", CommandType.Text)
    End Function

    ''' <summary>
    ''' Same insert with a caller-chosen rangeId and no next-id query; the same two checks run
    ''' first.
    ''' </summary>
    Public Shared Function Insert_CxTool_PX_Range(rangeId As Integer, pxId As Integer, rangeName As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Boolean
        If pxId = 0 Then
            MessageBox.Show("剖面不能为空，请重新添加！", "提示")
            Return False
        End If
        If rangeName = "" OrElse rangeName Is Nothing Then
            MessageBox.Show("布置范围线名称不能为空，请重新添加！", "提示")
            Return False
        End If

        Dim sqlStr As String = "insert into CxTool_PX_Range values(?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeName, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y1, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(x2, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(y2, Nothing, Nothing, Nothing)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "添加失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' 删除符合条件的布置范围线
    ''' </summary>
    ''' <param name="rangeId">布置范围线所属的范围线Id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Delete_CxTool_PX_RangeForRangeId(rangeId As Integer) As Boolean
        ' Removes the line with this rangeId and returns ExecSQLPara's Boolean; the integer is
        ' formatted straight into the SQL text instead of being passed as a ? parameter.
        Dim sqlStr As String = String.Format("delete from CxTool_PX_Range where rangeId = {0}", rangeId)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' 删除符合条件的布置范围线
    ''' </summary>
    ''' <param name="pxId">布置范围线所属的剖面Id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Delete_CxTool_PX_RangeForPXId(pxId As Integer) As Boolean
        ' Removes every range line of one section, with the id formatted into the SQL text in the
        ' same way.
        Dim sqlStr As String = String.Format("delete from CxTool_PX_Range where pxId = {0}", pxId)

        Return SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, "删除失败", CommandType.Text)
    End Function
    ''' <summary>
    ''' 返回包含rangeId的数据记录
    ''' </summary>
    ''' <param name="rangeId">布置范围线所属的范围线Id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Get_CxTool_PX_RangeForRangeId(rangeId As Integer) As DataTable
        ' Returns Nothing rather than an empty table when no row matches or the first column of
        ' the first row is DBNull; otherwise it returns the whole result table.
        Dim sqlStr As String = String.Format("select * from CxTool_PX_Range where rangeId = {0}", rangeId)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return Nothing
        End If

        Return ds.Tables(0)
    End Function
    Public Shared Function Get_CxTool_PX_RangeForPXId(pxId As Integer) As DataTable
        ' Same contract as Get_CxTool_PX_RangeForRangeId, but for all lines of one section;
        ' callers must check for Nothing before reading rows.
        Dim sqlStr As String = String.Format("select * from CxTool_PX_Range where pxId = {0}", pxId)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return Nothing
        End If

        Return ds.Tables(0)
    End Function

    Public Shared Function Get_CxTool_PX_RangeForPXIdAndRangeName(pxId As Integer, rangeName As String) As DataTable
        ' Looks up a section's lines by name through ? parameters. The inserts above do not check
        ' names for duplicates, so more than one row can match, and the whole table is returned.
        Dim sqlStr As String = "select * from CxTool_PX_Range where pxId = ? and name = ?"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(pxId, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(rangeName, Nothing, Nothing, Nothing)
        Dim ds As DataSet = Nothing
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, Nothing)

        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return Nothing
        End If

        Return ds.Tables(0)
    End Function


#End Region

    ''' <summary>
    ''' Runs one statement inside a transaction on g_db: it commits when ExecSQLPara succeeds, rolls
    ''' back when it fails, and returns the result either way. It uses whatever is already in
    ''' g_db.SqlParameters, so those must be set before the call.
    ''' </summary>
    Private Shared Function Transaction(sqlStr As String, tips As String) As Boolean
        SqlDbOperating.SqlPublicModule.g_db.BeginTransaction()
        Dim b As Boolean = SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sqlStr, True, tips, CommandType.Text)
        If Not b Then
            SqlDbOperating.SqlPublicModule.g_db.RollbackTransaction()
            Return b
        Else
            SqlDbOperating.SqlPublicModule.g_db.CommitTransaction()
            Return b
        End If
    End Function

    Private Shared Function IsSafeColumnName(column As String) As Boolean
        ' Accepts a letter or underscore followed by letters, digits or underscores. For example,
        ' "qdyscd" and "x1" pass, while "x 1", "1x", Nothing, or any name with quotes or
        ' semicolons fails, making the Update methods return False.
        Return column IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(column, "^[A-Za-z_][A-Za-z0-9_]*$")
    End Function

End Class
