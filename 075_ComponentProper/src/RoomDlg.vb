''' <summary>
''' Lets the user choose which room instances are linked to the component item whose id the caller
''' puts in `id`, then writes those links to pub_cpt_item_property. On load it first looks up the
''' class name of that item, because every query and display branch depends on it. LoadRoom then
''' fills the left list with rooms not yet linked, and LoadSelectRoom fills the right list with
''' rooms already linked to `id`. The move buttons and double-clicks shift entries between the two
''' sides, and nothing is written until OK, which clears the old links and writes one link per
''' right-hand entry. Cancel closes without touching the database.
''' </summary>
Public Class RoomDlg
    ''' <summary>
    ''' Id of the source component item. It must be set before the form loads, since Load reads it
    ''' to find the class name and the linked rooms, and OK writes it into reid.
    ''' </summary>
    Public id As Integer = 0

#Region "Private 变量"
    ''' <summary>
    ''' Class name of the source item, filled in Load. "内墙面" selects the branches that track a
    ''' per-row property name. "楼地面", "天棚" and "踢脚线" select the single-property update. Any other
    ''' value still loads the lists but writes nothing on OK.
    ''' </summary>
    Private className As String = ""

    ''' <summary>
    ''' One room row. id is the room item's id (the pid matched on update), and name and descript
    ''' come from pub_cpt_item. rename holds the matching property name and is filled only in the
    ''' "内墙面" branches.
    ''' </summary>
    Public Structure CptTable
        Dim id As Integer
        Dim name As String
        Dim descript As String
        Dim rename As String
    End Structure
    ''' <summary>
    ''' Rooms shown in ListBox1. Entry i backs ListBox1 item i, so every move must change both at
    ''' the same index.
    ''' </summary>
    Private list1 As New ArrayList
    ''' <summary>
    ''' Rooms shown in ListBox2, kept index-aligned with its items. OK writes one link per entry
    ''' here.
    ''' </summary>
    Private list2 As New ArrayList
#End Region

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Select Case className
            Case "楼地面", "天棚", "踢脚线"
                UpdateReId()
            Case "内墙面"
                UpdateIntwallReId()
            ' Other class names fall through, so the dialog still closes with OK but the database
            ' is left unchanged.
            Case Else
        End Select
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the links for classes where each room has a single property named after the class.
    ''' </summary>
    Private Sub UpdateReId()
        Dim t As CptTable
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        ' Unlinks every room currently pointing at this item first, so rooms moved back to the
        ' left list lose their link. The loop below then relinks only what is in list2.
        sql = "update pub_cpt_item_property  set value='', reid='' where reid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新关联id出错！")

        ' Needs a row for `id`. With none, Rows(0) throws after the unlink above has already run,
        ' so no room is relinked.
        sql = "select descript ,name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, ds, "")

        Dim sourceValue As String
        ' Text stored in each room's property. For example, name "Paint A" and descript "white"
        ' give "Paint A(white)".
        sourceValue = ds.Tables(0).Rows(0).Item("name") & "(" & ds.Tables(0).Rows(0).Item("descript") & ")"
        For i As Integer = 0 To list2.Count - 1
            t = list2.Item(i)
            ' Each selected room gets value and reid on the property whose pid is the room id and
            ' whose name equals the class name. Parameters are positional, so the Add order must
            ' match the order of the ? marks.
            sql = "update pub_cpt_item_property set value=? ,reid=? where pid=? and name=?"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(sourceValue)
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(t.id)
            g_db.SqlParameters.Add(className)
            g_db.ExecSQLPara(sql, True, "更新关联id出错！")
        Next

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same steps as UpdateReId, but for "内墙面", where a room can carry several properties whose
    ''' names start with the class name.
    ''' </summary>
    Private Sub UpdateIntwallReId()
        Dim t As CptTable
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "update pub_cpt_item_property  set value='' , reid='' where reid=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sql, True, "更新关联id出错！")

        sql = "select descript ,name from pub_cpt_item where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, ds, "")

        Dim sourceValue As String
        sourceValue = ds.Tables(0).Rows(0).Item("name") & "(" & ds.Tables(0).Rows(0).Item("descript") & ")"
        For i As Integer = 0 To list2.Count - 1
            t = list2.Item(i)
            sql = "update pub_cpt_item_property set value=? ,reid=? where pid=? and name=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(sourceValue)
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(t.id)
            ' Matches the exact property name saved for this entry in rename, so only the chosen
            ' wall property of that room is linked.
            g_db.SqlParameters.Add(t.rename)
            g_db.ExecSQLPara(sql, True, "更新关联id出错！")
        Next

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only OK writes to the database, so leaving here discards every move made in the lists.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' className has to be set before the two loaders, since both branch on it and use it as a
    ''' query filter.
    ''' </summary>
    Private Sub RoomDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        className = Func.DBOperationClass.GetClassNameByPubid(id)
        LoadRoom()
        LoadSelectRoom()
    End Sub

    ''' <summary>
    ''' Fills list1 and ListBox1 with room items under the class found for "装饰","房间" whose matching
    ''' property has reid 0, meaning not linked to any item.
    ''' </summary>
    Private Sub LoadRoom()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        If className = "内墙面" Then
            ' The "like ?" filter with className + "%" returns one row per matching property, so a
            ' room with two wall properties appears twice, each with its own ReName.
            sql = "select a.name ,a.descript,b.name as ReName,a.id from pub_cpt_item a ,pub_cpt_item_property b where a.pid=? and b.pid=a.id and b.name like ? and b.reid=? order by a.id"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID("装饰", "房间"))
            g_db.SqlParameters.Add(className + "%")
            g_db.SqlParameters.Add(0)
            If g_db.QueryInterfacePara(sql, ds, "查询构件实例不成功！") = False Then Return
            ' When there are no rows, or the first value is null, the method returns and leaves
            ' list1 and ListBox1 as they were.
            If ds.Tables(0).Rows.Count = 0 Then Return
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return
            list1.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim t As CptTable
                t.id = ds.Tables(0).Rows(i).Item("id")
                t.name = ds.Tables(0).Rows(i).Item("name")
                t.descript = Convert.ToString(ds.Tables(0).Rows(i).Item("descript"))
                t.rename = ds.Tables(0).Rows(i).Item("ReName")
                list1.Add(t)
            Next
            ListBox1.Items.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If Convert.IsDBNull(ds.Tables(0).Rows(i).Item("descript")) Then
                    ' Display text drops the class name from the property name and appends a
                    ' bracketed description when that description is non-blank. For example, name
                    ' "Kitchen", ReName "内墙面-N" and descript "tiled" give "Kitchen-N[tiled]".
                    ' Replace removes every occurrence of the class name, not just a prefix.
                    ListBox1.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, ""))
                Else
                    Dim tmp As String = Trim(ds.Tables(0).Rows(i).Item("descript"))
                    If tmp.Length = 0 Then
                        ListBox1.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, ""))
                    Else
                        ListBox1.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, "") & "[" & ds.Tables(0).Rows(i).Item("descript") & "]")
                    End If
                End If
            Next
        Else
            ' Exact match on the property name, so each room appears once per property with that
            ' name.
            sql = "select a.name,a.descript, a.id from pub_cpt_item a ,pub_cpt_item_property b  where a.pid=? and b.pid=a.id and b.name=? and  b.reid=? order by a.id"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Func.DBOperationClass.GetCptClassID("装饰", "房间"))
            g_db.SqlParameters.Add(className)
            g_db.SqlParameters.Add(0)
            If g_db.QueryInterfacePara(sql, ds, "查询构件实例不成功！") = False Then Return
            If ds.Tables(0).Rows.Count = 0 Then Return
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return
            list1.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim t As CptTable
                t.id = ds.Tables(0).Rows(i).Item("id")
                t.name = ds.Tables(0).Rows(i).Item("name")
                t.descript = Convert.ToString(ds.Tables(0).Rows(i).Item("descript"))
                list1.Add(t)
            Next
            ListBox1.Items.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If Convert.IsDBNull(ds.Tables(0).Rows(i).Item("descript")) Then
                    ListBox1.Items.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
                Else
                    Dim tmp As String = Trim(ds.Tables(0).Rows(i).Item("descript"))
                    If tmp.Length = 0 Then
                        ListBox1.Items.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
                    Else
                        ListBox1.Items.Add(ds.Tables(0).Rows(i).Item("name") & "[" & ds.Tables(0).Rows(i).Item("descript") & "]")
                    End If
                End If
            Next
        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills list2 and ListBox2 with rooms whose property already has reid equal to id, using the
    ''' same display rules as LoadRoom.
    ''' </summary>
    Private Sub LoadSelectRoom()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        If className = "内墙面" Then
            ' Here ReName comes from property row a, the row carrying the reid, which is the name
            ' UpdateIntwallReId later matches on.
            sql = "select b.name,b.descript ,a.name as ReName ,b.id from pub_cpt_item_property a ,pub_cpt_item b where Reid=? and b.id=a.pid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            If g_db.QueryInterfacePara(sql, ds, "加载选中房间出错") = False Then Return
            If ds.Tables(0).Rows.Count = 0 Then Return
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return
            list2.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim t As CptTable
                t.id = ds.Tables(0).Rows(i).Item("id")
                t.name = ds.Tables(0).Rows(i).Item("name")
                t.descript = Convert.ToString(ds.Tables(0).Rows(i).Item("descript"))
                t.rename = ds.Tables(0).Rows(i).Item("ReName")
                list2.Add(t)
            Next
            ListBox2.Items.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If Convert.IsDBNull(ds.Tables(0).Rows(i).Item("descript")) Then
                    ListBox2.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, ""))
                Else
                    Dim tmp As String = Trim(ds.Tables(0).Rows(i).Item("descript"))
                    If tmp.Length = 0 Then
                        ListBox2.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, ""))
                    Else
                        ListBox2.Items.Add(ds.Tables(0).Rows(i).Item("name") & CStr(ds.Tables(0).Rows(i).Item("rename")).Replace(className, "") & "[" & ds.Tables(0).Rows(i).Item("descript") & "]")
                    End If
                End If
            Next
        Else
            sql = "select b.name,b.descript,b.id  from pub_cpt_item_property a ,pub_cpt_item b where Reid=? and b.id=a.pid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            If g_db.QueryInterfacePara(sql, ds, "加载选中房间出错") = False Then Return
            If ds.Tables(0).Rows.Count = 0 Then Return
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return
            list2.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim t As CptTable
                t.id = ds.Tables(0).Rows(i).Item("id")
                t.name = ds.Tables(0).Rows(i).Item("name")
                t.descript = Convert.ToString(ds.Tables(0).Rows(i).Item("descript"))
                list2.Add(t)
            Next
            ListBox2.Items.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If Convert.IsDBNull(ds.Tables(0).Rows(i).Item("descript")) Then
                    ListBox2.Items.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
                Else
                    Dim tmp As String = Trim(ds.Tables(0).Rows(i).Item("descript"))
                    If tmp.Length = 0 Then
                        ListBox2.Items.Add(CStr(ds.Tables(0).Rows(i).Item("name")))
                    Else
                        ListBox2.Items.Add(ds.Tables(0).Rows(i).Item("name") & "[" & ds.Tables(0).Rows(i).Item("descript") & "]")
                    End If
                End If
            Next
        End If


        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Moves every left entry to the right. ListBox2 and list2 are appended to, not replaced, so
    ''' existing selections stay.
    ''' </summary>
    Private Sub BtnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddAll.Click
        ListBox1.Items.Clear()
        If className = "内墙面" Then
            For i As Integer = 0 To list1.Count - 1
                Dim t As CptTable = list1.Item(i)
                If Convert.IsDBNull(t.descript) Then
                    ' This text joins name and rename without removing the class name, so moved
                    ' wall entries read differently from loaded ones.
                    ListBox2.Items.Add(t.name + t.rename)
                Else
                    Dim tmp As String = Trim(t.descript)
                    If tmp.Length = 0 Then
                        ListBox2.Items.Add(t.name + t.rename)
                    Else
                        ListBox2.Items.Add(t.name + t.rename + "[" + t.descript + "]")
                    End If
                End If
                list2.Add(list1(i))
            Next
        Else
            For i As Integer = 0 To list1.Count - 1
                Dim t As CptTable = list1.Item(i)
                If Convert.IsDBNull(t.descript) Then
                    ListBox2.Items.Add(t.name)
                Else
                    Dim tmp As String = Trim(t.descript)
                    If tmp.Length = 0 Then
                        ListBox2.Items.Add(t.name)
                    Else
                        ListBox2.Items.Add(t.name + "[" + t.descript + "]")
                    End If
                End If
                list2.Add(list1(i))
            Next
        End If


        ' Cleared after the loop so the left side ends empty, matching the cleared ListBox1.
        list1.Clear()
    End Sub


    ''' <summary>
    ''' Mirror of BtnAddAll: every right entry is appended to the left and list2 is emptied, so OK
    ''' would then unlink every room.
    ''' </summary>
    Private Sub BtnDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelAll.Click
        ListBox2.Items.Clear()

        If className = "内墙面" Then
            For i As Integer = 0 To list2.Count - 1
                Dim t As CptTable = list2.Item(i)
                If Convert.IsDBNull(t.descript) Then
                    ListBox1.Items.Add(t.name + t.rename)
                Else
                    Dim tmp As String = Trim(t.descript)
                    If tmp.Length = 0 Then
                        ListBox1.Items.Add(t.name + t.rename)
                    Else
                        ListBox1.Items.Add(t.name + t.rename + "[" + t.descript + "]")
                    End If
                End If
                list1.Add(list2(i))
            Next
        Else
            For i As Integer = 0 To list2.Count - 1
                Dim t As CptTable = list2.Item(i)
                If Convert.IsDBNull(t.descript) Then
                    ListBox1.Items.Add(t.name)
                Else
                    Dim tmp As String = Trim(t.descript)
                    If tmp.Length = 0 Then
                        ListBox1.Items.Add(t.name)
                    Else
                        ListBox1.Items.Add(t.name + "[" + t.descript + "]")
                    End If
                End If
                list1.Add(list2(i))
            Next
        End If

        list2.Clear()
    End Sub

    ''' <summary>
    ''' Moves the double-clicked entry from left to right, keeping list and listbox indexes aligned.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        If ListBox1.SelectedIndex < 0 Then Return
        If ListBox1.SelectedItem Is Nothing Then Return
        ListBox2.Items.Add(ListBox1.SelectedItem)
        ' list1 is read and trimmed at SelectedIndex before the listbox item is removed, because
        ' removing that item changes SelectedIndex.
        list2.Add(list1(ListBox1.SelectedIndex))
        list1.RemoveAt(ListBox1.SelectedIndex)
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Reverse move, with the same ordering reason as ListBox1_DoubleClick.
    ''' </summary>
    Private Sub ListBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.DoubleClick
        If ListBox2.SelectedIndex < 0 Then Return
        ListBox1.Items.Add(ListBox2.SelectedItem)
        list1.Add(list2(ListBox2.SelectedIndex))
        list2.RemoveAt(ListBox2.SelectedIndex)
        ListBox2.Items.RemoveAt(ListBox2.SelectedIndex)
    End Sub


    ''' <summary>
    ''' Returns the id from the first row of pub_cpt_item with this name. The query sets no row
    ''' order, and when no row matches, Rows(0) throws.
    ''' </summary>
    Private Function GetPidByName(ByVal name As String) As Integer
        Dim ds As DataSet = Nothing

        Dim sql As String = "select id from pub_cpt_item where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        g_db.QueryInterfacePara(sql, ds, "")
        Return ds.Tables(0).Rows(0).Item("id")
    End Function
End Class
