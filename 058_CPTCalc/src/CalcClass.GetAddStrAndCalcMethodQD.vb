' Loads calculation configuration from three database tables (QD_CalcMethod,
' QD_ClassnameForItemname and QD_LayoutItemTemplateData) into keyed VB Collection objects held on
' floorParam, through the shared g_db connection. Each loader clears g_db.SqlParameters, runs one
' parameterless query through QueryInterfacePara and does nothing when the query reports failure
' or returns no rows. The methods return nothing; later calculation code reads their results from
' floorParam. The Contains checks mean a repeated call adds no new entries for keys already
' present, except that GetCountItemByClassname appends item names to groups it finds again.
Imports BaseControlLib
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports System.Text.RegularExpressions
Imports RevitEWDrawConversionLib
Imports ComponentProper
Imports CptLib
Imports SqlDbOperating

Partial Public Class CalcClass

#Region "获取规则"
    ''' <summary>
    ''' Builds one CalcMethod per QD_CalcMethod row and stores it in floorParam.colCalcMethodQD,
    ''' keyed by typename joined directly to rulename, so that a type's rule can later be looked up
    ''' by that pair.
    ''' </summary>
    Private Sub GetCalcMethodQD()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = ""
        ' The classname column is selected and used only for ordering; it is never copied onto the
        ' CalcMethod object.
        strSql = "SELECT id,classname,typename,rulename,ruleContent,mode,desp,remark FROM QD_CalcMethod  ORDER BY classname"
        g_db.SqlParameters.Clear()
        ' Only the first table of the returned DataSet is read; an empty result disposes it and
        ' leaves the collection as it was.
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim calcmethod As New CalcMethod
                ' Each field is copied only when the column holds a value, so a NULL column keeps
                ' whatever default CalcMethod gives that property.
                If dr("id") IsNot Nothing AndAlso Not IsDBNull(dr("id")) Then
                    calcmethod.ID = CInt(dr("id"))
                End If
                If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) Then
                    calcmethod.typename = CStr(dr("typename"))
                End If
                If dr("rulename") IsNot Nothing AndAlso Not IsDBNull(dr("rulename")) Then
                    calcmethod.rulename = CStr(dr("rulename"))
                End If
                If dr("ruleContent") IsNot Nothing AndAlso Not IsDBNull(dr("ruleContent")) Then
                    calcmethod.ruleContent = CStr(dr("ruleContent"))
                End If
                If dr("mode") IsNot Nothing AndAlso Not IsDBNull(dr("mode")) Then
                    calcmethod.Mode = CStr(dr("mode"))
                End If
                If dr("desp") IsNot Nothing AndAlso Not IsDBNull(dr("desp")) Then
                    calcmethod.Desp = CStr(dr("desp"))
                End If
                If dr("remark") IsNot Nothing AndAlso Not IsDBNull(dr("remark")) Then
                    calcmethod.remark = CStr(dr("remark"))
                End If
                ' The key has no separator, and VB Collection keys ignore case. The first row for
                ' a key wins and later rows with the same key are dropped, so which row survives
                ' depends on the classname ordering of the query.
                If Not floorParam.colCalcMethodQD.Contains(CStr(dr("typename") & dr("rulename"))) Then
                    floorParam.colCalcMethodQD.Add(calcmethod, CStr(dr("typename") & dr("rulename")))
                End If
            Next
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Groups item names by typename into floorParam.calcItem, where each entry is a nested
    ''' Collection of plain strings keyed by the typename.
    ''' </summary>
    Private Sub GetCountItemByClassname()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = ""
        strSql = "select * from QD_ClassnameForItemname order by classname"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Rows whose typename is NULL or empty are skipped entirely, so they never create
                ' a group.
                If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) AndAlso CStr(dr("typename")).Length <> 0 Then
                    Dim collItem As Collection
                    ' An existing group is reused and new items are appended to it. Item names are
                    ' added without keys, so a repeated itemname, or a second call to this method,
                    ' stores the name again.
                    If floorParam.calcItem.Contains(CStr(dr("typename"))) Then
                        collItem = floorParam.calcItem(CStr(dr("typename")))
                    Else
                        collItem = New Collection
                        floorParam.calcItem.Add(collItem, CStr(dr("typename")))
                    End If
                    ' A group is created before this check, so a typename whose only rows have a
                    ' NULL itemname still ends up in calcItem as an empty Collection.
                    If dr("itemname") IsNot Nothing AndAlso Not IsDBNull(dr("itemname")) Then
                        collItem.Add(CStr(dr("itemname")))
                    End If
                End If
            Next
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Runs four passes over QD_LayoutItemTemplateData, one per bindingname, filling ItemAddCol,
    ''' ItemAddColQD, QDAddCol and enterpriseAddCol. Every pass keys its outer entries as typename
    ''' &amp; "_" &amp; classname &amp; "_" &amp; itemname. Each inner Collection holds alternating
    ''' pairs: the room name keyed by the pid text, followed by the pid itself without a key. For
    ''' example, rows (A, B, C, pid 7, room R) and (A, B, C, pid 9, room S) give key "A_B_C" holding
    ''' R, 7, S, 9. The room for pid 9 is then col("9"), and walking the list two items at a time
    ''' yields each room and pid pair.
    ''' </summary>
    Private Sub GetAddStr()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        '顶装
        Dim plantypepath_filed, classname_filed, itemname_filed As String
        strSql = ""
        ' GROUP BY over every selected column removes exact duplicate rows. It does not stop one
        ' pid from appearing under two different room names.
        strSql = "select typename,pid,classname,itemname,roomname from QD_LayoutItemTemplateData where bindingname='WallAddNumColumns' group by typename,pid,classname,itemname,roomname order by classname,itemname,typename"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                classname_filed = String.Empty
                itemname_filed = String.Empty
                plantypepath_filed = String.Empty
                Dim pid As Integer = 0
                ' This default applies only until a row supplies a roomname. After that, a row
                ' with a NULL roomname uses the last room name read in this pass, because secname
                ' is not reset inside the loop.
                Dim secname As String = "墙上地暖"
                For Each dr As DataRow In ds.Tables(0).Rows
                    ' A row is used only when typename, pid, classname and itemname are all
                    ' non-empty. The pid must also convert to a whole number, or CLng throws and
                    ' the rest of the method does not run.
                    If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) AndAlso CStr(dr("typename")).Length <> 0 AndAlso dr("pid") IsNot Nothing AndAlso Not IsDBNull(dr("pid")) AndAlso CStr(dr("pid")).Length <> 0 Then
                        pid = CLng(dr("pid"))
                        classname_filed = CStr(dr("typename"))
                        If dr("classname") IsNot Nothing AndAlso Not IsDBNull(dr("classname")) AndAlso CStr(dr("classname")).Length <> 0 Then
                            plantypepath_filed = CStr(dr("classname"))
                            If dr("itemname") IsNot Nothing AndAlso Not IsDBNull(dr("itemname")) AndAlso CStr(dr("itemname")).Length <> 0 Then
                                itemname_filed = CStr(dr("itemname"))
                                ' An empty but non-NULL roomname is accepted and stored as the
                                ' room name.
                                If dr("roomname") IsNot Nothing AndAlso Not IsDBNull(dr("roomname")) Then
                                    secname = CStr(dr("roomname"))
                                End If
                                If floorParam.ItemAddCol.Contains(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed) Then
                                    Dim col As Collection = floorParam.ItemAddCol(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                    ' Only the first row for a given pid under a key is stored. A
                                    ' later row with the same pid cannot replace its room name.
                                    If Not col.Contains(CStr(pid)) Then
                                        ' The keyed room name and the unkeyed pid must be added
                                        ' together and in this order, because consumers rely on
                                        ' the pairing by position.
                                        col.Add(secname, CStr(pid))
                                        col.Add(pid)
                                    End If
                                Else
                                    Dim col As New Collection
                                    col.Add(secname, CStr(pid))
                                    col.Add(pid)
                                    floorParam.ItemAddCol.Add(col, classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        '墙上
        strSql = ""
        ' This pass reads the 'WallAddNumColumnsQD' binding into ItemAddColQD.
        strSql = "select typename,pid,classname,itemname,roomname from QD_LayoutItemTemplateData where bindingname='WallAddNumColumnsQD' group by typename,pid,classname,itemname,roomname order by classname,itemname,typename"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                classname_filed = String.Empty
                itemname_filed = String.Empty
                plantypepath_filed = String.Empty
                Dim pid As Integer = 0
                Dim secname As String = "墙上地暖"
                For Each dr As DataRow In ds.Tables(0).Rows
                    If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) AndAlso CStr(dr("typename")).Length <> 0 AndAlso dr("pid") IsNot Nothing AndAlso Not IsDBNull(dr("pid")) AndAlso CStr(dr("pid")).Length <> 0 Then
                        pid = CLng(dr("pid"))
                        classname_filed = CStr(dr("typename"))
                        If dr("classname") IsNot Nothing AndAlso Not IsDBNull(dr("classname")) AndAlso CStr(dr("classname")).Length <> 0 Then
                            plantypepath_filed = CStr(dr("classname"))
                            If dr("itemname") IsNot Nothing AndAlso Not IsDBNull(dr("itemname")) AndAlso CStr(dr("itemname")).Length <> 0 Then
                                itemname_filed = CStr(dr("itemname"))
                                If dr("roomname") IsNot Nothing AndAlso Not IsDBNull(dr("roomname")) Then
                                    secname = CStr(dr("roomname"))
                                End If
                                If floorParam.ItemAddColQD.Contains(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed) Then
                                    Dim col As Collection = floorParam.ItemAddColQD(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                    If Not col.Contains(CStr(pid)) Then
                                        col.Add(secname, CStr(pid))
                                        col.Add(pid)
                                    End If
                                Else
                                    Dim col As New Collection
                                    col.Add(secname, CStr(pid))
                                    col.Add(pid)
                                    floorParam.ItemAddColQD.Add(col, classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        strSql = ""
        ' This pass uses the same bindingname and the same query as the previous one. QDAddCol is
        ' therefore filled from the same rows as ItemAddColQD, but it is a separate Collection
        ' tree.
        strSql = "select typename,pid,classname,itemname,roomname from QD_LayoutItemTemplateData where bindingname='WallAddNumColumnsQD' group by typename,pid,classname,itemname,roomname order by classname,itemname,typename"
        ds = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                classname_filed = String.Empty
                itemname_filed = String.Empty
                plantypepath_filed = String.Empty
                Dim pid As Integer = 0
                Dim secname As String = "墙上地暖"
                For Each dr As DataRow In ds.Tables(0).Rows
                    ' The checks are nested in a different order here (pid first), but a row needs
                    ' the same four non-empty columns as in the other passes.
                    If dr("pid") IsNot Nothing AndAlso Not IsDBNull(dr("pid")) AndAlso CStr(dr("pid")).Length <> 0 Then
                        pid = CLng(dr("pid"))
                        If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) AndAlso CStr(dr("typename")).Length <> 0 Then
                            classname_filed = CStr(dr("typename"))
                            If dr("classname") IsNot Nothing AndAlso Not IsDBNull(dr("classname")) AndAlso CStr(dr("classname")).Length <> 0 Then
                                plantypepath_filed = CStr(dr("classname"))
                                If dr("itemname") IsNot Nothing AndAlso Not IsDBNull(dr("itemname")) AndAlso CStr(dr("itemname")).Length <> 0 Then
                                    itemname_filed = CStr(dr("itemname"))
                                    If dr("roomname") IsNot Nothing AndAlso Not IsDBNull(dr("roomname")) Then
                                        secname = CStr(dr("roomname"))
                                    End If
                                    If floorParam.QDAddCol.Contains(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed) Then
                                        Dim col As Collection = floorParam.QDAddCol(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                        If Not col.Contains(CStr(pid)) Then
                                            col.Add(secname, CStr(pid))
                                            col.Add(pid)
                                        End If
                                    Else
                                        Dim col As New Collection
                                        col.Add(secname, CStr(pid))
                                        col.Add(pid)
                                        floorParam.QDAddCol.Add(col, classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        strSql = ""
        ' This pass reads the 'WallAddNumColumnsEnterprise' binding into enterpriseAddCol, using
        ' the same row filter, key format and room and pid pairing as the first pass.
        strSql = "select typename,pid,classname,itemname,roomname from QD_LayoutItemTemplateData where bindingname='WallAddNumColumnsEnterprise' group by typename,pid,classname,itemname,roomname order by classname,itemname,typename"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") Then
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                classname_filed = String.Empty
                itemname_filed = String.Empty
                plantypepath_filed = String.Empty
                Dim pid As Integer = 0
                Dim secname As String = "墙上地暖"
                For Each dr As DataRow In ds.Tables(0).Rows
                    If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) AndAlso CStr(dr("typename")).Length <> 0 AndAlso dr("pid") IsNot Nothing AndAlso Not IsDBNull(dr("pid")) AndAlso CStr(dr("pid")).Length <> 0 Then
                        pid = CLng(dr("pid"))
                        classname_filed = CStr(dr("typename"))
                        If dr("classname") IsNot Nothing AndAlso Not IsDBNull(dr("classname")) AndAlso CStr(dr("classname")).Length <> 0 Then
                            plantypepath_filed = CStr(dr("classname"))
                            If dr("itemname") IsNot Nothing AndAlso Not IsDBNull(dr("itemname")) AndAlso CStr(dr("itemname")).Length <> 0 Then
                                itemname_filed = CStr(dr("itemname"))
                                If dr("roomname") IsNot Nothing AndAlso Not IsDBNull(dr("roomname")) Then
                                    secname = CStr(dr("roomname"))
                                End If
                                ' As in the other passes, a key already present receives only pids
                                ' it does not yet hold. A new key gets a fresh Collection seeded
                                ' with this row's pair.
                                If floorParam.enterpriseAddCol.Contains(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed) Then
                                    Dim col As Collection = floorParam.enterpriseAddCol(classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                    If Not col.Contains(CStr(pid)) Then
                                        col.Add(secname, CStr(pid))
                                        col.Add(pid)
                                    End If
                                Else
                                    Dim col As New Collection
                                    col.Add(secname, CStr(pid))
                                    col.Add(pid)
                                    floorParam.enterpriseAddCol.Add(col, classname_filed & "_" & plantypepath_filed & "_" & itemname_filed)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region
End Class
