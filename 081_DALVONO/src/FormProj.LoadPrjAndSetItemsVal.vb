' Fills the project form from the project database through the shared g_Projectdb object: rule,
' qdk and dek names, project details, floors, drawing grids, concrete strength grids,
' other-component strengths and girder-end conditions. The concrete strength combo boxes get a
' fixed list of grades rather than data from the database. LoadTQD reads the strength grids back
' into a collection keyed first by component type and then by floor. GetInsIds compares that
' collection with the database values returned by GetTQD and collects the ids of component items
' that follow the project setting but whose strength would change. Every query clears the shared
' SqlParameters list first, and the positional ? parameters must then be added in query order.
Imports SolvoTixLib
Imports Func
Imports SqlDB
Imports CadLib
Imports ComponentLib
Imports CADIntoLib
Imports ComponentProper
Partial Public Class FormProj
    Inherits System.Windows.Forms.Form

#Region "方法"
    ''' <summary>
    ''' 在底部tab中加载计算规则
    ''' </summary>
    Private Sub LoadCalRule(ByVal DirectoryPath As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select rulename from prj_project "
        ' The parameter list lives on the shared g_Projectdb object, so it is cleared here;
        ' otherwise parameters left from an earlier query would be bound to this one.
        g_Projectdb.SqlParameters.Clear()
        ' The call passes an empty message here, while the table loaders further down pass a
        ' failure text. On failure the method exits and txtRule keeps its previous text.
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count() = 0 Then
            Exit Sub
        ElseIf CStr(ds.Tables(0).Rows(0)("rulename")) = "无" Or CStr(ds.Tables(0).Rows(0)("rulename")) = "" Then
            txtRule.Text = ""
        Else
            txtRule.Text = CStr(ds.Tables(0).Rows(0)("rulename"))
        End If
    End Sub
    '在底部的tab中加载qdk
    Private Sub LoadQdk(ByVal DirectoryPath As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select qdkname from prj_project "
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count() = 0 Then
            Exit Sub
        ElseIf CStr(ds.Tables(0).Rows(0)("qdkname")) = "无" Or CStr(ds.Tables(0).Rows(0)("qdkname")) = "" Then
            txtqdk.Text = ""
        Else
            txtqdk.Text = CStr(ds.Tables(0).Rows(0)("qdkname"))
        End If
    End Sub
    '在底部的tab中加载dek
    Private Sub LoadDek(ByVal DirectoryPath As String)
        Dim ds As DataSet = Nothing
        Dim sql As String = "select dekname from prj_project "
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count() = 0 Then
            Exit Sub
        ElseIf CStr(ds.Tables(0).Rows(0)("dekname")) = "无" Or CStr(ds.Tables(0).Rows(0)("dekname")) = "" Then
            txtdek.Text = ""
        Else
            txtdek.Text = CStr(ds.Tables(0).Rows(0)("dekname"))
        End If
    End Sub
    ''' <summary>
    ''' 设置框架柱砼强度下拉框
    ''' </summary>
    Private Sub SetItemsValKJZ(ByVal row As Integer, ByVal col As Integer)
        ' The list is cleared before it is filled, so repeated calls don't pile up duplicates. It
        ' holds ten grades, C15 to C60 in steps of 5.
        gcomboKJZTQD.Items.Clear()
        gcomboKJZTQD.Items.Add("C15")
        gcomboKJZTQD.Items.Add("C20")
        gcomboKJZTQD.Items.Add("C25")
        gcomboKJZTQD.Items.Add("C30")
        gcomboKJZTQD.Items.Add("C35")
        gcomboKJZTQD.Items.Add("C40")
        gcomboKJZTQD.Items.Add("C45")
        gcomboKJZTQD.Items.Add("C50")
        gcomboKJZTQD.Items.Add("C55")
        gcomboKJZTQD.Items.Add("C60")
    End Sub
    ''' <summary>
    ''' 加载砼墙的下拉列表
    ''' </summary>
    Private Sub SetItemsValTQ(ByVal row As Integer, ByVal col As Integer)
        ' This is the same fixed C15–C60 list as the framework column combo, applied to the wall
        ' combo.
        gcomboTQTQD.Items.Clear()
        gcomboTQTQD.Items.Add("C15")
        gcomboTQTQD.Items.Add("C20")
        gcomboTQTQD.Items.Add("C25")
        gcomboTQTQD.Items.Add("C30")
        gcomboTQTQD.Items.Add("C35")
        gcomboTQTQD.Items.Add("C40")
        gcomboTQTQD.Items.Add("C45")
        gcomboTQTQD.Items.Add("C50")
        gcomboTQTQD.Items.Add("C55")
        gcomboTQTQD.Items.Add("C60")
    End Sub
    ''' <summary>
    ''' 如在梁板中添加下拉框
    ''' </summary>
    Private Sub SetItemsValLB(ByVal row As Integer, ByVal col As Integer)
        ' This is the same fixed C15–C60 list, applied to the beam-slab combo.
        gcomboLBTQD.Items.Clear()
        gcomboLBTQD.Items.Add("C15")
        gcomboLBTQD.Items.Add("C20")
        gcomboLBTQD.Items.Add("C25")
        gcomboLBTQD.Items.Add("C30")
        gcomboLBTQD.Items.Add("C35")
        gcomboLBTQD.Items.Add("C40")
        gcomboLBTQD.Items.Add("C45")
        gcomboLBTQD.Items.Add("C50")
        gcomboLBTQD.Items.Add("C55")
        gcomboLBTQD.Items.Add("C60")
    End Sub
    ''' <summary>
    ''' 设置其他构件中的砼强度的下拉列表
    ''' </summary>
    Private Sub SetItemsValQTGJ(ByVal row As Integer, ByVal col As Integer)
        ' This is the same fixed C15–C60 list, applied to the other-components combo.
        gcomboQTGJ.Items.Clear()
        gcomboQTGJ.Items.Add("C15")
        gcomboQTGJ.Items.Add("C20")
        gcomboQTGJ.Items.Add("C25")
        gcomboQTGJ.Items.Add("C30")
        gcomboQTGJ.Items.Add("C35")
        gcomboQTGJ.Items.Add("C40")
        gcomboQTGJ.Items.Add("C45")
        gcomboQTGJ.Items.Add("C50")
        gcomboQTGJ.Items.Add("C55")
        gcomboQTGJ.Items.Add("C60")
    End Sub
    '加载楼层信息表中数据
    Private Sub Loadprj_floor()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        sql = "select * from prj_floor "
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询楼层信息表不成功！") Then Exit Sub
        ' When prj_floor is empty, the grid keeps whatever rows it already shows instead of being
        ' cleared.
        If ds.Tables(0).Rows.Count() = 0 Then
            Exit Sub
        End If
        ' The grid is cleared only after rows are known to exist, so a reload replaces the floors
        ' instead of appending to them.
        grdfloor.Rows.Clear()
        For i As Integer = 0 To ds.Tables(0).Rows.Count() - 1
            grdfloor.Rows.Add()
            ' The row just added is always the last one, which is why every cell is addressed
            ' through Rows.Count - 1.
            grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(0).Value = ds.Tables(0).Rows(i)("floornum")
            grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(1).Value = ds.Tables(0).Rows(i)("tqd")
            grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(2).Value = ds.Tables(0).Rows(i)("floorheight")
            ' The ldm_height value goes through CSng before CStr, so the cell shows it in Single
            ' formatting.
            grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(3).Value = CStr(CSng(ds.Tables(0).Rows(i)("ldm_height")))
            ' Only a floor that IsFirstFloor accepts gets an editable height cell; that cell is
            ' read-only on every other floor.
            grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(3).ReadOnly = Not IsFirstFloor(CStr(ds.Tables(0).Rows(i)("floornum")))
            ' Rows numbered "1" or "基础层" get a locked floor-number cell, so those two floors can't
            ' be renumbered in the grid.
            If (CStr(grdfloor.Rows(grdfloor.Rows().Count() - 1).Cells(0).Value) = "1" Or CStr(grdfloor.Rows(grdfloor.Rows().Count() - 1).Cells(0).Value) = "基础层") Then
                grdfloor.Rows(grdfloor.Rows.Count() - 1).Cells(0).ReadOnly = True
            End If
        Next
    End Sub
    '加载当前工程表
    Private Sub Loadprj_project()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        sql = "select * from prj_project"
        g_Projectdb.SqlParameters.Clear()

        If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询当前工程表不成功！") Then Exit Sub
        If ds.Tables(0).Rows.Count() = 0 Then Exit Sub
        ' Only the first project row is used, and each column is converted to text with CStr.
        txtGCMC.Text = CStr(ds.Tables(0).Rows(0)("name"))
        txtGCDZ.Text = CStr(ds.Tables(0).Rows(0)("path"))
        txtJSDW.Text = CStr(ds.Tables(0).Rows(0)("createunit"))
        txtSGDW.Text = CStr(ds.Tables(0).Rows(0)("buildunit"))
        txtSJDW.Text = CStr(ds.Tables(0).Rows(0)("designunit"))
        txtGCLB.Text = CStr(ds.Tables(0).Rows(0)("projecttype"))
        txtJZMJ.Text = CStr(ds.Tables(0).Rows(0)("area"))
        txtBZR.Text = CStr(ds.Tables(0).Rows(0)("writer"))
        txtZH.Text = CStr(ds.Tables(0).Rows(0)("code"))
        txtBZDW.Text = CStr(ds.Tables(0).Rows(0)("writeunit"))
        txtBZRQ.Text = CStr(ds.Tables(0).Rows(0)("writerdata"))
        txtSWBG.Text = CStr(ds.Tables(0).Rows(0)("swsj_height"))
        txtZRBG.Text = CStr(ds.Tables(0).Rows(0)("zrsj_height"))
    End Sub
    ''' <summary>
    '''加载工程图纸中的tab的数据
    ''' </summary>
    Private Sub Loadprj_paper()
        If Me.tabPaper Is Nothing Then Exit Sub
        Dim ds As DataSet = Nothing
        Dim sql As String = Nothing
        ' Each tab index of tabPaper is used directly as the pid of prj_paper.
        For i As Integer = 0 To tabPaper.TabCount - 1
            Dim layerfrom As Integer = i
            sql = "select * from prj_paper where pid=?"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(layerfrom, Nothing, Nothing, Nothing)
            ' A failed query ends the whole loop, while a tab with no rows is simply skipped.
            If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询工程图纸信息表不成功！") Then Exit For
            If ds.Tables(0).Rows.Count() = 0 Then Continue For
            '图纸中的Ldm_height
            Dim ldmHeight As Double = GetLdmHeight()
            ' Only tabs 0–3 have grids, so any further tab is queried but not shown. Tab 2 is the
            ' only one that passes True as the last argument of Fillgrdpaper.
            Select Case layerfrom
                Case 0
                    Fillgrdpaper(grdPaper, ds, ldmHeight, False)
                Case 1
                    Fillgrdpaper(grdpaper1, ds, ldmHeight, False)
                Case 2
                    Fillgrdpaper(grdpaper2, ds, ldmHeight, True)
                Case 3
                    Fillgrdpaper(grdpaper3, ds, ldmHeight, False)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' 加载构件砼强度信息表
    ''' </summary>
    Private Sub Loadprj_cpt_TQD()
        If Me.tabPaper Is Nothing Then Exit Sub
        Dim ds As DataSet = Nothing
        Dim sql As String = Nothing
        ' The tab index selects the component type: 0 is 框架柱, 1 is 砼墙 and 2 is 梁板. The loop stops
        ' at a fourth tab.
        For i As Integer = 0 To tabTQD.TabCount - 1
            Dim type As String = ""
            If i = 0 Then
                type = "框架柱"
            ElseIf i = 1 Then
                type = "砼墙"
            ElseIf i = 2 Then
                type = "梁板"
            Else
                Exit For
            End If
            sql = "select * from prj_cpt_TQD where type=?"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(type, Nothing, Nothing, Nothing)
            If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询工程图纸信息表不成功！") Then Exit For
            ' A type with no rows leaves its grid untouched, because that grid is never cleared.
            If ds.Tables(0).Rows.Count() = 0 Then Continue For
            Dim grd As DataGridView = Nothing
            Select Case i
                Case 0
                    grd = Me.grdKJZ
                Case 1
                    grd = Me.grdTQ
                Case 2
                    grd = Me.grdlb
                Case Else
                    Exit Sub
            End Select
            grd.Rows.Clear()
            For j As Integer = 0 To ds.Tables(0).Rows.Count() - 1
                grd.Rows.Add()
                grd.Rows(j).Cells(0).Value = CStr(ds.Tables(0).Rows(j)("type"))
                ' A stored value of -100 stands for the foundation floor and is shown as "基础层".
                ' For example, layerfrom -100 and layerto 3 display as 基础层 and 3.
                If CInt(ds.Tables(0).Rows(j)("layerfrom")) = -100 Then
                    grd.Rows(j).Cells(1).Value = "基础层"
                Else
                    grd.Rows(j).Cells(1).Value = CStr(CInt(ds.Tables(0).Rows(j)("layerfrom")))
                End If
                If CInt(ds.Tables(0).Rows(j)("layerto")) = -100 Then
                    grd.Rows(j).Cells(2).Value = "基础层"
                Else
                    grd.Rows(j).Cells(2).Value = CStr(CInt(ds.Tables(0).Rows(j)("layerto")))
                End If

                grd.Rows(j).Cells(3).Value = CStr(ds.Tables(0).Rows(j)("value"))
            Next
        Next
    End Sub
    ''' <summary>
    ''' 加载tqdcol
    ''' </summary>
    Private Sub LoadTQD(ByRef tqdCol As Microsoft.VisualBasic.Collection, ByVal TQDType As String, ByVal grd As DataGridView, minfloorNum As Integer)
        ' When no grid is given, the method returns before adding the type, so tqdCol then has no
        ' key for that type.
        If grd Is Nothing Then Exit Sub
        '加入TQDType的tqdCol collection
        Dim tempTQDCol As New Microsoft.VisualBasic.Collection
        ' The inner collection is registered under the type key before it is filled. Because it is
        ' added by reference, the rows added below end up inside tqdCol.
        tqdCol.Add(tempTQDCol, TQDType, Nothing, Nothing)
        For i As Integer = 0 To grd.RowCount - 1
            Dim layerfrom As String = CStr(grd.Rows(i).Cells(1).Value)
            Dim layerTo As String = CStr(grd.Rows(i).Cells(2).Value)
            ' A range whose start and end are equal adds one entry keyed by that floor. Since each
            ' floor key may exist only once, Collection.Add throws if the ranges of two rows
            ' overlap.
            If layerfrom = layerTo Then
                tempTQDCol.Add(CStr(grd.Rows(i).Cells(3).Value), layerfrom, Nothing, Nothing)
            ElseIf layerfrom = "基础层" Then
                ' A range starting at the foundation adds "基础层" and then every floor from
                ' minfloorNum to layerTo except 0. For example, minfloorNum -2 and layerTo 3 give
                ' the keys 基础层, -2, -1, 1, 2 and 3.
                tempTQDCol.Add(CStr(grd.Rows(i).Cells(3).Value), layerfrom, Nothing, Nothing)
                For j As Integer = minfloorNum To CInt(layerTo)
                    If j = 0 Then Continue For
                    tempTQDCol.Add(CStr(grd.Rows(i).Cells(3).Value), CStr(j), Nothing, Nothing)
                Next
            Else
                ' Numbered ranges skip floor 0. For example, -1 to 2 gives the keys -1, 1 and 2
                ' with the same strength.
                For j As Integer = CInt(layerfrom) To CInt(layerTo)
                    If j = 0 Then Continue For
                    tempTQDCol.Add(CStr(grd.Rows(i).Cells(3).Value), CStr(j), Nothing, Nothing)
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' 加载tqd的collection
    ''' </summary>
    Private Sub LoadTQD(ByRef tqdCol As Microsoft.VisualBasic.Collection)
        '加入tqd的first collection
        tqdCol = New Microsoft.VisualBasic.Collection
        ' minfloorNum is the lower bound that is used only for rows starting at 基础层.
        Dim minfloorNum As Integer = PaperClass.GetMinLay()
        LoadTQD(tqdCol, "框架柱", Me.grdKJZ, minfloorNum)
        LoadTQD(tqdCol, "砼墙", Me.grdTQ, minfloorNum)
        LoadTQD(tqdCol, "梁板", Me.grdlb, minfloorNum)
    End Sub
    ''' <summary>
    ''' 得到构件的砼强度
    ''' </summary>
    Private Function GetTQD(ByVal TQQType As String, floorNum As Integer) As String
        Dim ds As DataSet = Nothing
        ' The parameters are the type, then floorNum twice, which matches a row whose range
        ' contains the floor. For example, floor 2 matches layerfrom 1 and layerto 5. Only the
        ' first matching value is returned, and "" is returned on failure or when nothing matches.
        Dim sql As String = "select value from prj_cpt_TQD where type=? and layerfrom<=? and layerto >=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(TQQType, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(floorNum, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(floorNum, Nothing, Nothing, Nothing)
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "") Then Return ""
        If ds.Tables(0).Rows.Count() = 0 Then
            Return ""
        Else
            Return CStr(ds.Tables(0).Rows(0)(0))
        End If
    End Function
    ''' <summary>
    '''获得设置砼强度与数据库匹配不一致的构件
    ''' </summary>
    Private Sub GetInsIds(tqdCol As Microsoft.VisualBasic.Collection, papertypeid As Integer, tqdType As String, ByRef insIds() As Integer)
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        '首先得到该类型图纸
        sql = "select id,layerfrom  from prj_paper where pid=? order by id"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(papertypeid, Nothing, Nothing, Nothing)
        ' On failure the method exits and insIds keeps the ids gathered so far.
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "加载所在楼层不成功！") Then Exit Sub
        ' When tqdCol has no entry for this type, the empty collection is used, so every lookup
        ' yields "".
        Dim tqdtqdcol As New Microsoft.VisualBasic.Collection
        If tqdCol.Contains(tqdType) Then
            tqdtqdcol = CType(tqdCol.Item(tqdType), Microsoft.VisualBasic.Collection)
        End If
        '填充type为tqdType的构件
        For lastindex As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim layerfrom As String = ""
            ' The value -100 becomes "基础层" so that it matches the keys LoadTQD builds.
            If CInt(ds.Tables(0).Rows(lastindex)("layerfrom")) = -100 Then
                layerfrom = "基础层"
            Else
                layerfrom = CStr(ds.Tables(0).Rows(lastindex)("layerfrom"))
            End If
            Dim tqd As String = ""
            If tqdtqdcol.Contains(layerfrom) Then
                tqd = CStr(tqdtqdcol.Item(layerfrom))
            End If

            ' GetTQD gets the raw stored floor, -100 for the foundation. When the grid strength
            ' equals the stored one, including both being "", the drawing is skipped.
            Dim lbTQD As String = GetTQD(tqdType, CInt(ds.Tables(0).Rows(lastindex)("layerfrom")))
            If tqd = lbTQD Then
                Continue For
            End If
            Dim cpt_Item_PId As Integer = CInt(ds.Tables(0).Rows(lastindex)("id"))
            Dim ds2 As DataSet = Nothing
            ' Only items under this drawing whose 砼强度 property is '随工程设置' are collected. Items
            ' with an explicit strength are left out.
            sql = "select a.id from ins_cpt_item a,ins_cpt_item_property b where a.pid=? and a.id=b.pid and b.name='砼强度' and b.value='随工程设置'"
            g_Projectdb.SqlParameters.Clear()
            g_Projectdb.SqlParameters.Add(cpt_Item_PId, Nothing, Nothing, Nothing)
            If Not g_Projectdb.QueryInterfacePara(sql, ds2, "") Then Continue For
            If ds2.Tables(0).Rows.Count() = 0 Then Continue For
            Dim oldLength As Integer = 0
            ' The first batch sizes the array exactly. Later batches grow it with ReDim Preserve,
            ' and oldLength marks where new ids start. For example, holding 3 ids and adding 2
            ' fills indexes 3 and 4, giving a length of 5.
            If insIds Is Nothing Then
                ReDim insIds(ds2.Tables(0).Rows.Count - 1)
            Else
                oldLength = insIds.Length
                ReDim Preserve insIds(insIds.Length - 1 + ds2.Tables(0).Rows.Count)
            End If

            For j As Integer = 0 To ds2.Tables(0).Rows.Count - 1
                insIds(oldLength + j) = CInt(ds2.Tables(0).Rows(j)(0))
            Next
        Next

    End Sub
    ''' <summary>
    ''' 获得设置砼强度与数据库匹配不一致的构件
    ''' </summary>
    Private Sub GetInsIds(tqdCol As Microsoft.VisualBasic.Collection, ByRef insIds() As Integer)
        ' insIds is reset so no ids survive from an earlier call, and it stays Nothing if no item
        ' differs. The drawing pids 2, 3 and 4 are paired with the three component types.
        insIds = Nothing
        '填充框架柱
        GetInsIds(tqdCol, 2, "框架柱", insIds)
        '填充砼墙
        GetInsIds(tqdCol, 3, "砼墙", insIds)
        '填充梁板
        GetInsIds(tqdCol, 4, "梁板", insIds)
    End Sub
    '加载其他构件砼强度信息表中的数据
    Private Sub Loadprj_cpt_TQD2()
        If Me.tabPaper Is Nothing Then Exit Sub
        Dim ds As DataSet = Nothing
        Dim sql As String = Nothing
        sql = "select * from prj_cpt_TQD2"
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询其他构件砼强度信息表不成功！") Then Exit Sub
        ' With an empty table the grid keeps its current rows; it is cleared only when data
        ' exists.
        If ds.Tables(0).Rows.Count() = 0 Then Exit Sub
        Me.grdQTGJ.Rows.Clear()
        For i As Integer = 0 To ds.Tables(0).Rows.Count() - 1
            Me.grdQTGJ.Rows.Add()
            ' The grid's columns are filled in order from the component class, strength and remark
            ' columns.
            Me.grdQTGJ.Rows(i).Cells(0).Value = CStr(ds.Tables(0).Rows(i)("cptclass"))
            Me.grdQTGJ.Rows(i).Cells(1).Value = CStr(ds.Tables(0).Rows(i)("tqd"))
            Me.grdQTGJ.Rows(i).Cells(2).Value = CStr(ds.Tables(0).Rows(i)("remark"))
        Next
    End Sub
    '加载梁头计算条件表
    Private Sub Loadprj_cpt_GirderTJ()
        Dim sql As String = Nothing
        Dim ds As DataSet = Nothing
        sql = "select * from prj_cpt_GirderTJ "
        g_Projectdb.SqlParameters.Clear()
        If Not g_Projectdb.QueryInterfacePara(sql, ds, "查询梁头计算条件表不成功！") Then Exit Sub
        If ds.Tables(0).Rows.Count() = 0 Then Exit Sub
        ' Only the first row of prj_cpt_GirderTJ fills the four girder-end boxes.
        txthntqd.Text = CStr(ds.Tables(0).Rows(0)("hntqd"))
        txtxs.Text = CStr(ds.Tables(0).Rows(0)("xs"))
        txtpj.Text = CStr(ds.Tables(0).Rows(0)("pj"))
        txtbjcs.Text = CStr(ds.Tables(0).Rows(0)("bjcs"))
    End Sub
#End Region

End Class
