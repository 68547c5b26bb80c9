' Lets the user keep a list of wall-conversion settings and run them against the CAD drawing, then
' saves the list when the form closes. On load, rows of CAD_Save_fno_Wall are read into
' WallChangleNeed records in wallList and shown in GridSet, and the grid rows and the list entries
' share the same order. Add, update and delete keep the two in step, and an optional selection
' pass fills selectFno and selectFid. The convert button turns each record's drawing objects into
' lines and arcs for wallChangleClass. On close the table is cleared and rewritten from wallList.
' Init must run before the form is used, because every CAD handler reads CadObj and ReckonObj.
Imports CadLib
Imports CadLib.CadCore
Imports Func
Imports Func.PaperClass

Public Class WallForm

    Dim CadObj As CadLib.CadCore
    Dim ReckonObj As ReckonFormClass
    Dim tree As TreeView

    Public Sub Init(ByVal cad As CadCore, ByVal Reckon As ReckonFormClass, ByVal tree As TreeView)
        CadObj = cad
        ReckonObj = Reckon
        Me.tree = tree
    End Sub
    ''' <summary>
    ''' Set as the current component of ReckonObj only while a selection pass is running.
    ''' </summary>
    Private getSign As New GetSignsLineClass
    Private Sub WallForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 of ComfanWei means the whole drawing. Index 1 appears only after a selection
        ' pass and means the selected objects.
        ComfanWei.SelectedIndex = 0
        GetTable()
    End Sub


    ''' <summary>
    ''' Parallel arrays from the last selection. The same index in both gives the layer number and
    ''' the object id of one selected object.
    ''' </summary>
    Private selectFno() As Integer = Nothing
    Private selectFid() As Integer = Nothing
    Private towps(1) As PointDouble

    ''' <summary>
    ''' The entry at index i always belongs to grid row i. Deleting and updating rows depend on this
    ''' order.
    ''' </summary>
    Public wallList As New ArrayList
    Private MouseFlag As Boolean = False
    Private Sub GetTable()
        Dim sqlStr As String = "select * from CAD_Save_fno_Wall"
        Dim myData As DataSet = Nothing
        ' The parameter list on g_db is shared, so it is cleared before every query to stop
        ' earlier values from leaking in.
        g_db.SqlParameters.Clear()
        Dim layerfno As Integer, fno As Integer, layerNAME As String
        If g_db.QueryInterfacePara(sqlStr, myData, "查询转化墙保存图层出错") = False Then
            Return
        End If
        If IsNothing(myData) = False Then
            If myData.Tables(0).Rows.Count = 0 Then Return

            For j As Integer = 0 To myData.Tables(0).Rows.Count - 1
                Dim record As New WallChangleNeed
                Dim name As String = ""
                Dim useName As String = ""
                Dim mcdname As String = ""
                record.layerfnocol = New Collection()
                record.layernamecol = New Collection()
                record.mcdFnoCol = New Collection()
                record.mcdNameCol = New Collection()
                record.widecol = New Collection()

                ' Each row stores its layer lists and sizes as comma-separated text. For example,
                ' "3,5," splits into "3", "5" and "". The empty last piece fails IsNumeric and is
                ' skipped.
                record.type = myData.Tables(0).Rows(j)("type")

                Dim fnos As String = myData.Tables(0).Rows(j)("wfno")
                Dim ss = fnos.Split(",")

                If Not ss Is Nothing AndAlso ss.Length <> 0 Then
                    For i As Integer = 0 To ss.Length - 1
                        If IsNumeric(ss(i)) Then
                            layerfno = ss(i)
                            ' A stored number is turned into a real fno only to look up the layer
                            ' name. The stored number itself is what goes into the collections.
                            fno = LayerObjectClass.GetFNO(layerfno)
                            layerNAME = GetlayerNameBYfno(fno)
                            name = name & layerNAME & ","
                            ' The two collections are mirror maps: one is keyed by layer name and
                            ' the other by layer number. A repeated key within one row makes
                            ' Collection.Add raise an error.
                            record.layerfnocol.Add(layerfno, layerNAME)
                            record.layernamecol.Add(layerNAME, layerfno)
                        End If
                    Next

                    Dim mcdfnos As String = myData.Tables(0).Rows(j)("mfno")
                    ss = mcdfnos.Split(",")
                    If Not ss Is Nothing AndAlso ss.Length <> 0 Then
                        For i As Integer = 0 To ss.Length - 1
                            If IsNumeric(ss(i)) Then
                                layerfno = ss(i)
                                fno = LayerObjectClass.GetFNO(layerfno)
                                layerNAME = GetlayerNameBYfno(fno)
                                mcdname = mcdname & layerNAME & ","
                                record.mcdFnoCol.Add(layerfno, layerNAME)
                                record.mcdNameCol.Add(layerNAME, layerfno)
                            End If
                        Next
                    End If

                    Dim sizes As String = myData.Tables(0).Rows(j)("size")
                    ss = sizes.Split(",")
                    If Not ss Is Nothing AndAlso ss.Length <> 0 Then
                        For i As Integer = 0 To ss.Length - 1
                            If IsNumeric(ss(i)) Then
                                record.widecol.Add(ss(i))
                            End If
                        Next
                        ' Split never returns an empty array, so this branch always runs. Each
                        ' database row therefore adds exactly one grid row and one list entry,
                        ' which keeps their indices matched.
                        GridSet.Rows.Add(name, record.type, sizes, mcdname)
                        wallList.Add(record)
                    End If
                End If
            Next
        End If
    End Sub


    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelect.Click
        '选择墙的范围
        Me.Visible = False
        ReckonObj.SetCurComponet(getSign)
        If SetInitState("选择转化墙的范围") = False Then
            Me.Visible = True
            ReckonObj.SetCurComponet(Nothing)
            Return
        End If
        ' The two handlers remove themselves when the selection ends, so each pass adds them only
        ' once.
        AddHandler CadObj.ComponentRightClick, AddressOf ComponentSelectRightClick
        AddHandler CadObj.ComponentKeyPress, AddressOf ComponentSelectKeyPress
    End Sub
    Private Function SetInitState(ByVal str As String) As Boolean
        Dim fno() As Integer
        ' Only layers whose layershow flag is 1 are offered to the selection tool. The method
        ' returns False if the query fails or no such layer exists.
        Dim sqlstr As String = "select fno from prj_layer_cad a,prj_layerCAD_set b where a.fileName=b.filename and a.layername=b.layername and b.layershow=1"
        Dim myData As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, myData, "查询fno出错") = False Then Return False
        If myData.Tables(0).Rows.Count = 0 Then Return False
        ReDim fno(myData.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To myData.Tables(0).Rows.Count - 1
            ' Layer numbers are scoped to the current paper. For example, paper 3 and layer 12
            ' give 3*100000+12 = 300012.
            fno(i) = CADpaperid * 100000 + CInt(myData.Tables(0).Rows(i)(0))
        Next
        CadObj.SetTool(ToolInfo.selectset, fno, True)
        CadObj.SetCursor(CadLib.CursorType.Cross)
        CadObj.SetTipInfo(TipType.LeftButtonInfo, str)
        CadObj.ClearSelected()
        Return True
    End Function
    ''' <summary>
    ''' Ends a selection pass. The selected objects are stored, the handlers are detached, and the
    ''' cursor and tips are reset.
    ''' </summary>
    Private Sub ComponentSelectRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        selectFno = CadObj.SelectFno
        selectFid = CadObj.SelectFid
        RemoveHandler CadObj.ComponentRightClick, AddressOf ComponentSelectRightClick
        RemoveHandler CadObj.ComponentKeyPress, AddressOf ComponentSelectKeyPress
        Me.Visible = True
        ' The "current selected graphics" item is added only the first time a selection is made.
        ' Later passes just select it again.
        If ComfanWei.Items.Count <= 1 Then
            ComfanWei.Items.Add("当前选择的图形")
        End If
        ComfanWei.SelectedIndex = 1
        CadObj.SetCursor(CadLib.CursorType.Arrow)
        CadObj.SetTipInfo(TipType.LeftButtonInfo, "")
        CadObj.SetStatusTip("")
        ReckonObj.SetCurComponet(Nothing)

    End Sub
    Private Sub ComponentSelectKeyPress(ByVal key As Integer)
        ' Any key ends the selection in the same way as a right click.
        ComponentSelectRightClick(0, 0, False)
    End Sub
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Dim form = New WallSetForm
        form.Owner = Me
        ' The last argument picks the dialog mode: 0 adds a record, and 1 edits one after formLoad
        ' has filled in its collections.
        form.Init(CadObj, ReckonObj, Me, 0)
        form.ShowDialog()
    End Sub

    Private Sub BtnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDel.Click
        If GridSet.CurrentRow Is Nothing Then Return
        ' Removes the same index from the list and the grid, which keeps the pairing between them.
        wallList.RemoveAt(GridSet.CurrentRow.Index)
        GridSet.Rows.Remove(GridSet.CurrentRow)
    End Sub

    Private Sub BtnUpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpt.Click

        If GridSet.CurrentRow Is Nothing Then Return
        Dim form = New WallSetForm
        form.Owner = Me
        form.Init(CadObj, ReckonObj, Me, 1)
        Dim record As WallChangleNeed = wallList(GridSet.CurrentRow.Index)
        form.formLoad(record.layernamecol, record.layerfnocol, record.widecol, record.type, record.mcdFnoCol, record.mcdNameCol)
        form.ShowDialog()
    End Sub

    Private Sub BtnChangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChangle.Click
        If wallList Is Nothing Then Return
        If wallList.Count = 0 Then Return
        Dim layerfrom As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        ' The conversion needs the architectural floor plan paper for the current floor. A paper
        ' id of 0 means that paper has not been set.
        Dim paperid As Integer = Func.PaperClass.GetPaperId("建筑平面图", layerfrom)
        If paperid = 0 Then
            MsgBox("该楼层的建筑平面图未设置", MsgBoxStyle.Information, "信息提示")
            Return
        End If
        Dim objs() As Integer = Nothing
        Dim wchangle As Func.MarqueeProgressClass = New Func.MarqueeProgressClass
        ' Finally ends the progress display even if a conversion step throws.
        Try
            wchangle.StartProgress("正在进行墙转化")
            Dim changeObj As New wallChangleClass
            changeObj.CadObj = Me.CadObj
            changeObj.ReckonObj = Me.ReckonObj
            changeObj.ProjectPath = ReckonObj.ProjectPath
            changeObj.paperid = paperid
            ' One converter instance is set up once and reused for every record. Only its
            ' properties are changed per record through SetProper.
            changeObj.Init()
            ' Called once, before any record is converted.
            CadObj.NewStep()
            For i As Integer = 0 To wallList.Count - 1
                Dim wallset As WallChangleNeed = wallList(i)
                Dim changogb As GraphicsBlock
                ' Each record starts with empty line and arc collections, so shapes from one
                ' record never reach another.
                Dim linecol As New Collection()
                Dim arccol As New Collection()
                Dim mcdcol As New Collection()
                Dim fno As Integer
                For jjj As Integer = 1 To wallset.layerfnocol.Count
                    fno = wallset.layerfnocol(jjj)
                    If ComfanWei.SelectedIndex = 0 Then
                        '整个图形
                        CadObj.GetAllObjs(fno, objs)
                        If Not objs Is Nothing AndAlso objs.Length <> 0 Then
                            For j = 0 To objs.Length - 1
                                changogb = CadObj.GetObjValue(fno, objs(j))
                                GraphicsAdd(changogb, linecol, arccol)
                            Next
                        End If
                    ElseIf ComfanWei.SelectedIndex = 1 Then
                        '当前选择的图形
                        If selectFno IsNot Nothing AndAlso selectFno.Length <> 0 Then
                            For j = 0 To selectFno.Length - 1
                                ' Only selected objects that lie on this record's layer are used.
                                If selectFno(j) = fno Then
                                    changogb = CadObj.GetObjValue(fno, selectFid(j))
                                    GraphicsAdd(changogb, linecol, arccol)
                                End If
                            Next
                        End If
                    End If
                Next
                changeObj.SetProper(wallset.type, wallset.widecol, linecol, arccol, wallset.mcdFnoCol)
                changeObj.Wchangle()
            Next
            CadObj.Repaint()
        Finally
            wchangle.EndProgress()
        End Try

        ReckonObj.SetCurComponet(Nothing)
        CadObj.ClearSelected()
        MsgBox("转化墙完成", MsgBoxStyle.Information, "转化完成")
        CadObj.PanelDraw.Focus()

    End Sub

    ''' <summary>
    ''' Breaks a drawing object into the line and arc shapes the converter uses. Types other than
    ''' polyline, arc and union are ignored.
    ''' </summary>
    Private Sub GraphicsAdd(ByVal obj As GraphicsBlock, ByRef lines As Collection, ByRef arcs As Collection)
        If TypeOf obj Is PolyLineBlock Then
            ' Each pair of neighbouring vertices becomes one line.
            For k As Integer = 0 To DirectCast(obj, PolyLineBlock).ps.Length - 2
                Dim line1 As LineShape = New LineShape
                line1.Pt1 = DirectCast(obj, PolyLineBlock).ps(k)
                line1.pt2 = DirectCast(obj, PolyLineBlock).ps(k + 1)
                lines.Add(line1)
            Next
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc1 As ArcShape = New ArcShape
            ' The centre and radius are taken from the arc's bounding rectangle.
            arc1.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            arc1.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' The angles are mirrored, and start and end swap because mirroring reverses
            ' direction. For example, StartAng 30 and EndAng 90 give 270 to 330.
            arc1.StartAngle = 360 - DirectCast(obj, ArcBlock).EndAng
            arc1.EndAngle = 360 - DirectCast(obj, ArcBlock).StartAng
            arcs.Add(arc1)
        ElseIf TypeOf obj Is UnionBlock Then
            ' Union members are walked recursively. Collection indices start at 1.
            For i As Integer = 1 To DirectCast(obj, UnionBlock).data.Count
                GraphicsAdd(DirectCast(obj, UnionBlock).data.Item(i), lines, arcs)
            Next
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    Private Sub SaveFno()
        ' Ids are handed out one after another, starting from the table's next id and going up by
        ' one per record.
        Dim id As Integer = DBOperationClass.GetTableNextID("CAD_Save_fno_Wall")
        For i As Integer = 0 To wallList.Count - 1
            Dim record As WallChangleNeed = wallList(i)
            Dim fnoStr As String = ""
            Dim m1 As String = ""
            Dim size As String = ""
            For j As Integer = 1 To record.layerfnocol.Count
                ' Written in the same comma-terminated form that GetTable splits, and the trailing
                ' empty piece is skipped there.
                fnoStr = fnoStr & CStr(record.layerfnocol(j)) & ","
            Next
            For k As Integer = 1 To record.mcdFnoCol.Count
                m1 = m1 & CStr(record.mcdFnoCol(k)) & ","
            Next
            For k As Integer = 1 To record.widecol.Count
                size = size & CStr(record.widecol(k)) & ","
            Next
            Insert_CAD_Save_fno_Wall(id, record.type, fnoStr, m1, size)
            id = id + 1
        Next
    End Sub
    Private Sub Delete_CAD_Save_fno()
        Dim sqlStr As String = "delete from CAD_Save_fno_Wall"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sqlStr, True, "删除转化墙保存FNO出错", CommandType.Text)
    End Sub

    Private Sub Insert_CAD_Save_fno_Wall(ByVal id As Integer, ByVal type As String,
                                        ByVal wfno As String, ByVal mfno As String, ByVal size As String)
        Dim sqlstr As String = "insert into CAD_Save_fno_Wall values(?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(type)
        g_db.SqlParameters.Add(wfno)
        g_db.SqlParameters.Add(mfno)
        g_db.SqlParameters.Add(size)
        g_db.ExecSQLPara(sqlstr, True, "插入保存转化墙图层出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Returns the first matching layer name. It returns an empty string if the query fails or
    ''' finds no row.
    ''' </summary>
    Private Function GetlayerNameBYfno(ByVal fno As Integer) As String
        Dim sqlStr As String = "select layername from prj_layer_cad where fno =?"
        Dim myData As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        If g_db.QueryInterfacePara(sqlStr, myData, "查询实际图层信息不成功") = False Then Return ""

        If myData.Tables(0).Rows.Count = 0 Then Return ""
        Return myData.Tables(0).Rows(0)(0)
    End Function
    Private Sub WallForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The table is cleared before wallList is saved, so rows already in the table are not
        ' duplicated.
        Delete_CAD_Save_fno()
        SaveFno()
        ReckonObj.SetComponentMode(ComponentType.None)
        ' Lets code holding this form see that it has been closed.
        Me.Isclose = True
    End Sub
    Public Isclose As Boolean = False
End Class
