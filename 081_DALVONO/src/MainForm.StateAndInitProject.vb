' Handles the main form's drawing-type and floor selectors, its component type/class lists and its
' property dialogs, and it starts and restarts a project. Most handlers query the project database
' through dbData: they clear SqlParameters, add the "?" values in order, then call
' QueryInterfacePara. They then fill combo boxes or switch the editing mode on ReckonObj.
' Selecting a drawing type reloads the floor list, and selecting a floor updates which layers are
' visible. IsSetNoneState is a shared flag. It lets a selection change made by code skip the reset
' to no-component mode that a change made by the user triggers. Startup runs in a fixed order:
' MainForm_Shown, then InitProject, then ProjClass.BeginForm.
Imports Func.ComponentMath
Imports ComponentLib
Imports SqlDB
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Shared ThreadLock As New Object


    ''' <summary>
    ''' Looks up the paper id for the given type and shows the matching drawing-type name in
    ''' ComboPaperType. IsSetNoneState is false while Text is assigned, so a SelectedIndexChanged
    ''' raised by that assignment does not call SetNoneState. The flag is set back to true on every
    ''' exit path.
    ''' </summary>
    Sub SetPaperTypeFloorNum(ByVal type As Integer) Handles CtlProper.UserCtlEvent
        IsSetNoneState = False
        Dim DS As DataSet
        Dim pid As Integer = Func.DBOperationClass.GetPaperId(type)
        Dim strSql As String = "select layerfrom,layerto , b.name from prj_paper a,prj_paper_type b where a.id=? and a.pid=b.id"
        DS = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(pid)
        ' Uses ":" to put the flag restore and Exit Sub on one line, so any failed or empty query
        ' leaves the combo text unchanged.
        If Not dbData.QueryInterfacePara(strSql, DS, "查询图纸出错") Then IsSetNoneState = True : Exit Sub
        If DS Is Nothing Then IsSetNoneState = True : Exit Sub
        If DS.Tables(0).Rows.Count = 0 Then IsSetNoneState = True : Exit Sub
        ComboPaperType.Text = DS.Tables(0).Rows(0)(2)
        IsSetNoneState = True
    End Sub


    ''' <summary>
    ''' SetNoneState, SetIn3DState and SetExit3DState all clear the temporary drawing and re-enable
    ''' both selectors. They differ only in the component mode they pass to ReckonObj.
    ''' </summary>
    Private Sub SetNoneState()
        DeleteTempDrawing()
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.None)
    End Sub

    Private Sub SetIn3DState()
        DeleteTempDrawing()
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.CAD3D)
    End Sub

    Private Sub SetExit3DState()
        DeleteTempDrawing()
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.CAD2D)
    End Sub


    ''' <summary>
    ''' Maps the selected drawing-type text to a fixed pid of 1, 2 or 3 and loads that type's
    ''' component categories into ComboType. Any other text leaves the list untouched.
    ''' </summary>
    Private Sub SetPub_cpt_type()
        Dim strSql As String = Nothing
        Dim ds As DataSet = Nothing
        Dim Selectstr As String
        Dim pid As Integer = 0
        Dim i As Integer
        Select Case ComboPaperType.Text
            Case "柱网平面图"
                pid = 1
            Case "结构平面图"
                pid = 2
            Case "建筑平面图"
                pid = 3
            Case Else
                Exit Sub
        End Select
        strSql = "select Classtypename from prj_papertype_classname where pid=?"

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(pid)
        If (Not dbData.QueryInterfacePara(strSql, ds, "加载构件分类出错！")) Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        ' Saves the current type and class text before clearing the items, because clearing can
        ' reset Text. The class text goes into the form-level classstr, and Setpub_cpt_class
        ' writes it back later.
        Selectstr = CtlProper.ComboType.Text
        classstr = CtlProper.ComboClass.Text
        CtlProper.ComboType.Items.Clear()
        For i = 0 To ds.Tables(0).Rows.Count - 1
            CtlProper.ComboType.Items.Add(ds.Tables(0).Rows(i).Item("classtypename"))
        Next
        CtlProper.ComboType.Text = Selectstr

    End Sub


    ''' <summary>
    ''' Fills ComboClass with the class names whose parent type matches ComboType's text, then
    ''' restores the class text saved in classstr by SetPub_cpt_type.
    ''' </summary>
    Private Sub Setpub_cpt_class()
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select a.typename from pub_cpt_class a ,pub_cpt_type b where b.cpttype=? and b.id=a. pid"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CtlProper.ComboType.Text)
        If Not dbData.QueryInterfacePara(strSql, ds, "查询构件类型表不成功！") Then Exit Sub
        CtlProper.ComboClass.Items.Clear()
        For Each mr As DataRow In ds.Tables(0).Rows
            CtlProper.ComboClass.Items.Add(mr.Item("typename"))
        Next
        CtlProper.ComboClass.Text = classstr
    End Sub

    ''' <summary>
    ''' Removes every object on the two layers resolved by GetRealFno from 99 and 98. Each id list
    ''' is checked for Nothing or zero length before its loop runs.
    ''' </summary>
    Public Sub DeleteTempDrawing()
        Dim fnos As Integer()
        fnos = Nothing
        CadObj.GetAllObjs(CadObj.GetRealFno(99), fnos)
        If fnos IsNot Nothing AndAlso fnos.Length > 0 Then
            For i = 0 To fnos.Length - 1
                CadObj.DeleteObject(CadObj.GetRealFno(99), fnos(i))
            Next
        End If
        Dim DataFnos As Integer()
        DataFnos = Nothing
        CadObj.GetAllObjs(CadObj.GetRealFno(98), DataFnos)
        If DataFnos Is Nothing Then Exit Sub
        If DataFnos.Length = 0 Then Exit Sub
        For i = 0 To DataFnos.Length - 1
            CadObj.DeleteObject(CadObj.GetRealFno(98), DataFnos(i))
        Next
    End Sub


    ''' <summary>
    ''' Returns the selected type and class texts, or empty strings when nothing is selected. One
    ''' particular type entry is also turned into an empty type string, so the property dialog is
    ''' opened with no type for it.
    ''' </summary>
    Private Sub GetProperIndex(ByRef Classtype As String, ByRef className As String)

        If CtlProper.ComboType.SelectedIndex = -1 Then
            Classtype = ""
        Else
            Classtype = CtlProper.ComboType.Text
            If Classtype = "轴网" Then
                Classtype = ""
            End If
        End If
        If CtlProper.ComboClass.SelectedIndex = -1 Then
            className = ""
        Else
            className = CtlProper.ComboClass.Text
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 for each combo that has no selection, otherwise its SelectedIndex. For example,
    ''' SelectedIndex -1 gives 0 and SelectedIndex 3 gives 3.
    ''' </summary>
    Private Sub GetProperIndex1(ByVal type As Integer, ByRef typeIndex As Integer, ByRef classIndex As Integer)
        Dim classname As String = Func.DBOperationClass.GetClassName(type)
        If CtlProper.ComboType.SelectedIndex = -1 Then
            typeIndex = 0
        Else
            typeIndex = CtlProper.ComboType.SelectedIndex
        End If
        If CtlProper.ComboClass.SelectedIndex = -1 Then
            classIndex = 0
        Else
            classIndex = CtlProper.ComboClass.SelectedIndex
        End If
    End Sub


    ''' <summary>
    ''' Opens the property dialog with pubid 0 for the type's class names. It then reloads the
    ''' component grid from the public or instance table, depending on IsPub.
    ''' </summary>
    Private Sub ProperEvent1(ByVal type As Integer) Handles CtlProper.ProperEvent1
        Dim clasTypeStr As String
        Dim classtype As String = Func.DBOperationClass.GetClassTypeName(type)
        clasTypeStr = Func.DBOperationClass.GetClassName(type)
        ComponentProper.ProperForm.IsZDYArea = False
        Dim selIndex As Integer
        Dim proper1 As New ComponentProper.ProperClass
        proper1.ShowProperDlg(PubProc.ProjectPath, PubProc.SysPath, dbData, CadObj, classtype, clasTypeStr, 0)
        ' The current grid row index is kept before reloading. Afterwards the third cell of that
        ' same row index is selected again. If the reloaded grid has fewer rows, no cell is
        ' selected.
        selIndex = 0
        If CtlProper.gridComponent.CurrentRow Is Nothing Then
            selIndex = 0
            If CtlProper.IsPub Then
                CtlProper.LoadPub_cpt_item()
            Else
                CtlProper.LoadIns_cpt_item()
            End If
        Else
            selIndex = CtlProper.gridComponent.CurrentRow.Index
            If CtlProper.IsPub Then
                CtlProper.LoadPub_cpt_item()
            Else
                CtlProper.LoadIns_cpt_item()
            End If
        End If
        If CtlProper.gridComponent.Rows.Count - 1 < selIndex Then Exit Sub
        CtlProper.gridComponent.CurrentCell = CtlProper.gridComponent.Rows(selIndex).Cells(2)
    End Sub

    ''' <summary>
    ''' Resets to no-component mode and opens the property dialog for the current type and class.
    ''' CadObj stays locked for the whole dialog. The Finally block unlocks it even when Exit Sub
    ''' leaves inside the Try.
    ''' </summary>
    Private Sub ProperEvent(ByVal IsDeFindArea As Boolean, ByVal pubid As Integer) Handles CtlProper.ProperEvent
        SetNoneState()
        Dim classtype As String = ""
        Dim clasTypeStr As String = ""
        GetProperIndex(classtype, clasTypeStr)
        Try
            CadObj.Lock()
            ' The custom-area flag is cleared only when the caller did not ask for area
            ' definition. If it was requested, the dialog decides whether the flag stays set.
            If Not IsDeFindArea Then
                ComponentProper.ProperForm.IsZDYArea = False
            End If
            Dim proper As New ComponentProper.ProperClass
            proper.ShowProperDlg(PubProc.ProjectPath, PubProc.SysPath, dbData, CadObj, classtype, clasTypeStr, pubid)
            ' When the dialog ends with the custom-area flag set, the public id it chose is copied
            ' to CtlProper before custom-area mode starts. Otherwise the grid is reloaded, but
            ' only if a class is selected.
            If ComponentProper.ProperForm.IsZDYArea Then
                CtlProper.PubID = ComponentProper.ProperForm.CurPubID
                ZDYArea()
                Exit Sub
            Else
                If CtlProper.ComboClass Is Nothing Then Exit Sub
                If CtlProper.ComboClass.Text = "" Then Exit Sub
                If CtlProper.gridComponent.CurrentRow Is Nothing Then
                    If CtlProper.IsPub Then
                        CtlProper.LoadPub_cpt_item()
                    Else
                        CtlProper.LoadIns_cpt_item()
                    End If
                Else
                    If CtlProper.IsPub Then
                        CtlProper.LoadPub_cpt_item()
                    Else
                        CtlProper.LoadIns_cpt_item()
                    End If
                End If
                CtlProper.SetGridCurrenCell()
            End If

        Finally
            CadObj.UnLock()
        End Try
    End Sub


    ''' <summary>
    ''' Updates the component toolbar for the chosen type and works out the layer code to edit from
    ''' the type text. The basic and miscellaneous types also use the class text. Text that matches
    ''' no case leaves Fno at 0.
    ''' </summary>
    Private Sub operationevent() Handles CtlProper.OperationEvent
        GjControl1.SetGjBtn(CtlProper.ComboType.Text)
        Dim Fno As Integer
        If Not LayerObj Is Nothing Then
            Select Case CtlProper.ComboType.Text
                Case "柱"
                    Fno = 101
                Case "墙,栏板(杆)"
                    Fno = 201
                Case "梁"
                    Fno = 301
                Case "板,楼梯"
                    Fno = 401
                Case "门窗洞"
                    Fno = 501
                Case "圈,反,过梁"
                    Fno = 308
                Case "墙体保温"
                    Fno = 604
                Case "装饰"
                    Fno = 601
                Case "杂项", "基础"
                    Select Case CtlProper.ComboClass.Text
                        Case "条形基础(桩承台)"
                            Fno = 801
                        Case "独立基础(桩承台)"
                            Fno = 805
                        Case "满堂基础(桩承台)"
                            Fno = 807
                        Case "基础梁"
                            Fno = 809
                        Case "底板防水"
                            Fno = 813
                        Case "侧壁防水"
                            Fno = 815
                        Case "上口防水"
                            Fno = 817
                        Case "底板后浇带"
                            Fno = 708
                        Case "集水井"
                            Fno = 827
                        Case "基坑开挖"
                            Fno = 822
                        Case "外墙脚手架"
                            Fno = 701
                        Case "建筑面积"
                            Fno = 703
                        Case "平整场地"
                            Fno = 705
                        Case "梁板墙后浇带"
                            Fno = 819
                        Case "空调板"
                            Fno = 824
                        Case "腰线"
                            Fno = 833
                        Case Else
                    End Select
                Case Else
            End Select


            ' The layer code is resolved against the current paper, and the result is stored both
            ' on the form and in the shared ReckonFormClass.EditFno. These steps run only when a
            ' layer tree object exists.
            EditFno = CadObj.GetRealFno(LayerObj.CadObj.CurPaper, Fno)
            ComponentLib.ReckonFormClass.EditFno = EditFno
        End If
        ' The 3D view's edit floor and pick restriction are reset every time, whether or not
        ' LayerObj exists.
        Me.CPT3D.SetEditFloornumFromFno(combofloor.Text)
        Me.CPT3D.SetPickRestrict(0)
    End Sub


    ''' <summary>
    ''' Enters custom-area mode using the public id passed by the event. Both selectors are locked
    ''' until one of the Set*State methods enables them again.
    ''' </summary>
    Private Sub ZDYAreaEvent(ByVal pubid As Integer) Handles CtlProper.ZDYAreaEvent
        CtlProper.ComboType.Enabled = False
        CtlProper.ComboClass.Enabled = False
        CtlProper.PubID = pubid
        Me.ReckonObj.SetComponentMode(ComponentType.ZDYArea)
    End Sub

    ''' <summary>
    ''' Same as ZDYAreaEvent but it does not set PubID, so the caller must set CtlProper.PubID
    ''' first, as ProperEvent does.
    ''' </summary>
    Private Sub ZDYArea()
        CtlProper.ComboType.Enabled = False
        CtlProper.ComboClass.Enabled = False
        Me.ReckonObj.SetComponentMode(ComponentType.ZDYArea)
    End Sub

    Private Sub mnViewAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniViewAttribute.Click
        BtnProper_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Creates a new PrjParamClass and loads its saved values. ToolStripBtnNew_Click later writes
    ''' paperid and papertype back through Prjclass.SaveParam.
    ''' </summary>
    Public Sub InitPrjParam()
        Prjclass = New PrjParamClass
        Prjclass.InitParam()
    End Sub

    ''' <summary>
    ''' Loads the drawing-type names from g_Projectdb in id order, then selects the saved type.
    ''' papertype is stored as index + 1, so 0 means "not set" and selects the first entry; for
    ''' example papertype 3 selects index 2.
    ''' </summary>
    Sub LoadPrj_Paper_type()
        Dim ds As DataSet = Nothing
        Dim strSql As String
        strSql = "select name from prj_paper_type order by id"

        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.QueryInterfacePara(strSql, ds, "查询图纸类型出错！")
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim i As Integer
        ComboPaperType.Items.Clear()
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ComboPaperType.Items.Add(ds.Tables(0).Rows(i).Item("name"))
        Next
        If ComboPaperType.Items.Count > 0 Then
            If Prjparam.papertype = 0 Then
                ComboPaperType.SelectedIndex = 0
            Else
                ComboPaperType.SelectedIndex = Prjparam.papertype - 1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Lists the floor ranges of the given drawing type as "from~to". The PaperType 2 branch also
    ''' adds each floor's elevation in metres after the number. The value -100 in either column is
    ''' shown as the foundation-level label.
    ''' </summary>
    Sub LoadPrj_paper_floor(ByVal PaperType As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String
        Dim i As Integer
        strSql = "select layerfrom ,layerto  from prj_paper where pid=? order by id"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(PaperType)
        g_Projectdb.QueryInterfacePara(strSql, ds, "查询所在楼层出错！")
        If ds Is Nothing Then
            combofloor.Text = ""
            Exit Sub
        End If
        Dim combfromFloor As Integer = 0

        ' Remembers the starting floor before the list is rebuilt. It comes from the current text,
        ' or from the saved paper id when the text is empty, so a nearby range can be selected
        ' again afterwards.
        If combofloor.Text = "" Then
            combfromFloor = Func.PaperClass.Getlayerfrom(Prjparam.paperid)
        Else
            combfromFloor = Func.PaperClass.Getlayerfrom(combofloor.Text)
        End If

        combofloor.Items.Clear()
        Dim beglayerstr As String
        Dim endlayerstr As String
        If PaperType = 2 Then
            For i = 0 To ds.Tables(0).Rows.Count - 1
                beglayerstr = ""
                endlayerstr = ""
                If CInt(ds.Tables(0).Rows(i).Item("layerfrom")) = -100 Then
                    beglayerstr = "基础层(" & Func.PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    beglayerstr = CStr(ds.Tables(0).Rows(i).Item("layerfrom")) & "(" & Func.PaperClass.GetfloorJGBG(g_Projectdb, CInt(ds.Tables(0).Rows(i).Item("layerfrom"))) & "m)"
                End If

                If CInt(ds.Tables(0).Rows(i).Item("layerto")) = -100 Then
                    endlayerstr = "基础层(" & Func.PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    endlayerstr = CStr(ds.Tables(0).Rows(i).Item("layerto")) & "(" & Func.PaperClass.GetfloorJGBG(g_Projectdb, CInt(ds.Tables(0).Rows(i).Item("layerto"))) & "m)"
                End If
                combofloor.Items.Add(beglayerstr & "~" & endlayerstr)
            Next
        Else
            For i = 0 To ds.Tables(0).Rows.Count - 1
                beglayerstr = ""
                endlayerstr = ""
                If CInt(ds.Tables(0).Rows(i).Item("layerfrom")) = -100 Then
                    beglayerstr = "基础层"
                Else
                    beglayerstr = ds.Tables(0).Rows(i).Item("layerfrom")
                End If
                If CInt(ds.Tables(0).Rows(i).Item("layerto")) = -100 Then
                    endlayerstr = "基础层"
                Else
                    endlayerstr = ds.Tables(0).Rows(i).Item("layerto")
                End If
                combofloor.Items.Add(beglayerstr & "~" & endlayerstr)
            Next
        End If

        Dim j As Integer
        Dim layerto As Integer
        ' Selects the first range whose upper floor is at or above the remembered start. For
        ' example, with items "1~2" and "3~5" and a remembered start of 3, "3~5" is selected. If
        ' none matches, the first item is used when the list has any.
        For j = 0 To combofloor.Items.Count - 1
            layerto = Func.PaperClass.Getlayerto(combofloor.Items.Item(j))
            If layerto >= combfromFloor Then
                combofloor.SelectedIndex = j
                Exit Sub
            End If
        Next
        If combofloor.Items.Count = 0 Then Exit Sub
        combofloor.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Builds the status-bar text from the selected range: the start elevation, the floor height
    ''' and the number of floors. A bound of -100 is replaced by one below GetMinLay. For example,
    ''' "3~5" gives 5 - 3 + 1 = 3 floors, and a height of 3000 is shown as 3 m.
    ''' </summary>
    Private Sub SetFloorInfo(ByVal txtfloor As String)
        Dim from As Integer = Func.PaperClass.Getlayerfrom(txtfloor)
        Dim froml As Integer = from
        Dim tol As Integer
        Dim lay As Single
        If from = -100 Then
            from = Func.PaperClass.GetMinLay
            from = from - 1
        End If
        Dim toto As Integer = Func.PaperClass.Getlayerto(txtfloor)
        If toto = -100 Then
            toto = Func.PaperClass.GetMinLay()
            toto = toto - 1
        End If
        lay = Func.PaperClass.GetfloorLDMBG(g_Projectdb, froml)
        tol = Func.PaperClass.GetFloorHeight(froml)
        ToolStripStatusLblFloorInfo.Text = "本图纸信息： 楼层起点标高：" & lay & "m；  层高：" & CTDbl(tol / 1000) & "m 层数：" & toto - from + 1 & "层"
    End Sub


    ''' <summary>
    ''' The floor list is reloaded before CalPaperId, so the paper id uses the new type's floor
    ''' text. The method then hides all layers and shows only those of the papers on the selected
    ''' range's start floor.
    ''' </summary>
    Private Sub ComboPaperType_SelectedIndexchanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPaperType.SelectedIndexChanged
        If IsSetNoneState Then
            SetNoneState()
        End If
        ' The selected index itself is passed as the type number, so the "PaperType = 2" elevation
        ' format applies to the third entry in the list.
        LoadPrj_paper_floor(ComboPaperType.SelectedIndex)
        CtlProper.CalPaperId(ComboPaperType.Text, combofloor.Text)
        Me.GjControl1.SetViseble(ComboPaperType.Text)
        Func.LayerVisibleClass.SetAllLayerUnVisible(dbData, CadObj)
        Dim PaperIds As Integer()
        PaperIds = Nothing
        Func.PaperClass.CalPaperIds(dbData, Func.PaperClass.Getlayerfrom(combofloor.Text), PaperIds)
        Func.LayerVisibleClass.SetfloorLayerVisible(dbData, CadObj, PaperIds)
        SetFloorInfo(combofloor.Text)
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Recomputes the paper id for the new floor. When the layer panel is visible, it rebuilds the
    ''' component, 3D and CAD layer trees with fresh objects bound to the same CadObj and dbData. It
    ''' then shows only the selected floor's layers and repaints.
    ''' </summary>
    Private Sub combofloor_SelectedIndexchanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combofloor.SelectedIndexChanged
        If IsSetNoneState Then
            SetNoneState()
        End If
        CtlProper.CalPaperId(ComboPaperType.Text, combofloor.Text)
        If pnlLayer.Visible Then
            LayerObj = New LayerClass()
            LayerObj.CadObj = Me.CadObj
            LayerObj.dbData = Me.dbData
            LayerObj.LayerLoad(TreeLayer, combofloor.Text)
            Layer3DObj1 = New CPT3D.Layer3DClass1
            Layer3DObj1.CadObj = Me.CadObj
            Layer3DObj1.dbData = Me.dbData
            Layer3DObj1.LayerLoad(TreeLayer3D)
            LayerCAD = New ComponentLib.LayerCADClass
            LayerCAD.CadObj = Me.CadObj
            LayerCAD.dbData = Me.dbData
            LayerCAD.LayerLoad(Me.TreeCADLayer)
        End If
        Func.LayerVisibleClass.SetAllLayerUnVisible(dbData, CadObj)
        Dim PaperIds As Integer()
        PaperIds = Nothing
        Func.PaperClass.CalPaperIds(dbData, Func.PaperClass.Getlayerfrom(combofloor.Text), PaperIds)
        Func.LayerVisibleClass.SetfloorLayerVisible(dbData, CadObj, PaperIds)
        CadObj.Repaint(1)

        SetFloorInfo(combofloor.Text)
    End Sub

    Private Sub mnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAbout.Click
        AboutBox.ShowDialog()
    End Sub


    ''' <summary>
    ''' Reads the distinct fno values of every prj_paper_fno row with a non-zero pid from the
    ''' default main database under the application folder. That database is separate from the
    ''' project's dbData. On a failed or empty query the collection stays empty, not Nothing.
    ''' </summary>
    Private Sub GetCPTFnos(ByRef fnoscoll As Collection)
        fnoscoll = New Collection
        Dim maindb As SqlDB.DbClass
        Dim strSql As String = "select fno from prj_paper_fno where pid<>0 "
        Dim ds As DataSet = Nothing
        Dim Fnostr As String
        maindb = New DbClass()
        Dim path As String
        path = Application.StartupPath & "\data\default\MainDB.sdf"
        maindb.DbLogin(path, "YOUR_DB_PASSWORD")
        maindb.SqlParameters.Clear()
        If Not maindb.QueryInterfacePara(strSql, ds, "") OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Fnostr = ds.Tables(0).Rows(i).Item("fno")
            ' The fno string is used as both item and key. Checking Contains first is needed
            ' because Collection.Add raises an error for a key that already exists.
            If fnoscoll.Contains(Fnostr) Then
            Else
                fnoscoll.Add(Fnostr, Fnostr)
            End If

        Next
    End Sub


    ''' <summary>
    ''' The layer-code set and the system path are given to CadObj before anything else. If the CAD
    ''' engine is not running, the form closes before project initialisation. IsFirst is set to true
    ''' so that InitProject does the one-time setup.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim fnoscoll As Collection = Nothing
        GetCPTFnos(fnoscoll)
        CadObj.fnosColl = fnoscoll
        Me.Text = "远帆三维算量"
        PubProc.SysPath = System.Windows.Forms.Application.StartupPath
        CadObj.SetSysPath(PubProc.SysPath)
        If Not CadObj.IsRunning() Then
            Me.Close()
            Exit Sub
        End If
        IsFirst = True
        InitProject(False)
    End Sub

    ''' <summary>
    ''' On the first call this connects the undo/redo controls, the offset boxes, ReckonObj, the
    ''' function and CAD-import libraries and the drawing panel. Then it opens the project chooser
    ''' with no file. Later calls only reopen the chooser, given the current database's file path.
    ''' If BeginForm fails, the form closes and the hot keys are not set.
    ''' </summary>
    Private Sub InitProject(ByVal newProj As Boolean)
        ProjClass.LoginDefDB(PubProc.sysData)
        If (IsFirst) Then
            CadObj.SetRedoUndo(mniReDo, mniUndo, ToolBtndo, ToolBtnUndo)
            CadObj.SetOffset(txtX, txtY)
            ReckonObj.Init(CadObj, Me.CPT3D, PubProc.SysPath, dbData, CtlProper)
            Dim Init1 As New Func.Init
            Init1.Init(dbData, PubProc.SysPath)
            Dim cadinit As New CADIntoLib.Init
            cadinit.Init(dbData, PubProc.SysPath)
            ReckonObj.Load(Me, Me.pnlDraw)
            CadObj.statusTip = stsPos
            CadObj.statusNumTip = stsNumtip
            Dim projectffff As New ProjClass
            If Not projectffff.BeginForm(CadObj, dbData, Nothing) Then
                Close()
                Exit Sub
            Else
                ReckonObj.ProjectPath = PubProc.ProjectPath
                If Not PubProc.ProjectPath Is Nothing Then
                    RefreshFormText()
                End If
                ' IsFirst is cleared only after a successful first open. If the first open fails,
                ' the form closes with the flag still set.
                IsFirst = False
            End If
        Else
            Dim dbfilePath As String = dbData.m_cn.DataSource
            Dim projectffff As New ProjClass
            If Not projectffff.BeginForm(CadObj, dbData, dbfilePath) Then
                Close()
                Exit Sub
            Else
                ReckonObj.ProjectPath = PubProc.ProjectPath
                If Not PubProc.ProjectPath Is Nothing Then
                    RefreshFormText()
                End If
            End If
        End If
        hotKey.SetMainForm(Me, CadObj, dbData)
    End Sub

    ''' <summary>
    ''' Builds the title from ProjectPath, which ends with a separator that is cut off first. For
    ''' example, "C:\Proj\A\" becomes "C:\Proj\A", so the title shows "A", then the full path, then
    ''' the current paper name.
    ''' </summary>
    Sub RefreshFormText()
        Dim str As String = PubProc.ProjectPath.Substring(0, PubProc.ProjectPath.Length - 1)
        Me.Text = "远帆三维算量-[" & str.Substring(str.LastIndexOfAny("\/".ToCharArray()) + 1) & "-" & str & "-" & GetPaperName() & "]"
    End Sub

    ''' <summary>
    ''' A CurPaper of 0 means no paper is set. If the query fails, the same placeholder text is
    ''' returned. If no row is found, a message box is shown and a different placeholder is
    ''' returned.
    ''' </summary>
    Private Function GetPaperName() As String
        If CadObj.CurPaper = 0 Then
            Return "未设置图纸信息，请先设置"
        End If
        Dim ds As DataSet = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CadObj.CurPaper)
        If Not dbData.QueryInterfacePara("Select name from prj_paper where id=?", ds, "查询图纸信息不成功") Then Return "未设置图纸信息，请先设置"
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox("图纸设置不正确！")
            Return "图纸设置不正确"
        End If
        Return ds.Tables(0).Rows(0)(0)
    End Function

    ''' <summary>
    ''' Save is enabled in the project menu only while CadObj reports unsaved changes.
    ''' </summary>
    Private Sub pmnProject_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pmnProject.DropDownOpening
        mniSave.Enabled = CadObj.DataChanged
    End Sub


    Private Sub mniNewProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniNewProj.Click
        ToolStripBtnNew_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Resets the editing mode first, then asks whether to save unsaved changes. Choosing Cancel
    ''' stops before anything is stored. Otherwise the current paper id and the drawing type as
    ''' index + 1 are saved, and the project is started again through InitProject(True).
    ''' </summary>
    Private Sub ToolStripBtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnNew.Click
        SetNoneState()
        If CadObj.DataChanged Then
            Dim saverst As MsgBoxResult = MsgBox("是否保存当前项目内容?", MsgBoxStyle.YesNoCancel)
            Select Case saverst
                Case MsgBoxResult.Yes
                    CadObj.Save()
                Case MsgBoxResult.No
                    CadObj.Cancel()
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        Prjparam.paperid = CadObj.CurPaper
        Prjparam.papertype = ComboPaperType.SelectedIndex + 1
        Prjclass.SaveParam()
        Me.Text = "远帆三维算量"
        InitProject(True)
    End Sub

    Private Sub mniOpenProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniOpenProj.Click
        ToolStripBtnOpen_Click(Nothing, Nothing)
    End Sub
End Class
