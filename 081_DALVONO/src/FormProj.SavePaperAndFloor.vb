' Saves the project form's grids and text boxes into project database tables, and removes stored
' papers together with their CAD layer files. Each save routine follows the same pattern through
' g_Projectdb. It first deletes every row of the table. Before each statement it clears the shared
' SqlParameters list and adds values in the order of the statement's ? marks. The text 基础层 in a
' layer cell is stored as -100 throughout. IsRightData and IsRightPaper do the validation, each
' showing a message and returning False at the first failing check.
Imports Func
Imports Func.PaperClass
Imports CadLib
Imports System.IO
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

    Private Sub SavePrj_cpt_TQD()
        Dim sql As String
        Dim ds As DataSet
        sql = Nothing
        ds = Nothing

        ' Every row is removed first, so the table ends up holding only what the three grids show
        ' now; if this delete fails, nothing is inserted.
        sql = "delete from prj_cpt_tqd"
        g_Projectdb.SqlParameters.Clear()
        If g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text) = False Then
            Exit Sub
        End If

        Dim rowid As Integer
        If grdKJZ IsNot Nothing Then
            For rowid = 0 To grdKJZ.Rows.Count - 1
                ' Rows with an empty from or to layer are skipped. Or evaluates both sides, but a
                ' Nothing string compares equal to "" in VB, so the second test does not throw.
                If grdKJZ.Rows(rowid).Cells(1).Value Is Nothing Or CStr(grdKJZ.Rows(rowid).Cells(1).Value) = "" Then
                    Continue For
                End If
                If grdKJZ.Rows(rowid).Cells(2).Value Is Nothing Or CStr(grdKJZ.Rows(rowid).Cells(2).Value) = "" Then
                    Continue For
                End If
                sql = "insert into prj_cpt_tqd(type, layerfrom, layerto, value ) values(?, ?, ?,?)"
                g_Projectdb.SqlParameters.Clear()
                ' Parameters are positional: the type label, the from layer, the to layer, then
                ' the value text, matching the four ? marks.
                g_Projectdb.SqlParameters.Add("框架柱")
                Dim lf As String = grdKJZ.Rows(rowid).Cells(1).Value
                ' lf is a String, so -100 is stored as the text "-100" and becomes the integer
                ' -100 at CInt below; any other non-numeric text makes CInt throw.
                If lf = "基础层" Then lf = -100
                Dim lt As String = grdKJZ.Rows(rowid).Cells(2).Value
                If lt = "基础层" Then lt = -100
                Dim cd As String = grdKJZ.Rows(rowid).Cells(3).Value
                If cd Is Nothing Then cd = ""
                g_Projectdb.SqlParameters.Add(CInt(lf))
                g_Projectdb.SqlParameters.Add(CInt(lt))
                g_Projectdb.SqlParameters.Add(cd)
                ' The result of this insert is not checked, so a failed row does not stop the
                ' loop.
                g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)
            Next
        End If

        If grdTQ IsNot Nothing Then
            For rowid = 0 To grdTQ.Rows.Count - 1
                If grdTQ.Rows(rowid).Cells(1).Value Is Nothing Or grdTQ.Rows(rowid).Cells(2).Value Is Nothing Then
                    Continue For
                End If
                If CStr(grdTQ.Rows(rowid).Cells(1).Value) = "" Or CStr(grdTQ.Rows(rowid).Cells(2).Value) = "" Then
                    Continue For
                End If
                sql = "insert into prj_cpt_tqd(type, layerfrom, layerto, value ) values(?, ?, ?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add("砼墙")
                Dim lf As String = grdTQ.Rows(rowid).Cells(1).Value
                If lf = "基础层" Then lf = -100
                Dim lt As String = grdTQ.Rows(rowid).Cells(2).Value
                If lt = "基础层" Then lt = -100
                Dim cd As String = grdTQ.Rows(rowid).Cells(3).Value
                If cd Is Nothing Then cd = ""
                g_Projectdb.SqlParameters.Add(CInt(lf))
                g_Projectdb.SqlParameters.Add(CInt(lt))
                g_Projectdb.SqlParameters.Add(cd)
                g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)
            Next
        End If

        If grdlb IsNot Nothing Then
            For rowid = 0 To grdlb.Rows.Count - 1
                If grdlb.Rows(rowid).Cells(1).Value Is Nothing Or grdlb.Rows(rowid).Cells(2).Value Is Nothing Then
                    Continue For
                End If
                If CStr(grdlb.Rows(rowid).Cells(1).Value) = "" Or CStr(grdlb.Rows(rowid).Cells(2).Value) = "" Then
                    Continue For
                End If

                sql = "insert into prj_cpt_tqd(type, layerfrom, layerto, value ) values(?, ?, ?,?)"
                g_Projectdb.SqlParameters.Clear()
                g_Projectdb.SqlParameters.Add("梁板")
                Dim lf As String = grdlb.Rows(rowid).Cells(1).Value
                If lf = "基础层" Then lf = -100
                Dim lt As String = grdlb.Rows(rowid).Cells(2).Value
                If lt = "基础层" Then lt = -100
                Dim cd As String = grdlb.Rows(rowid).Cells(3).Value
                If cd Is Nothing Then cd = ""
                g_Projectdb.SqlParameters.Add(CInt(lf))
                g_Projectdb.SqlParameters.Add(CInt(lt))
                g_Projectdb.SqlParameters.Add(cd)
                ' Unlike the two loops above, a failed insert here ends the method, and later 梁板
                ' rows are not saved.
                If g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text) = False Then
                    Exit Sub
                End If
            Next
        End If
    End Sub
    Private Sub SavePrj_cpt_GirderTJ()
        Dim sql As String
        ' The table is emptied and refilled with exactly one row taken from the four text boxes.
        sql = "delete from prj_cpt_GirderTJ "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)

        ' No column list is given, so the four values must follow the table's own column order.
        sql = "insert into prj_cpt_GirderTJ  values (?,?,?,?)"
        g_Projectdb.SqlParameters.Clear()
        ' CInt and CSng throw on text that isn't numeric; IsRightData checks txthntqd, txtxs,
        ' txtpj and txtbjcs before saving.
        g_Projectdb.SqlParameters.Add(CInt(txthntqd.Text))
        g_Projectdb.SqlParameters.Add(CSng(txtxs.Text))
        g_Projectdb.SqlParameters.Add(CSng(txtpj.Text))
        g_Projectdb.SqlParameters.Add(CSng(txtbjcs.Text))
        g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)

    End Sub


    ''' <summary>
    ''' For each paper id, removes its CAD layer files and its items, then its 2D and 3D layer
    ''' settings. An exception in the file or item step shows its message and ends the whole loop,
    ''' so that id's settings rows and all later ids stay untouched. A Nothing array does nothing.
    ''' </summary>
    Private Sub UpdataPrj_Layer_set(ByVal ids() As Integer)
        If ids Is Nothing Then Exit Sub
        Dim sql As String = ""
        Dim fileNames() As String = Nothing
        ' DataSource plus \..\ points at the folder holding the database file. The listing is
        ' taken once and shared by every id.
        Dim Path As String = g_Projectdb.m_cn.DataSource & "\..\"
        GetFileNames(Path, fileNames)
        For i As Integer = 0 To ids.Length - 1
            ' CadObj.threadLock serializes the layer and item deletion with any other code that
            ' locks the same object.
            SyncLock CadObj.threadLock
                Try
                    DeleFiles(fileNames, ids(i))
                    DeletePaper(ids(i))
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit For
                End Try
            End SyncLock
            sql = "delete  from prj_layer_set  where paperid=? "
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ids(i))
            g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)

            sql = "delete from prj_layer3d_set where paperid=?"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ids(i))
            g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)
        Next
    End Sub
    ''' <summary>
    ''' Deletes the ins_cpt_item rows whose pid is the paper id, removing each item's property rows
    ''' first so none are left pointing at a deleted item. If the id query fails, nothing is
    ''' deleted.
    ''' </summary>
    Private Sub DeletePaper(ByVal paperId As Integer)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select id  from ins_cpt_item where pid=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(paperId)
        If g_Projectdb.QueryInterfacePara(sql, ds) = False Then Exit Sub
        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sql = "delete from ins_cpt_item_property where pid=?"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)
        Next
        sql = "delete from ins_cpt_item where pid=? "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(paperId)
        g_Projectdb.ExecSQLPara(sql, True, , CommandType.Text)

    End Sub
    Private Sub GetFileNames(ByVal Path As String, ByRef fileNames() As String)
        fileNames = IO.Directory.GetFiles(Path)
    End Sub
    ''' <summary>
    ''' File names that start with a number encode a layer value, and the paper id is computed from
    ''' it; the layer of each file that matches paperId is passed to CadObj.DelLayer.
    ''' </summary>
    Private Sub DeleFiles(ByVal filenames() As String, ByVal paperId As Integer)
        If filenames Is Nothing Then Exit Sub
        Dim fileName As String = ""
        For i As Integer = 0 To filenames.Length - 1
            Dim path As String = filenames(i)
            fileName = path.Substring(path.LastIndexOf("\"c) + 1, path.Length - path.LastIndexOf("\"c) - 1)
            If fileName.Contains(".sdf") Then Continue For      'sdf文件是位空的cad文件，用来填充
            If fileName.Contains("CadEmpty") Then Continue For  'CadEmpty文件也是填充的 
            ' Names must contain a dot here: without one IndexOf returns -1 and Substring throws,
            ' and that exception reaches the Catch in UpdataPrj_Layer_set.
            If Not IsNumeric(fileName.Substring(0, fileName.IndexOf("."))) Then Continue For

            '循环找出图列层名
            Dim lay As Integer = CInt(fileName.Substring(0, fileName.IndexOf(".")))
            Dim id As Integer = 0
            Dim rlay As Integer = lay
            ' Negative values are floored to the next lower multiple of 100000. For -310005, Mod
            ' gives -10005, id becomes 89995, lay becomes -400000 and the paper id is -4.
            If lay < 0 Then
                id = lay Mod 100000
                id = 100000 + id
                lay = lay - id
                id = CInt(lay / 100000)
            Else
                ' Positive values are divided by 100000 and CInt rounds to the nearest integer:
                ' 310005 gives 3.10005, so the paper id is 3.
                id = CInt(lay / 100000)
            End If
            If id = paperId Then        'fileName含有pageId就是关于这个图纸层名的文件
                ' rlay keeps the undivided number, because DelLayer is given the full layer value,
                ' not the paper id.
                CadObj.DelLayer(rlay, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inserts one prj_paper row, under parent pid, for each grid row that has both a from and a to
    ''' layer. Old rows are not deleted here.
    ''' </summary>
    Private Sub Savegrdpaper(ByVal grdpaper As DataGridView, ByVal pid As Integer)
        If grdpaper Is Nothing OrElse grdpaper.Rows.Count < 1 Then Exit Sub
        Dim sql As String
        sql = "insert into prj_paper(id,name,code,layerfrom,layerto,memo ,pid)VALUES(?,?,?,?,?,?,?)"
        For rowid As Integer = 0 To grdpaper.Rows.Count - 1
            g_Projectdb.SqlParameters.Clear()
            Dim lfid As Integer = 0
            Dim ltid As Integer = 0
            If grdpaper.Rows(rowid).Cells(1).Value Is Nothing Or grdpaper.Rows(rowid).Cells(2).Value Is Nothing Then
                Continue For
            End If
            If CStr(grdpaper.Rows(rowid).Cells(1).Value) = "" Or CStr(grdpaper.Rows(rowid).Cells(2).Value) = "" Then
                Continue For
            End If
            ' In grdpaper2 the layer cells hold text with a parenthesised suffix, and the digits
            ' before ( are the layer. For example, "5(x)" becomes 5 through implicit conversion to
            ' Integer.
            If grdpaper.Name = "grdpaper2" Then     '结构图纸

                If CStr(grdpaper.Rows(rowid).Cells(1).Value).Contains("基础层") Then
                    lfid = -100
                Else
                    lfid = CStr(grdpaper.Rows(rowid).Cells(1).Value).Substring(0, CStr(grdpaper.Rows(rowid).Cells(1).Value).IndexOf("("))
                End If
                If CStr(grdpaper.Rows(rowid).Cells(2).Value).Contains("基础层") Then
                    ltid = -100
                Else
                    ltid = CStr(grdpaper.Rows(rowid).Cells(2).Value).Substring(0, CStr(grdpaper.Rows(rowid).Cells(2).Value).IndexOf("("))
                End If
            Else                                    '其他图纸
                If CStr(grdpaper.Rows(rowid).Cells(1).Value) = "基础层" Then
                    lfid = -100
                Else
                    lfid = CInt(grdpaper.Rows(rowid).Cells(1).Value)
                End If
                If CStr(grdpaper.Rows(rowid).Cells(2).Value) = "基础层" Then
                    ltid = -100
                Else
                    ltid = CInt(grdpaper.Rows(rowid).Cells(2).Value)
                End If
            End If

            ' The new row's id comes from PaperClass.AllotPaperId using pid and the from layer.
            ' Name and code are stored empty, and memo comes from cell 3.
            Dim paperId As Integer = PaperClass.AllotPaperId(pid, lfid)
            g_Projectdb.SqlParameters.Add(paperId)
            g_Projectdb.SqlParameters.Add("")
            g_Projectdb.SqlParameters.Add("")
            g_Projectdb.SqlParameters.Add(lfid)
            g_Projectdb.SqlParameters.Add(ltid)
            If grdpaper.Rows(rowid).Cells(3).Value Is Nothing Then
                g_Projectdb.SqlParameters.Add("")
            Else
                g_Projectdb.SqlParameters.Add(CStr(grdpaper.Rows(rowid).Cells(3).Value))
            End If
            g_Projectdb.SqlParameters.Add(pid)
            g_Projectdb.ExecSQLPara(sql, True, "保存图纸信息记录不成功！", CommandType.Text)
        Next
    End Sub
    Private Function GetMaxIdByPapergrd() As Integer

    End Function
    ''' <summary>
    ''' Returns one more than the largest prj_paper id, or 1 when the table is empty and max(id) is
    ''' DBNull.
    ''' </summary>
    Private Function Getprj_paperNextId() As Integer
        Dim sql As String
        Dim ds As DataSet = Nothing
        sql = "select max(id) from prj_paper"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.QueryInterfacePara(sql, ds, "查询图纸下个id出错！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        Else
            Return CInt(ds.Tables(0).Rows(0)(0)) + 1
        End If
    End Function
    ''' <summary>
    ''' Replaces prj_floor with one row per grdfloor row. Cell 0 goes to floornum, cell 2 to
    ''' floorheight as Integer, cell 3 to ldm_height as Single and cell 1 to tqd, while sdj and sjdj
    ''' are stored empty.
    ''' </summary>
    Private Sub Saveprj_floor()
        Dim sql As String = Nothing

        sql = "delete from prj_floor"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.ExecSQLPara(sql, True, "删除楼层记录不成功！", CommandType.Text)
        sql = "insert into prj_floor(floornum ,floorheight,ldm_height,tqd,sdj,sjdj)VALUES(?,?,?,?,?,?)"
        For rowid As Integer = 0 To grdfloor.Rows.Count - 1
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(CStr(grdfloor.Rows(rowid).Cells(0).Value))
            g_Projectdb.SqlParameters.Add(CInt(grdfloor.Rows(rowid).Cells(2).Value))
            g_Projectdb.SqlParameters.Add(CSng(grdfloor.Rows(rowid).Cells(3).Value))
            g_Projectdb.SqlParameters.Add(CStr(grdfloor.Rows(rowid).Cells(1).Value))
            g_Projectdb.SqlParameters.Add("")
            g_Projectdb.SqlParameters.Add("")
            g_Projectdb.ExecSQLPara(sql, True, "保存楼层信息记录不成功！", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a message, focuses the matching text box
    ''' where there is one, and returns False. After the six numeric text checks it consults IsRight
    ''' and IsLackLay. It then passes each grdfloor row's layer range and row index to IsCrossfloor.
    ''' </summary>
    Private Function IsRightData() As Boolean
        If Not IsNumeric(txtSWBG.Text) Then
            MsgBox("室外标高数据类型不对！", MsgBoxStyle.Information, "算量")
            txtSWBG.Focus()
            Return False
        End If
        If Not IsNumeric(txtZRBG.Text) Then
            MsgBox("自然标高数据类型不对！", MsgBoxStyle.Information, "算量")
            txtZRBG.Focus()
            Return False
        End If
        If Not IsNumeric(txthntqd.Text) Then
            MsgBox("柱梁混凝土强度超过(Mpa)不对", MsgBoxStyle.Information, "算量")
            txthntqd.Focus()
            Return False
        End If
        If Not IsNumeric(txtxs.Text) Then
            MsgBox("离柱距离与梁高比值不对", MsgBoxStyle.Information, "算量")
            txtxs.Focus()
            Return False
        End If
        If Not IsNumeric(txtpj.Text) Then
            MsgBox("坡角(度数)不对", MsgBoxStyle.Information, "算量")
            txtpj.Focus()
            Return False
        End If
        If Not IsNumeric(txtbjcs.Text) Then
            MsgBox("边界参数不对", MsgBoxStyle.Information, "算量")
            txtbjcs.Focus()
            Return False
        End If

        If Not IsRight Then
            MsgBox("起始楼层不能大于终止楼层 或者 楼层交叉 ", MsgBoxStyle.Information, "算量")
            Return False
        End If

        If IsLackLay() Then
            MsgBox("有缺层", MsgBoxStyle.Information, "算量")
            Return False
        End If

        For i As Integer = 0 To grdfloor.Rows.Count - 1
            Dim lf As Integer = PaperClass.Getlayerfrom(CStr(grdfloor.Rows(i).Cells(0).Value))
            Dim lt As Integer = PaperClass.Getlayerto(CStr(grdfloor.Rows(i).Cells(0).Value))
            If IsCrossfloor(lf, lt, CInt(i)) = True Then
                MsgBox("有楼层交叉", MsgBoxStyle.Information, "算量")
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Scans grdfloor from its next-to-last row upward and returns the largest floor number, taking
    ''' the part after ~ for ranges. 基础层 rows are ignored, and the result is 0 if no positive floor
    ''' appears. For rows "1~3" and "4", it returns 4.
    ''' </summary>
    Private Function GetMaxLay() As Integer
        Dim layer As Integer = 0
        For i As Integer = grdfloor.Rows.Count - 2 To 0 Step -1

            Dim strr As String = CStr(grdfloor.Rows(i).Cells(0).Value)

            If strr = "基础层" Then Continue For

            If strr.Contains("~") Then
                If layer < CInt(strr.Substring(strr.IndexOf("~"c) + 1)) Then
                    layer = CInt(strr.Substring(strr.IndexOf("~"c) + 1))
                End If
            Else


                If layer < CInt(strr) Then
                    layer = CInt(strr)
                End If
            End If
        Next
        Return layer
    End Function
    ''' <summary>
    ''' Returns the smallest floor number in grdfloor, skipping row 0 and 基础层 rows and taking the
    ''' part before ~ for ranges. Because lay starts at 1, the result is never above 1; a row "-2~0"
    ''' gives -2.
    ''' </summary>
    Private Function GetMinLay() As Integer
        Dim lay As Integer = 1

        For i As Integer = 1 To grdfloor.Rows.Count - 1

            Dim strr As String = CStr(grdfloor.Rows(i).Cells(0).Value)
            If strr = "基础层" Then Continue For
            If strr.Contains("~") Then
                If lay > CInt(strr.Substring(0, strr.IndexOf("~"c))) Then
                    lay = CInt(strr.Substring(0, strr.IndexOf("~"c)))

                Else
                    Continue For
                End If
            Else
                If lay > CInt(strr) Then
                    lay = CInt(strr)
                Else

                End If
            End If

        Next
        Return lay
    End Function
    ''' <summary>
    ''' Each of the four paper grids must lie between -100 and the top floor from GetMaxLay: the
    ''' value read into pmins must be at least -100, and pmaxs at most the top floor. The first grid
    ''' that fails shows its message and returns False.
    ''' </summary>
    Private Function IsRightPaper() As Boolean
        Dim missionLayBegin As Integer = GetMaxLay()
        Dim missonLayend As Integer = -100
        Dim pmins As Integer = 0
        Dim pmaxs As Integer = 0

        Call GetPaperMinMaxLay(grdPaper, pmins, pmaxs)
        If missionLayBegin >= pmaxs AndAlso missonLayend <= pmins Then

        Else
            MsgBox("轴网图纸设置超出了最小楼或者最大楼层", MsgBoxStyle.Information, "蓝岸三维算量")
            Return False
        End If
        Call GetPaperMinMaxLay(grdpaper1, pmins, pmaxs)
        If missionLayBegin >= pmaxs AndAlso missonLayend <= pmins Then

        Else
            MsgBox("柱网图纸设置超出了最小楼或者最大楼层", MsgBoxStyle.Information, "蓝岸三维算量")
            Return False
        End If
        Call GetPaperMinMaxLay(grdpaper2, pmins, pmaxs)
        If missionLayBegin >= pmaxs AndAlso missonLayend <= pmins Then

        Else
            MsgBox("结构图纸设置超出了最小楼或者最大楼层", MsgBoxStyle.Information, "蓝岸三维算量")
            Return False
        End If
        Call GetPaperMinMaxLay(grdpaper3, pmins, pmaxs)
        If missionLayBegin >= pmaxs AndAlso missonLayend <= pmins Then

        Else
            MsgBox("建筑图纸设置超出了最小楼或者最大楼层", MsgBoxStyle.Information, "蓝岸三维算量")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' MinLay is taken from the bottom-most row with a from layer, and MaxLay from the top-most row
    ''' with a to layer. Text from ( onward is dropped, and 基础层 maps to -100. Both stay 0 for a
    ''' missing or empty grid. With rows 4→6 then 1→3, MinLay is 1 and MaxLay is 6.
    ''' </summary>
    Private Sub GetPaperMinMaxLay(ByVal grid As DataGridView, ByRef MinLay As Integer, ByRef MaxLay As Integer)
        MinLay = 0
        MaxLay = 0
        If grid Is Nothing Then Exit Sub
        If grid.RowCount = 0 Then Exit Sub
        For i As Integer = grid.RowCount - 1 To 0 Step -1
            ' Assigning the cell's Object value to a String converts it implicitly, and a Nothing
            ' cell is skipped.
            Dim laystr As String = grid.Rows(i).Cells(1).Value
            If laystr Is Nothing Then Continue For
            If laystr.Contains("(") Then
                laystr = laystr.Substring(0, laystr.IndexOf("("c))
            End If

            If laystr = "" Then

            Else
                If laystr = "基础层" Then
                    MinLay = -100
                Else
                    MinLay = CInt(laystr)
                End If
                Exit For
            End If
        Next

        Dim laystr1 As String
        For i As Integer = 0 To grid.RowCount - 1

            laystr1 = grid.Rows(i).Cells(2).Value
            If laystr1 Is Nothing Then Continue For
            If laystr1.Contains("(") Then
                laystr1 = laystr1.Substring(0, laystr1.IndexOf("("c))
            End If

            If laystr1 = "" Then

            Else
                If laystr1 = "基础层" Then
                    MaxLay = -100
                Else
                    MaxLay = CInt(laystr1)
                End If
                Exit For
            End If
        Next

    End Sub


End Class
