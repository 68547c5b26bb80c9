' Loads a fixed set of database tables into nested VB Collection objects so rows can be looked up
' by key in memory. GetProperData is the only public entry point: it appends fourteen empty
' sub-collections keyed "1" to "14" to the caller's collection and hands each one to a private
' loader. Each loader clears the shared g_db parameter list, runs a constant select through
' g_db.QueryInterfacePara, copies each row's columns into a new object and adds it under a string
' key. Some loaders key objects directly by id, pid or name, while others group rows into an inner
' Collection per pid keyed by id or name. Slot numbers come only from the order of calls in
' GetProperData.
Imports SqlDB

''' <summary>
''' Keeps no state of its own; each loader writes only into the Collection it is handed, and all of
''' them query through the shared g_db object.
''' </summary>
Public Class ProperDataClass
    '获取以下信息
    'pub_cpt_type,Pub_cpt_class,pub_cpt_item
    ' ,lay_pole_Param, Lay_cpt_property ins_cpt_item_property
    Private Sub GetPub_cpt_type(ByRef ProperData As Collection)
        Dim pub_cpt_typeData As DataSet = Nothing
        Dim pub_cpt_typeRow As DataRow
        Dim sqlStr = "select id,cpttype,offerstuff from pub_cpt_type order by id"
        ' Clearing the shared parameter list first keeps parameters left by an earlier g_db call
        ' from going out with this query, which takes none; every loader below repeats this step.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, pub_cpt_typeData, "")
        For Each pub_cpt_typeRow In pub_cpt_typeData.Tables(0).Rows
            Dim pub_cpt_type As New Func.pub_cpt_type
            pub_cpt_type.id = pub_cpt_typeRow("id")
            pub_cpt_type.cpttype = pub_cpt_typeRow("cpttype")
            pub_cpt_type.offerstuff = pub_cpt_typeRow("offerstuff")
            ' Collection keys are strings, so the integer id is converted, e.g. id 7 becomes key
            ' "7"; a repeated id makes Add throw, and nothing in GetProperData catches it.
            ProperData.Add(pub_cpt_type, pub_cpt_type.id)
        Next

    End Sub


    Private Sub Getpub_cpt_class(ByRef ProperData As Collection)
        Dim pub_cpt_classData As DataSet = Nothing
        Dim pub_cpt_classRow As DataRow
        Dim sqlStr = "select pid,id,typename,prename,descript from pub_cpt_class order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, pub_cpt_classData, "")
        For Each pub_cpt_classRow In pub_cpt_classData.Tables(0).Rows
            Dim pub_cpt_class As New Func.pub_cpt_class
            pub_cpt_class.id = pub_cpt_classRow("id")
            pub_cpt_class.pid = pub_cpt_classRow("pid")
            pub_cpt_class.typename = pub_cpt_classRow("typename")
            pub_cpt_class.prename = pub_cpt_classRow("prename")
            pub_cpt_class.descript = pub_cpt_classRow("descript")
            ' Keyed by id alone; pid is stored on the object, but rows are not grouped by it here.
            ProperData.Add(pub_cpt_class, pub_cpt_class.id)
        Next

    End Sub
    Private Sub Getpub_cpt_item(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,name,descript,descript,graphytype,orderid from pub_cpt_item order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New pub_cpt_item
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            Class1.name = DataRow("name")
            Class1.descript = DataRow("descript")
            Class1.graphytype = DataRow("graphytype")
            Class1.orderid = DataRow("orderid")
            ' Same flat, id-keyed layout as the type and class loaders, so an entry is reached
            ' with Item(CStr(id)).
            ProperData.Add(Class1, Class1.id)
        Next

    End Sub


    Private Sub Getpub_cpt_graphy(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,name from pub_cpt_graphy order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New pub_cpt_graphy
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            Class1.name = DataRow("name")
            ProperData.Add(Class1, Class1.id)
        Next

    End Sub

    Private Sub Getpub_cpt_item_param(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,value from pub_cpt_item_param order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New pub_cpt_item_param
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            Class1.value = DataRow("value")

            ' Contains takes a string key, so pid is matched by its text, the same form used when
            ' the group is added below.
            If ProperData.Contains(Class1.pid) Then
                ' CStr is required because an integer passed to Item is read as a 1-based position
                ' rather than a key, which would return the wrong group or fail when pid exceeds
                ' the count.
                Dim col As Collection = ProperData.Item(CStr(Class1.pid))
                ' A repeated id inside one pid group is skipped without error, so the first row
                ' read for that id is kept.
                If col.Contains(Class1.id) Then
                Else
                    col.Add(Class1, Class1.id)
                End If
            Else
                ' The first row seen for a pid creates its group; rows (pid 3, id 10) then (pid 3,
                ' id 11) give one group keyed "3" holding keys "10" and "11".
                Dim col As New Collection
                col.Add(Class1, Class1.id)
                ProperData.Add(col, Class1.pid)
            End If
        Next
    End Sub

    Private Sub Getins_cpt_item(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,pub_id  from ins_cpt_item order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New ins_cpt_item
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            ' pub_id is copied as a plain value and is not checked against the pub_cpt
            ' collections.
            Class1.pub_id = DataRow("pub_id")
            ProperData.Add(Class1, Class1.id)
        Next
    End Sub
    Private Sub Getins_cpt_item_property(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,name,value from ins_cpt_item_property order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New ins_cpt_item_property
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            Class1.name = DataRow("name")
            Class1.value = DataRow("value")
            ' Grouped by pid like the item parameters, but the inner key is the property name, so
            ' a value is read by name from its pid's group.
            If ProperData.Contains(Class1.pid) Then
                Dim col As Collection = ProperData.Item(CStr(Class1.pid))
                ' When a name repeats under one pid, the first row is kept and later rows are
                ' dropped.
                If col.Contains(Class1.name) Then
                Else
                    col.Add(Class1, Class1.name)
                End If
            Else
                Dim col As New Collection
                col.Add(Class1, Class1.name)
                ProperData.Add(col, Class1.pid)
            End If
        Next
    End Sub

    Private Sub GetLay_Param(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,isproper,name,value from lay_param order by pid"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New Lay_param
            ' DataRow column lookup falls back to a case-insensitive match, so "IsProper" finds
            ' the isproper column.
            Class1.IsProper = DataRow("IsProper")
            Class1.pid = DataRow("pid")
            Class1.name = DataRow("name")
            Class1.value = DataRow("value")

            ' This loader has no inner duplicate check, so a name repeated within one pid makes
            ' Add throw.
            If ProperData.Contains(Class1.pid) Then
                Dim col As Collection = ProperData.Item(CStr(Class1.pid))
                col.Add(Class1, Class1.name)

            Else
                Dim col As New Collection
                col.Add(Class1, Class1.name)
                ProperData.Add(col, Class1.pid)
            End If
        Next
    End Sub

    Private Sub Getpub_cpt_item_property(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id,name,value,reid from pub_cpt_item_property order by id"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New pub_cpt_item_property
            Class1.id = DataRow("id")
            Class1.pid = DataRow("pid")
            Class1.name = DataRow("name")
            Class1.value = DataRow("value")
            Class1.Reid = DataRow("reid")
            ' Same pid-then-name grouping as lay_param; reid travels on the object but plays no
            ' part in either key.
            If ProperData.Contains(Class1.pid) Then
                Dim col As Collection = ProperData.Item(CStr(Class1.pid))
                col.Add(Class1, Class1.name)

            Else
                Dim col As New Collection
                col.Add(Class1, Class1.name)
                ProperData.Add(col, Class1.pid)
            End If
        Next
    End Sub


    Private Sub GetLay_cpt_item(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,id1,id2,id3,id4 from Lay_cpt_item order by pid"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New Lay_cpt_item
            Class1.pid = DataRow("pid")
            Class1.id1 = DataRow("id1")
            Class1.id2 = DataRow("id2")
            Class1.id3 = DataRow("id3")
            Class1.id4 = DataRow("id4")
            ' Keyed directly by pid with no inner group, so when several rows share a pid only the
            ' first one read is stored.
            If ProperData.Contains(Class1.pid) Then
            Else
                ProperData.Add(Class1, Class1.pid)
            End If
        Next
    End Sub
    Private Sub Getlay_pole_Param(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,ptx,pty,rotate from lay_pole_Param order by pid"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New lay_pole_Param
            Class1.pid = DataRow("pid")
            Class1.ptX = DataRow("ptx")
            Class1.ptY = DataRow("pty")
            Class1.rotate = DataRow("rotate")
            ' One object per pid; a second row with the same pid makes Add throw.
            ProperData.Add(Class1, Class1.pid)
        Next
    End Sub
    Private Sub Getlay_cpt_property(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,pt1x,pt1y,upheight1,upheight2,pt2x,pt2y,downheight,isproper,zcdHeight from lay_cpt_property order by pid"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New lay_cpt_property
            Class1.pid = DataRow("pid")
            Class1.pt1x = DataRow("pt1x")
            Class1.pt1y = DataRow("pt1y")
            Class1.UpHeight1 = DataRow("upheight1")
            Class1.UpHeight2 = DataRow("upheight2")
            Class1.pt2x = DataRow("pt2x")
            Class1.pt2y = DataRow("pt2y")
            Class1.DownHeight = DataRow("downheight")
            Class1.IsProper = DataRow("isproper")
            ' The zcdHeight column is stored in the zcHeight field.
            Class1.zcHeight = DataRow("zcdHeight")
            ProperData.Add(Class1, Class1.pid)
        Next
    End Sub
    Private Sub Getlay_tipBoard_param(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select pid,x1,y1,x2,y2,angle,height from lay_tipBoard_param order by pid"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlStr, DataTable, "")
        ' With no rows, slot 12 stays an empty collection.
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New lay_tipBoard_param
            Class1.pid = DataRow("pid")
            Class1.x1 = DataRow("x1")
            Class1.y1 = DataRow("y1")
            Class1.x2 = DataRow("x2")
            Class1.y2 = DataRow("y2")
            Class1.angle = DataRow("angle")
            Class1.height = DataRow("height")
            ProperData.Add(Class1, Class1.pid)
        Next
    End Sub

    Private Sub Getprj_layer_sub(ByRef ProperData As Collection)
        Dim DataTable As DataSet = Nothing
        Dim DataRow As DataRow
        Dim sqlStr = "select id,name,pencode,layername from prj_layer_sub "
        g_db.SqlParameters.Clear()
        ' The Boolean result only triggers a message box here; control still moves on to the row
        ' count check.
        If g_db.QueryInterfacePara(sqlStr, DataTable, "") = False Then
            MsgBox("查询pencode不对")
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each DataRow In DataTable.Tables(0).Rows
            Dim Class1 As New prj_layer_sub
            Class1.id = DataRow("id")
            Class1.name = DataRow("name")
            Class1.pencode = DataRow("pencode")
            Class1.layername = DataRow("layername")
            ' Keyed by name rather than id, so a layer entry is found by its name; a repeated name
            ' makes Add throw, and without an ORDER BY the insertion order is whatever the
            ' database returns.
            ProperData.Add(Class1, Class1.name)
        Next
    End Sub
    ''' <summary>
    ''' The caller's collection must not already hold keys "1" to "14", or the first clashing Add
    ''' throws before any loading takes place.
    ''' </summary>
    Public Sub GetProperData(ByRef ProperData As Collection)
        ' Each empty sub-collection is added and then fetched back by the integer index
        ' ProperData.Count, which reads by position the entry just added. For an empty ProperData,
        ' position matches key: after the third Add, Count is 3 and ProperData(3) is the
        ' collection that Getpub_cpt_item fills.
        ProperData.Add(New Collection, 1)
        GetPub_cpt_type(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 2)
        Getpub_cpt_class(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 3)
        Getpub_cpt_item(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 4)
        Getpub_cpt_graphy(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 5)
        Getpub_cpt_item_param(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 6)
        Getins_cpt_item(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 7)
        ' Slot 7 gets pub_cpt_item_property and slot 8 gets ins_cpt_item_property, which differs
        ' from the order the loaders are declared in; moving any call changes which table each
        ' slot number holds.
        Getpub_cpt_item_property(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 8)
        Getins_cpt_item_property(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 9)
        GetLay_cpt_item(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 10)
        Getlay_pole_Param(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 11)
        Getlay_cpt_property(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 12)
        Getlay_tipBoard_param(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 13)
        Getprj_layer_sub(ProperData(ProperData.Count))
        ProperData.Add(New Collection, 14)
        ' lay_param loads last, into slot 14, after the layer entries in slot 13.
        GetLay_Param(ProperData(ProperData.Count))
    End Sub
End Class

''' <summary>
''' A name/value pair tied to an owner row by pid, shaped like the rows the property loaders read.
''' </summary>
Public Class pubpropertyclass
    Public pid As Integer
    Public name As String
    Public value As String
End Class

''' <summary>
''' The same shape as pubpropertyclass with an id added.
''' </summary>
Public Class ProperClass
    Public pid As Integer
    Public id As Integer
    Public name As String
    Public value As String

End Class

Public Class pub_cpt_graphy_param
    Public graphytype As Integer
    Public value As Integer
End Class
