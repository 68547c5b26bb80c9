' Imports drawing objects from a second project file (the source) into the open project (the
' destination), moving every copied point by an offset the user picks with two clicks. SetDestObj
' must hand over the destination drawing and database before the form loads. ButtonOpen then opens
' the source file, loads all its layer files and fills the source paper-type, floor and component
' trees. ButtonPoint starts the pick: a click in the source panel (selectPt 1 to 2), then a click
' in the destination panel (2 to 3), which computes the offset and runs EnterProject. The Copy
' routines read rows from the source database, write new rows to the destination database, shift
' each graphic with GetMoveObj and append it to the destination drawing.
Imports System.IO
Imports CadLib
Imports SqlDB
Imports Func
Imports ComponentLib

Partial Public Class FormImpProj
    ''' <summary>
    ''' Panel that held the destination drawing before this form took it; FormClosed binds destCad
    ''' back to it.
    ''' </summary>
    Private pnlMain As Panel
    ''' <summary>
    ''' Pick state shared by ButtonPoint and both click handlers: 0 before any pick, 1 waiting for
    ''' the source reference point, 2 waiting for the destination point, 3 after the import has run.
    ''' Clicks in any other state are ignored, so a new import needs ButtonPoint again.
    ''' </summary>
    Private selectPt As Integer = 0
    ''' <summary>
    ''' Source drawing, created on the first successful OpenProj and reused by later opens; Nothing
    ''' means no source is loaded and ButtonPoint stays disabled.
    ''' </summary>
    Private srcCad As CadLib.CadCore
    Private srcDb As SqlDB.DbClass
    ''' <summary>
    ''' Folder of the source file, including its trailing separator; every source layer file and the
    ''' blank background layer are read by prefixing it.
    ''' </summary>
    Private srcPath As String
    ''' <summary>
    ''' Full name of the last source file chosen; GetProjName refuses to reopen the same name, and a
    ''' failed open clears it so the file can be picked again.
    ''' </summary>
    Private srcFileName As String = ""
    ''' <summary>
    ''' Reference point picked in the source drawing; together with destPt it gives the distance and
    ''' angle that every copied coordinate is shifted by.
    ''' </summary>
    Private srcPt As CadLib.PointDouble

    Private destCad As CadLib.CadCore
    Private destDb As SqlDB.DbClass
    Private destPt As CadLib.PointDouble

    ''' <summary>
    ''' Layer-tree helpers for the source and destination trees; each is rebuilt on every floor
    ''' change so it matches the floor shown.
    ''' </summary>
    Private LayerObj As LayerClass = Nothing
    Private LayerDestObj As LayerClass = Nothing
    Public ClassName As String() = Nothing

    ''' <summary>
    ''' Set by IsSameModle from the destination project row and passed to InductInsCPT when
    ''' destination instances are created.
    ''' </summary>
    Private destMode As Integer = 0 '清单定额模式
    Private Const CumQdId As Integer = 10000 '扣墙用
    Private qdCol As New Collection '扣墙用

    ''' <summary>
    ''' 目标工程panel
    ''' </summary>
    Public Sub SetDestObj(ByRef pnlMain As System.Windows.Forms.Panel,
            ByRef destCad As CadLib.CadCore, ByRef destDb As SqlDB.DbClass)
        ' Empties a collection shared through CPTInduct before a new import session. Call this
        ' before the form is shown, because the Load handler uses destCad and destDb.
        CPTInduct.qdCol.Clear()
        Me.pnlMain = pnlMain
        Me.destCad = destCad
        Me.destDb = destDb
    End Sub

    Private Sub FormImpProj_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Binds the destination drawing to pnlDest while the form is open; FormClosed binds it
        ' back to pnlMain.
        destCad.ReBindPanel(pnlDest)
        AddHandler destCad.ComponentLeftClick, AddressOf DestComponentLeftClick
        ' Order matters: the floor list is filtered by the selected paper type, and the layer tree
        ' is built for the selected floor text.
        LoadDestPrj_Paper_type()
        LoadDestPrj_paper_floor(ComboDestPapertype.SelectedIndex)
        LaodDestLayer()
    End Sub

    Private Sub FormImpProj_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The handler is removed before rebinding, so clicks in the main window no longer reach
        ' this form after it closes.
        RemoveHandler destCad.ComponentLeftClick, AddressOf DestComponentLeftClick
        destCad.ReBindPanel(pnlMain)
        srcCad = Nothing
        If srcDb IsNot Nothing Then srcDb.Dispose()
    End Sub

    Private Sub tabMain_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabMain.SelectedIndexChanged
        ' The pick button is offered only on the source tab, and only once a source drawing
        ' exists, because the first click of the sequence must land in the source panel.
        If tabMain.SelectedIndex = 0 Then
            Me.ButtonPoint.Enabled = False
        ElseIf srcCad Is Nothing Then
            Me.ButtonPoint.Enabled = False
        Else
            Me.ButtonPoint.Enabled = True
        End If
    End Sub

    Private Sub DestComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Only state 2 acts here. State 1 belongs to the source panel, so an early click on the
        ' destination does nothing.
        If Me.selectPt = 1 Or Me.selectPt = 2 Then
            If Me.selectPt = 2 Then
                '选基准点
                destPt.EqualTo(destCad.TraceReal(0))
                destCad.SetTool(ToolInfo.None, Nothing, True)
                destCad.SetCursor(CursorType.Normal)
                destCad.SetTipInfo(TipType.None, "", "")
                Dim offAng As Double = 0
                ' The offset is kept in polar form: a length plus the angle from
                ' GetLineAngle(destPt, srcPt). Every copy routine below shifts points with
                ' GetExtendPt using this same pair, so all copied parts move together.
                Dim offLen As Double = ComponentMath.CalcDistance(Me.srcPt, Me.destPt)
                offAng = ComponentMath.GetLineAngle(Me.destPt, Me.srcPt)
                EnterProject(offLen, offAng)
                ' After the import, only the layers of papers covering the chosen destination
                ' floor are shown, so the newly appended objects are on screen.
                Call LayerVisibleClass.SetAllLayerUnVisible(Me.destDb, destCad)
                Dim ids() As Integer = Nothing
                Call PaperClass.CalPaperIds(Me.destDb, PaperClass.Getlayerfrom(Me.CombodestFloor.Text), ids)
                Call LayerVisibleClass.SetfloorLayerVisible(Me.destDb, destCad, ids)
                ' Parks the state so further destination clicks do nothing until ButtonPoint
                ' restarts the sequence.
                Me.selectPt = 3
                destCad.Repaint(1)
            End If
        End If
    End Sub

    Private Sub SrcComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Me.selectPt = 1 Or Me.selectPt = 2 Then
            If Me.selectPt = 1 Then
                '选参考点
                Me.srcPt.EqualTo(Me.srcCad.TraceReal(0))
                Me.srcCad.SetTool(ToolInfo.None, Nothing, True)
                Me.srcCad.SetCursor(CursorType.Normal)
                Me.srcCad.SetTipInfo(TipType.None, "", "")
                Me.destCad.SetTool(ToolInfo.Point, Nothing, True)
                Me.destCad.SetCursor(CursorType.Point)
                Me.destCad.SetTipInfo(TipType.Point, "请选择目标点", "")
                ' Tab 0 holds the destination drawing. Showing it and focusing its panel lets the
                ' user place the second point straight away.
                Me.tabMain.SelectedIndex = 0
                pnlDest.Focus()
                Me.selectPt = 2
            End If
        End If
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click
        ' GetProjName returns False on cancel, on the same file again, or on a file already open
        ' in the application; the current source is left untouched in those cases.
        If Not GetProjName() Then
            Return
        End If
        If Not OpenProj() Then
            ' A failed open clears srcCad and srcFileName, so the form behaves as if no source
            ' were loaded.
            Me.ButtonPoint.Enabled = False
            srcCad = Nothing
            srcFileName = ""
        Else
            Me.ButtonPoint.Enabled = True
            ' Clicks in the source panel drive the first step of the point pick.
            AddHandler srcCad.ComponentLeftClick, AddressOf SrcComponentLeftClick
            Me.tabMain.SelectedIndex = 1
            srcCad.Repaint(1)
            ' The combos are filled before the trees, because LoadSrcCom reads the paper-type text
            ' and LaodSrcLayer and SetView read the floor text chosen here.
            LoadSrcPrj_Paper_type()
            LoadSrcPrj_paper_floor(Me.ComboPapertype.SelectedIndex)
            LoadSrcCom()
            LaodSrcLayer()
            SetView(srcCad)
        End If
    End Sub

    ''' <summary>
    ''' 设置导入视图
    ''' </summary>
    Private Sub SetView(ByVal CadObj As CadCore)
        ' Centres the view on the bounding box of the start points of the objects in the axes
        ' layer of the type-0 paper for the chosen floor. With start points (0,0), (8000,2000) and
        ' (4000,6000), the box is 0..8000 by 0..6000 and the centre is (4000,3000); the scale
        ' stays 1/32.
        Dim layerfrom As Integer = 0
        Dim zvalue As Integer = 0
        Dim paperId As Integer = 0
        Dim yfno As Integer = 0
        Dim objIds() As Integer = Nothing
        layerfrom = PaperClass.Getlayerfrom(ComboFloor.Text)
        paperId = PaperClass.GetPaperId(0, layerfrom)
        ' GetRealFno combines a paper id and a layer code into the layer number the drawing object
        ' uses.
        yfno = CadObj.GetRealFno(paperId, AxesClass.FNO)
        CadObj.GetAllObjs(yfno, objIds)
        ' With no axes objects, the view falls back to a fixed centre point at the same scale.
        If objIds Is Nothing OrElse objIds.Length = 0 Then
            CadObj.SetCurView(5000000, 5000000, 1 / 32)
            Return
        End If
        Dim StartPoint As PointDouble
        Dim EndPoint As PointDouble
        Dim graph As GraphicsBlock = CadObj.GetObjValue(yfno, objIds(0))
        StartPoint = New PointDouble
        EndPoint = New PointDouble
        graph.GetBegEndPoint(StartPoint, EndPoint)
        ' The box is seeded with the first object's start point. Because min and max start out
        ' equal, the ElseIf updates below are enough: a point cannot be both below the minimum and
        ' above the maximum.
        Dim mbr As New MBRDoubleVar
        mbr.XMin = StartPoint.X
        mbr.XMax = StartPoint.X
        mbr.YMin = StartPoint.Y
        mbr.YMax = StartPoint.Y
        Dim objId As Integer = 0
        For Each objId In objIds
            graph = CadObj.GetObjValue(yfno, objId)
            If graph Is Nothing Then
                Continue For
            End If
            graph.GetBegEndPoint(StartPoint, EndPoint)
            ' Objects whose start or end point is unset are left out of the box; only start points
            ' widen it.
            If ComponentMath.IsPtDblNothing(StartPoint) = True _
                Or ComponentMath.IsPtDblNothing(EndPoint) = True Then
                Continue For
            End If
            If StartPoint.X < mbr.XMin Then
                mbr.XMin = StartPoint.X
            ElseIf StartPoint.X > mbr.XMax Then
                mbr.XMax = StartPoint.X
            End If
            If StartPoint.Y < mbr.YMin Then
                mbr.YMin = StartPoint.Y
            ElseIf StartPoint.Y > mbr.YMax Then
                mbr.YMax = StartPoint.Y
            End If
        Next

        Dim Center As PointDouble
        Center.X = (mbr.XMax + mbr.XMin) / 2
        Center.Y = (mbr.YMax + mbr.YMin) / 2
        CadObj.SetCurView(Center.X, Center.Y, 1 / 32)
    End Sub

    Private Sub ButtonPoint_Click(sender As Object, e As EventArgs) Handles ButtonPoint.Click
        If srcCad Is Nothing Then
            Return
        End If
        ' Pressing the button restarts the sequence from the source point, even if an earlier pick
        ' was half done.
        Me.selectPt = 1
        srcCad.SetTool(ToolInfo.Point, Nothing, True)
        srcCad.SetCursor(CursorType.Point)
        srcCad.SetTipInfo(TipType.Point, "请选择基准确点", "")
    End Sub

    Private Sub LoadSrcPrj_Paper_type()
        Dim dsData As DataSet = Nothing
        Dim sSql As String = "select name from prj_paper_type order by id"
        srcDb.SqlParameters.Clear()
        srcDb.QueryInterfacePara(sSql, dsData, "查询图纸类型出错！")
        ' If the query fails or finds no paper types, the combo is left as it was.
        If dsData Is Nothing OrElse dsData.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ComboPapertype.Items.Clear()
        Dim i As Integer = 0
        For i = 0 To dsData.Tables(0).Rows.Count - 1
            ComboPapertype.Items.Add(dsData.Tables(0).Rows(i)("name"))
        Next
        ' Prjparam.papertype is one-based, with 0 meaning unset: 0 selects index 0 and 3 selects
        ' index 2. Setting SelectedIndex raises ComboPapertype_SelectedIndexChanged, which reloads
        ' the floors and layers.
        If ComboPapertype.Items.Count > 0 Then
            If Prjparam.papertype = 0 Then
                ComboPapertype.SelectedIndex = 0
            Else
                ComboPapertype.SelectedIndex = Prjparam.papertype - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The combo index passed in is used directly as prj_paper.pid, so the order of the paper-type
    ''' list (by id) must line up with those pid values. Each item is written as "from~to" and read
    ''' back by PaperClass.Getlayerfrom and Getlayerto.
    ''' </summary>
    Private Sub LoadSrcPrj_paper_floor(ByVal PaperType As Integer)
        Dim nowlayerfrom As Integer = 0
        Dim dsData As DataSet = Nothing
        Dim sSql As String = "select layerfrom ,layerto  from prj_paper where pid=? order by id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(PaperType)
        srcDb.QueryInterfacePara(sSql, dsData, "查询所在楼层出错！")
        ' On a failed query, the floor text is cleared and the selection logic is skipped through
        ' the NoData label.
        If dsData Is Nothing Then
            Me.ComboFloor.Text = ""
            GoTo NoData
        End If
        nowlayerfrom = 0
        ' The floor to stay near: the current combo text, or the project's paper id setting when
        ' nothing has been chosen yet.
        If ComboFloor.Text = "" Then
            nowlayerfrom = PaperClass.Getlayerfrom(Prjparam.paperid)
        Else
            nowlayerfrom = PaperClass.Getlayerfrom(Me.ComboFloor.Text)
        End If
        Me.ComboFloor.Items.Clear()
        Dim i As Integer = 0
        ' Paper type 2 lists each floor bound with its elevation from GetfloorJGBG, read from
        ' g_Projectdb rather than srcDb. In both branches, the value -100 is shown under the 基础层
        ' label.
        If PaperType = 2 Then
            Dim txtfrom As String = ""
            Dim txtto As String = ""
            For i = 0 To dsData.Tables(0).Rows.Count - 1
                txtfrom = ""
                txtto = ""
                If CInt(dsData.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    txtfrom = "基础层(" & PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    txtfrom = CStr(dsData.Tables(0).Rows(i)("layerfrom")) & "(" & PaperClass.GetfloorJGBG(g_Projectdb, dsData.Tables(0).Rows(i)("layerfrom")) & "m)"
                End If

                If CInt(dsData.Tables(0).Rows(i)("layerto")) = -100 Then
                    txtto = "基础层(" & PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    txtto = CStr(dsData.Tables(0).Rows(i)("layerto")) & "(" & PaperClass.GetfloorJGBG(g_Projectdb, dsData.Tables(0).Rows(i)("layerto")) & "m)"
                End If
                Me.ComboFloor.Items.Add(txtfrom & "~" & txtto)
            Next
        Else

            Dim txtfrom As String = ""
            Dim txtto As String = ""
            For i = 0 To dsData.Tables(0).Rows.Count - 1
                txtfrom = ""
                txtto = ""
                If CInt(dsData.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    txtfrom = "基础层"
                Else
                    txtfrom = dsData.Tables(0).Rows(i)("layerfrom")
                End If

                If CInt(dsData.Tables(0).Rows(i)("layerto")) = -100 Then
                    txtto = "基础层"
                Else
                    txtto = dsData.Tables(0).Rows(i)("layerto")
                End If

                Me.ComboFloor.Items.Add(txtfrom & "~" & txtto)
            Next

        End If

        ' Selects the first range whose upper floor reaches the remembered floor. With remembered
        ' floor 3 and items "1~2" and "3~5", layerto 2 fails and 5 passes, so index 1 is selected
        ' and the user stays near the same floor after changing paper type.
        Dim layerToNow As Integer = 0

        For i = 0 To Me.ComboFloor.Items.Count - 1
            layerToNow = PaperClass.Getlayerto(Me.ComboFloor.Items(i))
            If layerToNow >= nowlayerfrom Then
                ComboFloor.SelectedIndex = i
                Return
            End If
        Next
        ' If no range reaches that floor, the first item is selected, unless the list is empty.
        If ComboFloor.Items.Count = 0 Then
            Return
        End If
        ComboFloor.SelectedIndex = 0
NoData:
    End Sub

    Private Sub LoadSrcCom()
        ' Builds the component tree that EnterProject walks: a root, one node per component type,
        ' and that type's class names as leaves. Only checked leaves are imported.
        If Me.ComboPapertype.Text = "" OrElse Me.ComboPapertype.Text Is Nothing Then
            Return
        End If
        Dim sSql As String = Nothing
        Dim ds As DataSet = Nothing
        ' The paper-type name decides which component types are listed: columns for 柱网平面图, beams
        ' and 板,楼梯 for 结构平面图, and every other type for 建筑平面图.
        Select Case Me.ComboPapertype.Text
            Case "柱网平面图"
                sSql = "select cpttype ,id from pub_cpt_type where cpttype='柱'"
                srcDb.SqlParameters.Clear()
                If srcDb.QueryInterfacePara(sSql, ds, "查询构件划分表不成功！") = False Then
                    Return
                End If
                If ds.Tables(0).Rows.Count = 0 Then
                    Return
                End If
            Case "结构平面图"
                sSql = "select cpttype ,id from pub_cpt_type where cpttype='梁' or cpttype='板,楼梯' "
                srcDb.SqlParameters.Clear()
                If srcDb.QueryInterfacePara(sSql, ds, "查询构件划分表不成功！") = False Then
                    Return
                End If
                If ds.Tables(0).Rows.Count = 0 Then
                    Return
                End If
            Case "建筑平面图"
                sSql = "select cpttype ,id from pub_cpt_type where cpttype<>'柱' and cpttype<>'梁' and cpttype<>'板,楼梯'"
                srcDb.SqlParameters.Clear()
                If srcDb.QueryInterfacePara(sSql, ds, "查询构件划分表不成功！") = False Then
                    Return
                End If
                If ds.Tables(0).Rows.Count = 0 Then
                    Return
                End If
            ' The axes paper gets a fixed tree. EnterProject recognises these two node texts and
            ' copies axes or auxiliary lines instead of components.
            Case "轴网"
                TreeViewCom.Nodes.Clear()
                Dim PNode As TreeNode
                PNode = TreeViewCom.Nodes.Add("所以构件")
                PNode.Nodes.Add("轴网")
                PNode.Nodes.Add("辅助线")
                Return
        End Select
        TreeViewCom.Nodes.Clear()
        Dim RootNode As TreeNode
        RootNode = TreeViewCom.Nodes.Add("所以构件")
        Dim i As Integer = 0
        Dim CompNode As TreeNode
        ' Each type node is filled with its class names from the source database.
        For i = 0 To ds.Tables(0).Rows.Count - 1
            CompNode = RootNode.Nodes.Add(CStr(ds.Tables(0).Rows(i)("cpttype")))
            AddSubNode(CompNode)
        Next
        RootNode.Expand()
    End Sub

    ''' <summary>
    ''' Adds the source classes of the component type named by PNode.Text, plus two extra leaves
    ''' that are not classes: "0墙" under walls and "板洞" under slabs. EnterProject sends those two to
    ''' CopyLQObj and CopyBDObj instead of CopyModle, so their texts must stay in step with it.
    ''' </summary>
    Private Sub AddSubNode(ByRef PNode As TreeNode)
        Dim ds As DataSet = Nothing
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(PNode.Text)
        Dim sSql As String = "select a.typename from pub_cpt_class a,pub_cpt_type b where b.cpttype=? and b.id=a.pid"
        If srcDb.QueryInterfacePara(sSql, ds, "查询图层信息出错！") = False Then
            Return
        End If
        Dim i As Integer = 0
        For i = 0 To ds.Tables(0).Rows.Count - 1
            PNode.Nodes.Add(CStr(ds.Tables(0).Rows(i)("typename")))
        Next
        If PNode.Text = "墙,栏板(杆)" Then
            PNode.Nodes.Add("0墙")
        End If
        If PNode.Text = "板,楼梯" Then
            PNode.Nodes.Add("板洞")
        End If
    End Sub

    Private Sub TreeViewCom_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeViewCom.AfterCheck
        CheckNode(e.Node, e.Node.Checked)
    End Sub
    ''' <summary>
    ''' Pushes a check state down to every descendant. Setting Checked raises AfterCheck for each
    ''' child too, which calls back here, so a deep branch is reached both through the event and
    ''' through the direct recursive call; the final state is the same either way.
    ''' </summary>
    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        If Node.Nodes.Count = 0 Then
            Return
        End If
        Dim i As Integer = 0
        Dim PNode As TreeNode
        For i = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            PNode = Node.Nodes(i)
            If PNode.Nodes.Count > 0 Then
                CheckNode(PNode, PNode.Checked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates a new LayerClass on each call, bound to the source drawing and database, and fills
    ''' TreeLayer for the floor shown in ComboFloor.
    ''' </summary>
    Private Sub LaodSrcLayer()
        LayerObj = New LayerClass()
        LayerObj.CadObj = srcCad
        LayerObj.dbData = srcDb
        LayerObj.LayerLoad(TreeLayer, ComboFloor.Text)
    End Sub

    Private Function GetProjName() As Boolean
        Dim dlgFile As New OpenFileDialog()
        dlgFile.Filter = "算量文件(*.sdf)|*.sdf"
        dlgFile.DefaultExt = "sdf"
        dlgFile.Title = "打开工程"
        If dlgFile.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return False
        End If
        If dlgFile.FileName = srcFileName Then
            Return False
        End If
        srcFileName = dlgFile.FileName
        ' Keeps everything up to and including the last slash or backslash: "C:\work\a.sdf" gives
        ' "C:\work\". With no separator, the index is -1 and the prefix is empty.
        srcPath = dlgFile.FileName.Substring(0, dlgFile.FileName.LastIndexOfAny("\/".ToCharArray()) + 1)
        ' A project already open in the application cannot be imported, so a project is never
        ' merged with itself.
        If FormBegin.FileIsOpen(srcFileName) Then
            MsgBox("同一个工程不能合并")
            srcFileName = ""
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares prj_project.mode in the first row of both databases. The destination value is kept
    ''' in destMode as a side effect, so this must run before any component is copied.
    ''' </summary>
    Private Function IsSameModle() As Boolean
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select mode from prj_project"
        Dim srcmode As Integer = 0
        srcDb.SqlParameters.Clear()
        If srcDb.QueryInterfacePara(sSql, ds, "判断清单定额模式出错！") = False Then
            Return False
        End If
        srcmode = ds.Tables(0).Rows(0)("mode")
        sSql = "select mode from prj_project"
        destDb.SqlParameters.Clear()
        If destDb.QueryInterfacePara(sSql, ds, "判断清单定额模式出错！") = False Then
            Return False
        End If
        destMode = ds.Tables(0).Rows(0)("mode")
        If srcmode = Me.destMode Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function OpenProj() As Boolean
        ' Any earlier source connection is closed and dropped before logging in to the newly
        ' chosen file.
        If srcDb IsNot Nothing Then
            If srcDb.bLogin Then
                srcDb.m_cn.Close()
                srcDb.m_cn.Dispose()
            End If
            srcDb = Nothing
        End If
        srcDb = New SqlDB.DbClass()
        srcDb.DbLogin(srcFileName, "DB_PASSWORD_PLACEHOLDER")
        If IsSameModle() = False Then
            MsgBox("两个工程的清单定额模式不同，不能导入！")
            Return False
        End If
        ' The source drawing object is reused across opens; DelLayer(-1, False) then clears
        ' whatever layers the previous source had loaded.
        If srcCad Is Nothing Then
            srcCad = New CadLib.CadCore()
        End If
        Call srcCad.SetImpGraphyObj(Me, Me.pnlSrc)
        srcCad.SetSysPath(SysPath)
        srcCad.DelLayer(-1, False)
        ' A blank background layer from the source folder is added first; if it cannot be added,
        ' the open fails.
        If srcCad.AddLayer(srcPath & "CadEmpty.DAM", "back", 1, -1) = False Then
            MsgBox("载入图层数据不成功")
            Return False
        End If
        Dim dsData, dsData1 As DataSet
        dsData = Nothing
        dsData1 = Nothing
        Dim ssql As String = "select id from prj_paper order by id"
        srcDb.SqlParameters.Clear()
        If srcDb.QueryInterfacePara(ssql, dsData, "查询图纸信息出错") = False Then
            Return False
        End If

        Dim dlg As New ProgressFormClass()
        dlg.StartProgress("正在打开图纸")
        Dim v As Double = 0
        ' Progress is split evenly by paper count: with 4 papers, the bar advances by 25 per
        ' paper.
        Dim step1 As Double = 100 / dsData.Tables(0).Rows.Count


        Try
            Dim row1 As DataRow
            Dim row2 As DataRow
            For Each row1 In dsData.Tables(0).Rows
                v = dlg.GetCurProgress() + step1
                dlg.SetProgress("正在打开图纸" & CInt(dlg.GetCurProgress()) & "%", v)
                ssql = "select fno from prj_layer_fno order by id"
                If srcDb.QueryInterfacePara(ssql, dsData1, "查询图层信息出错") = False Then
                    dlg.EndProgress()
                    Return False
                End If
                For Each row2 In dsData1.Tables(0).Rows
                    ' A layer id is the paper id times 100000 plus the layer code: paper 3 with
                    ' code 15 opens "300015.DAM" from the source folder. InitLayer uses the same
                    ' scheme for the destination.
                    OpenLayer(srcCad, srcDb, srcPath, CInt(row1("id")) * 100000, row2("fno"))
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            dlg.EndProgress()
            Return False
        End Try
        dlg.EndProgress()
        srcCad.Repaint(1)
        Return True
    End Function

    ''' <summary>
    ''' Loads one layer file and applies its style. A missing file is skipped silently, so papers
    ''' that lack a given layer are fine.
    ''' </summary>
    Private Sub OpenLayer(ByRef theCad As CadLib.CadCore, ByRef theDb As SqlDB.DbClass,
            ByRef thePath As String, ByVal id As Integer, ByVal fno As Integer)
        Dim ls As GLayer
        Dim ds As DataSet
        Dim FID As Integer = id + fno
        If File.Exists(thePath & FID & ".DAM") Then
            If Not theCad.AddLayer(thePath & FID & ".DAM", CStr(FID), FID, -1) Then
                MsgBox("载入图层数据" & fno & "不成功")
                Return
            End If
        Else
            Return
        End If
        ls = New GLayer
        ds = Nothing
        Dim data As DataSet = Nothing
        theDb.SqlParameters.Clear()
        theDb.SqlParameters.Add(fno)
        ' Style is looked up by the layer code fno alone, so every paper's copy of a layer shares
        ' one style row. With no row, the layer stays loaded but gets no layer info.
        If theDb.QueryInterfacePara("select * from prj_layer_style where fno=?", ds, "查询图层信息不成功") = False Then
            Return
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        If CInt(ds.Tables(0).Rows(0)("selected")) = 1 Then
            ls.Selected = True
        Else
            ls.Selected = False
        End If
        ' usestyle 1 means a single pen and brush style for the whole layer; otherwise the layer
        ' gets the ordered pen and brush lists from prj_layer_pen and prj_layer_brush.
        If CInt(ds.Tables(0).Rows(0)("usestyle")) = 1 Then
            ls.UseLayerStyle = True
            ls.GraphyPenWidth = ds.Tables(0).Rows(0)("penwidth")
            ls.GraphyPenColor = ds.Tables(0).Rows(0)("pencolor")
            ls.BrushPattern = ds.Tables(0).Rows(0)("brushpattern")
            ls.BrushForeColor = ds.Tables(0).Rows(0)("brushforecolor")
            ls.BrushBackColor = ds.Tables(0).Rows(0)("brushbackcolor")
            ls.GraphySize = ds.Tables(0).Rows(0)("GraphySize")
            ls.GraphyFontColor = ds.Tables(0).Rows(0)("GraphyFontColor")
        Else
            ls.UseLayerStyle = False
            theDb.SqlParameters.Clear()
            theDb.SqlParameters.Add(fno)
            If theDb.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", data, "查询图层信息不成功") = False Then
                Return
            End If
            For Each row1 As DataRow In data.Tables(0).Rows
                theCad.AddLayerColor(FID, 0, row1("pencolorr"), row1("pencolorg"), row1("pencolorb"), row1("penwidth"))
            Next

            theDb.SqlParameters.Clear()
            theDb.SqlParameters.Add(fno)
            If theDb.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", data, "查询图层信息不成功") = False Then
                Return
            End If
            For Each row1 As DataRow In data.Tables(0).Rows
                theCad.AddLayerBrush(FID, 0, row1("brushpattern"),
                        row1("brushforecolorr"), row1("brushforecolorg"), row1("brushforecolorb"),
                        row1("brushbackcolorr"), row1("brushbackcolorg"), row1("brushbackcolorb"))
            Next
        End If
        If CInt(ds.Tables(0).Rows(0)("labelneed")) = 1 Then
            ls.NeedLabel = True
            ls.LabelColor = ds.Tables(0).Rows(0)("LabelColor")
            ls.LabelFont = ds.Tables(0).Rows(0)("LabelFont")
            ls.LabelSize = ds.Tables(0).Rows(0)("LabelSize")
        Else
            ls.NeedLabel = False
        End If
        ' Every loaded layer starts visible; the floor filter in the combo handlers hides the
        ' others afterwards.
        ls.Visiable = True
        theCad.SetLayerInfo(FID, ls)
    End Sub

    Private Sub TreeLayer_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeLayer.AfterCheck
        LayerObj.TreeLayer_AfterCheck(e.Node)
    End Sub

    Private Sub ComboPapertype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPapertype.SelectedIndexChanged
        ' Floors depend on paper type, so they are rebuilt first. Then only the layers of papers
        ' covering the new floor are shown, and the component tree is rebuilt for the new type.
        ComboFloor.Items.Clear()
        LoadSrcPrj_paper_floor(Me.ComboPapertype.SelectedIndex)

        Call LayerVisibleClass.SetAllLayerUnVisible(srcDb, srcCad)
        Dim ids() As Integer = Nothing
        Call PaperClass.CalPaperIds(srcDb, PaperClass.Getlayerfrom(ComboFloor.Text), ids)
        Call LayerVisibleClass.SetfloorLayerVisible(srcDb, srcCad, ids)
        srcCad.Repaint(1)
        LoadSrcCom()
    End Sub

    Private Sub ComboFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFloor.SelectedIndexChanged
        ' The layer tree is rebuilt for the new floor before layer visibility is reset.
        LaodSrcLayer()
        Call LayerVisibleClass.SetAllLayerUnVisible(srcDb, srcCad)
        Dim ids() As Integer = Nothing
        Call PaperClass.CalPaperIds(srcDb, PaperClass.Getlayerfrom(ComboFloor.Text), ids)
        Call LayerVisibleClass.SetfloorLayerVisible(srcDb, srcCad, ids)
        srcCad.Repaint(1)
        LoadSrcCom()
    End Sub

    ''' <summary>
    ''' Same as the source paper-type loader, but against the destination database and combo.
    ''' </summary>
    Private Sub LoadDestPrj_Paper_type()
        Dim dsData As DataSet = Nothing
        Dim sSql As String = "select name from prj_paper_type order by id"
        destDb.SqlParameters.Clear()
        destDb.QueryInterfacePara(sSql, dsData, "查询图纸类型出错！")
        If dsData Is Nothing OrElse dsData.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ComboDestPapertype.Items.Clear()
        Dim i As Integer = 0
        For i = 0 To dsData.Tables(0).Rows.Count - 1
            ComboDestPapertype.Items.Add(dsData.Tables(0).Rows(i)("name"))
        Next
        If ComboDestPapertype.Items.Count > 0 Then
            If Prjparam.papertype = 0 Then
                ComboDestPapertype.SelectedIndex = 0
            Else
                ComboDestPapertype.SelectedIndex = Prjparam.papertype - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LoadSrcPrj_paper_floor for the destination. Its floor text decides which
    ''' destination papers receive the imported objects.
    ''' </summary>
    Private Sub LoadDestPrj_paper_floor(ByVal PaperType As Integer)
        Dim nowlayerfrom As Integer = 0
        Dim dsData As DataSet = Nothing
        Dim sSql As String = "select layerfrom ,layerto  from prj_paper where pid=? order by id"
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(PaperType)
        destDb.QueryInterfacePara(sSql, dsData, "查询所在楼层出错！")
        If dsData Is Nothing Then
            Me.CombodestFloor.Text = ""
            GoTo NoData
        End If
        nowlayerfrom = 0
        If CombodestFloor.Text = "" Then
            nowlayerfrom = PaperClass.Getlayerfrom(Prjparam.paperid)
        Else
            nowlayerfrom = PaperClass.Getlayerfrom(Me.CombodestFloor.Text)
        End If
        Me.CombodestFloor.Items.Clear()
        Dim i As Integer = 0
        If PaperType = 2 Then
            Dim txtfrom As String = ""
            Dim txtto As String = ""
            For i = 0 To dsData.Tables(0).Rows.Count - 1
                txtfrom = ""
                txtto = ""
                If CInt(dsData.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    txtfrom = "基础层(" & PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    txtfrom = CStr(dsData.Tables(0).Rows(i)("layerfrom")) & "(" & PaperClass.GetfloorJGBG(g_Projectdb, dsData.Tables(0).Rows(i)("layerfrom")) & "m)"
                End If

                If CInt(dsData.Tables(0).Rows(i)("layerto")) = -100 Then
                    txtto = "基础层(" & PaperClass.GetfloorJGBG(g_Projectdb, -100) & "m)"
                Else
                    txtto = CStr(dsData.Tables(0).Rows(i)("layerto")) & "(" & PaperClass.GetfloorJGBG(g_Projectdb, dsData.Tables(0).Rows(i)("layerto")) & "m)"
                End If
                Me.CombodestFloor.Items.Add(txtfrom & "~" & txtto)
            Next
        Else
            Dim txtfrom As String = ""
            Dim txtto As String = ""
            For i = 0 To dsData.Tables(0).Rows.Count - 1
                txtfrom = ""
                txtto = ""
                If CInt(dsData.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    txtfrom = "基础层"
                Else
                    txtfrom = dsData.Tables(0).Rows(i)("layerfrom")
                End If

                If CInt(dsData.Tables(0).Rows(i)("layerto")) = -100 Then
                    txtto = "基础层"
                Else
                    txtto = dsData.Tables(0).Rows(i)("layerto")
                End If

                Me.CombodestFloor.Items.Add(txtfrom & "~" & txtto)
            Next
        End If

        Dim layerToNow As Integer = 0

        For i = 0 To Me.CombodestFloor.Items.Count - 1
            layerToNow = PaperClass.Getlayerto(Me.CombodestFloor.Items(i))
            If layerToNow >= nowlayerfrom Then
                CombodestFloor.SelectedIndex = i
                Return
            End If
        Next
        If CombodestFloor.Items.Count = 0 Then
            Return
        End If
        CombodestFloor.SelectedIndex = 0
NoData:
    End Sub

    ''' <summary>
    ''' Destination counterpart of LaodSrcLayer, bound to destCad and destDb.
    ''' </summary>
    Private Sub LaodDestLayer()
        LayerDestObj = New LayerClass()
        LayerDestObj.CadObj = destCad
        LayerDestObj.dbData = destDb
        LayerDestObj.LayerLoad(TreeDestLayer, CombodestFloor.Text)
    End Sub

    Private Sub TreedestLayer_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeDestLayer.AfterCheck
        LayerDestObj.TreeLayer_AfterCheck(e.Node)
    End Sub

    ''' <summary>
    ''' Unlike the source side, the component tree is not touched here, because it always describes
    ''' the source project.
    ''' </summary>
    Private Sub CombodestPapertype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDestPapertype.SelectedIndexChanged
        CombodestFloor.Items.Clear()
        LoadDestPrj_paper_floor(Me.ComboDestPapertype.SelectedIndex)

        Call LayerVisibleClass.SetAllLayerUnVisible(destDb, destCad)
        Dim ids() As Integer = Nothing
        Call PaperClass.CalPaperIds(destDb, PaperClass.Getlayerfrom(CombodestFloor.Text), ids)
        Call LayerVisibleClass.SetfloorLayerVisible(destDb, destCad, ids)
        destCad.Repaint(1)
    End Sub

    Private Sub CombodestFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CombodestFloor.SelectedIndexChanged
        LaodDestLayer()
        Call LayerVisibleClass.SetAllLayerUnVisible(destDb, destCad)
        Dim ids() As Integer = Nothing
        Call PaperClass.CalPaperIds(destDb, PaperClass.Getlayerfrom(CombodestFloor.Text), ids)
        Call LayerVisibleClass.SetfloorLayerVisible(destDb, destCad, ids)
        destCad.Repaint(1)
    End Sub


#Region "以前老的代码通过pub_id对应关系来导入工程数据"

    ''' <summary>
    ''' 由于原先pub_cpt_item_property表中没有ID值，如果两个工程经历了不同研发过程，
    ''' id值和reid的值将不一样，导致无法直接导入数据，所以需要做一个更新工作
    ''' </summary>
    Private Function Updatepub_cpt_item_proper() As Boolean
        ' Copies each source value onto the destination row with the same pid, id and name. Source
        ' rows with no match in the destination change nothing, since only updates are run.
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select pid ,id, name,value,reid from pub_cpt_item_property  order by id"
        srcDb.SqlParameters.Clear()
        srcDb.QueryInterfacePara(sSql, ds, "")
        Dim i As Integer = 0
        For i = 0 To ds.Tables(0).Rows.Count - 1
            sSql = "update pub_cpt_item_property set value=? where pid=? and id=? and name=?"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("value"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("pid"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("name"))
            destDb.ExecSQLPara(sSql, True, "", CommandType.Text)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Runs the import for every checked node once the offset is known. Axes need CopyAxes before
    ''' CopyAxesObj, because the second call maps old axis ids to new ones through the two arrays.
    ''' Any exception stops the import and skips the success message; objects already appended stay.
    ''' </summary>
    Private Sub EnterProject(ByVal Offlen As Double, ByVal Angle As Double)
        Dim mData As New MarqueeProgressClass()
        mData.StartProgress("正在导入工程")
        Try
            ' The source paper is the one of the selected paper type whose floor range holds the
            ' lower bound of the selected floor.
            Dim srcPaperId As Integer = GetSrcPaperId(ComboPapertype.SelectedIndex, PaperClass.Getlayerfrom(ComboFloor.Text))
            Dim destPid As Integer = 0
            Dim RootNode As TreeNode
            RootNode = TreeViewCom.Nodes(0)
            Dim i As Integer = 0
            Dim pNode As TreeNode
            ' Only the root's direct children are type nodes. A type node's own check matters only
            ' for 轴网 and 辅助线; for every other type, copying is driven by its checked leaves.
            For i = 0 To RootNode.Nodes.Count - 1
                pNode = RootNode.Nodes(i)
                If pNode.Text = "轴网" Then
                    If pNode.Checked Then
                        destPid = PaperClass.GetPaperId(0, PaperClass.Getlayerfrom(Me.CombodestFloor.Text))
                        Dim oldtypes() As Integer = Nothing
                        Dim newtypes() As Integer = Nothing
                        Call CopyAxes(srcPaperId, destPid, oldtypes, newtypes)
                        Call CopyAxesObj(srcPaperId, destPid, Offlen, Angle, oldtypes, newtypes)
                    Else
                        Continue For
                    End If
                ElseIf pNode.Text = "辅助线" Then
                    If pNode.Checked Then
                        Call CopyFZXObj(srcPaperId, Offlen, Angle)
                    Else
                        Continue For
                    End If
                End If
                Dim j As Integer = 0
                Dim CNode As TreeNode
                For j = 0 To pNode.Nodes.Count - 1
                    CNode = pNode.Nodes(j)
                    If CNode.Checked Then
                        If CNode.Text = "0墙" Then
                            Call CopyLQObj(srcPaperId, Offlen, Angle)
                        ElseIf CNode.Text = "板洞" Then
                            Call CopyBDObj(srcPaperId, Offlen, Angle)
                        Else
                            Call CopyModle(CNode.Text, srcPaperId, Offlen, Angle)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            mData.EndProgress()
            Return
        End Try
        mData.EndProgress()
        MsgBox("导入成功!")
    End Sub

    ''' <summary>
    ''' 得到所在图纸的图纸id
    ''' </summary>
    Private Function GetSrcPaperId(ByVal papertype As Integer, ByVal floornum As Integer) As Integer
        ' Returns the first paper of the given type whose range contains the floor; for example,
        ' floor 4 matches a paper with layerfrom 3 and layerto 5. A result of 0 means no such
        ' paper or a failed query.
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select id from prj_paper where pid=? and layerfrom<=? and layerto>=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(papertype)
        srcDb.SqlParameters.Add(floornum)
        srcDb.SqlParameters.Add(floornum)
        If srcDb.QueryInterfacePara(sSql, ds, "得柱图纸id出错！") = False Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return ds.Tables(0).Rows(0)("id")
    End Function

    ''' <summary>
    ''' 复制轴网到指定图层
    ''' </summary>
    ''' <param name="yPaperId"> 原轴网所在图纸</param>
    ''' <param name="mPaperId">目标轴网所在的图纸id</param>
    Private Sub CopyAxes(ByVal yPaperId As Integer, ByVal mPaperId As Integer,
            ByRef oldtypes() As Integer, ByRef newtypes() As Integer)
        ' Copies the axis definitions of one paper into the destination under new ids. oldtypes(i)
        ' and newtypes(i) pair each source id with its new id, for example 7 with 12; with no
        ' axes, both arrays stay Nothing.
        Dim ds As DataSet = Nothing
        Dim sSql As String = ""
        sSql = "select * from prj_axes where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(yPaperId)
        If srcDb.QueryInterfacePara(sSql, ds, "查询轴网出错！") = False Then
            Return
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ReDim oldtypes(ds.Tables(0).Rows.Count - 1)
        ReDim newtypes(ds.Tables(0).Rows.Count - 1)

        Dim i As Integer = 0
        Dim newid As Integer = 0
        Dim j As Integer = 0
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' A fresh id is taken for each row. The positional insert relies on the column order
            ' of prj_axes matching the twelve parameters.
            newid = DBOperationClass.GetTableNextID("prj_axes")
            oldtypes(i) = ds.Tables(0).Rows(i)("id")
            newtypes(i) = newid
            sSql = "insert into prj_axes values (?,?,?,?,?,?,?,?,?,?,?,?)"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(newid)
            destDb.SqlParameters.Add(mPaperId)
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("axestype"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("axeslabel"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("axesorder"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("angle"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("eddy"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("radius"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("axessnap"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("Pointtype"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("Pointx"))
            destDb.SqlParameters.Add(ds.Tables(0).Rows(i)("Pointy"))
            destDb.ExecSQLPara(sSql, True, "", CommandType.Text)
            Dim ds1 As DataSet = Nothing
            sSql = "select * from prj_axes_line where pid=?"
            srcDb.SqlParameters.Clear()
            srcDb.SqlParameters.Add(oldtypes(i))
            If srcDb.QueryInterfacePara(sSql, ds1, "") = False Then
                Continue For
            End If
            If ds1.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            ' Axis lines keep their own id but are attached to the new axis id.
            For j = 0 To ds1.Tables(0).Rows.Count - 1
                sSql = "insert into prj_axes_line values (?,?,?,?,?,?,?)"
                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(newtypes(i))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("id"))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("type"))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("startlabel"))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("endlabel"))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("distance"))
                destDb.SqlParameters.Add(ds1.Tables(0).Rows(j)("crosscount"))
                destDb.ExecSQLPara(sSql, True, "", CommandType.Text)
            Next
        Next
    End Sub

    ''' <summary>
    '''  得到原图纸中指定类型构件的ins_cpt_item的id
    ''' </summary>
    ''' <param name="yPaperId">原图纸id</param>
    ''' <param name="className">复制的类型名称</param>
    ''' <param name="fids">原构件的ins_cpt_item的id</param>
    Private Sub GetSrcIns_cpt_itemIds(ByVal yPaperId As Integer, ByVal className As String, ByRef fids() As Integer)
        ' Returns the ids of source instances on the paper whose class typename matches, or
        ' Nothing when there are none. CopyModle then looks up the drawing objects whose field 2
        ' holds these ids.
        fids = Nothing
        Dim ds As DataSet = Nothing
        Dim sSql As String = ""
        sSql = "select a.id  from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pid=? and a.pub_id=b.id and b.pid=c.id and c.typename=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(yPaperId)
        srcDb.SqlParameters.Add(className)
        If srcDb.QueryInterfacePara(sSql, ds, "复制楼层构件出错！") = False Then
            ds.Dispose()
            ds = Nothing
            Return
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return
        End If
        ReDim fids(ds.Tables(0).Rows.Count - 1)
        Dim i As Integer = 0
        For i = 0 To fids.Length - 1
            fids(i) = ds.Tables(0).Rows(i)("id")
        Next
    End Sub

    ''' <summary>
    ''' Copies every drawing object of one component class. For each source instance, InductInsCPT
    ''' gives the destination type. Each object then gets a new fid, a copied layout-parameter chain
    ''' from EditLayParam as its status, and its parts from every layer of the class, shifted by the
    ''' offset. Rooms and roofs also carry linked objects.
    ''' </summary>
    Private Sub CopyModle(ByVal ComType As String, ByVal yPaperId As Integer, ByVal Offlen As Double, ByVal Angle As Double)
        Dim pubid() As Integer = Nothing
        Dim destPid As Integer = 0, klasstype As Integer = PaperClass.GetPaperType(ComType)
        ' The destination paper is the one of this class's paper type that holds the lower bound
        ' of the chosen destination floor.
        destPid = PaperClass.GetPaperId(klasstype, PaperClass.Getlayerfrom(CombodestFloor.Text))

        GetSrcIns_cpt_itemIds(yPaperId, ComType, pubid)
        If pubid Is Nothing Then
            Return
        End If
        Dim layername As String = DBOperationClass.GetLayerNameByClassName(ComType)
        ' Makes sure the destination layers of this class exist on that paper before anything is
        ' appended.
        InitLayer(layername, destPid)
        Dim layerObj() As Integer = Nothing
        If LayerObjectClass.GetfnoByClassName(ComType, layerObj) = False Then
            Return
        End If
        If layerObj.Length = 0 Then
            Return
        End If
        Dim yfno As Integer = 0, mfno As Integer = 0
        ' layerObj(0) is the class's main layer. Objects are enumerated there, and the same object
        ' id fetches the matching parts on the other layers.
        yfno = srcCad.GetRealFno(yPaperId, layerObj(0))
        mfno = destCad.GetRealFno(destPid, layerObj(0))

        Dim theindu As New CPTInduct
        theindu.destDb = destDb
        theindu.srcDb = srcDb

        ' Wall-class imports also bring the objects selected by CopyWallColse.
        If layername = "墙,栏板(杆)" Then
            Call CopyWallColse(ComType, yfno, mfno, yPaperId, destPid, Offlen, Angle)
        End If

        If ComType = "房间" Then
            Dim j As Integer = 0
            For j = 0 To pubid.Length - 1
                Dim fids() As Integer = Nothing
                srcCad.GetFidsByField(yfno, fids, 2, pubid(j))
                If fids Is Nothing OrElse fids.Length = 0 Then
                    Continue For
                End If
                Dim type As Integer = theindu.InductInsCPT(pubid(j), destPid, destMode)
                Dim InRec As New GraphyRec
                InRec.caption = DBOperationClass.GetNameByType(type)
                InRec.type = type
                Dim m As Integer = 0
                For m = 0 To fids.Length - 1
                    Dim objId As Integer = fids(m)
                    Dim fid As Integer = ProjFid.NextVal
                    Dim lqType As Integer = EditLayParam(yfno, objId, Offlen, Angle)
                    InRec.fid = fid
                    InRec.status = lqType
                    Dim i As Integer = 0
                    Dim thayfno As Integer = 0
                    Dim thamfno As Integer = 0
                    Dim graphy As CadLib.GraphicsBlock = Nothing
                    For i = 0 To layerObj.Length - 1
                        thayfno = srcCad.GetRealFno(yPaperId, layerObj(i))
                        thamfno = destCad.GetRealFno(destPid, layerObj(i))
                        graphy = srcCad.GetObjValue(thayfno, objId)
                        If graphy IsNot Nothing Then
                            Call Me.GetMoveObj(graphy, Offlen, Angle, graphy)
                            Call destCad.AppendObject(thamfno, graphy, InRec)
                        End If
                    Next
                    ' After the room's own parts, the components placed inside the room are copied
                    ' and linked to the new room fid.
                    Call CopyRoom(yfno, objId, mfno, fid, Offlen, Angle)
                Next
            Next
        ElseIf ComType = "屋面" Then
            Dim penCode As Integer = DBOperationClass.GetLayPenCode("屋面")
            Dim j As Integer = 0
            For j = 0 To pubid.Length - 1
                Dim fids() As Integer = Nothing
                srcCad.GetFidsByField(yfno, fids, 2, pubid(j))
                If fids Is Nothing OrElse fids.Length = 0 Then
                    Continue For
                End If
                Dim type As Integer = theindu.InductInsCPT(pubid(j), destPid, destMode)
                Dim InRec As New GraphyRec
                InRec.caption = DBOperationClass.GetNameByType(type)
                InRec.type = type
                Dim m As Integer = 0
                For m = 0 To fids.Length - 1
                    Dim objId As Integer = fids(m)
                    Dim fid As Integer = ProjFid.NextVal
                    Dim lqType As Integer = EditLayParam(yfno, objId, Offlen, Angle)
                    InRec.fid = fid
                    InRec.status = lqType
                    Dim i As Integer = 0
                    Dim thayfno As Integer = 0
                    Dim thamfno As Integer = 0
                    Dim graphy As CadLib.GraphicsBlock = Nothing
                    For i = 0 To layerObj.Length - 1
                        thayfno = srcCad.GetRealFno(yPaperId, layerObj(i))
                        thamfno = destCad.GetRealFno(destPid, layerObj(i))
                        graphy = srcCad.GetObjValue(thayfno, objId)
                        If graphy IsNot Nothing Then
                            ' Parts drawn with the roof pen code plus 2 or plus 3 are left out of
                            ' this copy; the objects linked to the roof are copied by CreateWMQJ
                            ' below.
                            If graphy.PenCode = penCode + 2 _
                                Or graphy.PenCode = penCode + 3 Then
                                Continue For
                            End If
                            Call Me.GetMoveObj(graphy, Offlen, Angle, graphy)
                            Call destCad.AppendObject(thamfno, graphy, InRec)
                        End If
                    Next
                    ' InRec.fid is the new roof fid. CreateWMQJ stores it as the status of the
                    ' linked copies, so they point at the new roof.
                    Call CreateWMQJ(yfno, objId, mfno, InRec.fid, type, Offlen, Angle)
                Next
            Next
        Else
            Dim j As Integer = 0
            For j = 0 To pubid.Length - 1
                Dim fids() As Integer = Nothing
                srcCad.GetFidsByField(yfno, fids, 2, pubid(j))
                If fids Is Nothing OrElse fids.Length = 0 Then
                    Continue For
                End If
                Dim type As Integer = theindu.InductInsCPT(pubid(j), destPid, destMode)
                Dim InRec As New GraphyRec
                Dim name As String = DBOperationClass.GetNameByType(type)
                Dim descript As String = DBOperationClass.GetdescriptByType(type)
                InRec.type = type
                Dim m As Integer = 0
                For m = 0 To fids.Length - 1
                    Dim objId As Integer = fids(m)
                    Dim fid As Integer = ProjFid.NextVal
                    Dim lqType As Integer = EditLayParam(yfno, objId, Offlen, Angle)
                    InRec.fid = fid
                    InRec.status = lqType
                    Dim i As Integer = 0
                    Dim thayfno As Integer = 0
                    Dim thamfno As Integer = 0
                    Dim graphy As CadLib.GraphicsBlock = Nothing
                    For i = 0 To layerObj.Length - 1
                        thayfno = srcCad.GetRealFno(yPaperId, layerObj(i))
                        thamfno = destCad.GetRealFno(destPid, layerObj(i))
                        graphy = srcCad.GetObjValue(thayfno, objId)
                        If graphy IsNot Nothing Then
                            ' On the two layers named by DrawJCLClass.JCLMSCNO and
                            ' GirderClass.MSCNO the caption is the type description; on all other
                            ' layers it is the type name.
                            If LayerObjectClass.GetFNO(thayfno) = DrawJCLClass.JCLMSCNO _
                                Or LayerObjectClass.GetFNO(thayfno) = GirderClass.MSCNO Then
                                InRec.caption = descript
                            Else
                                InRec.caption = name
                            End If
                            Call Me.GetMoveObj(graphy, Offlen, Angle, graphy)
                            Call destCad.AppendObject(thamfno, graphy, InRec)
                        End If
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the objects linked to one roof: those on the same layer, inside the roof's bounding
    ''' box, whose record status equals the source roof id. Each gets a new fid, and its status is
    ''' set to the new roof fid passed in. Its part on layer yfno+2 follows onto mfno+2 with the
    ''' same record.
    ''' </summary>
    Private Sub CreateWMQJ(ByVal yfno As Integer, ByVal yfid As Integer, ByVal mfno As Integer, ByVal status As Integer, ByVal type As Integer,
            ByVal Offlen As Double, ByVal Angle As Double)
        Dim yGraphy As CadLib.GraphicsBlock = srcCad.GetObjValue(yfno, yfid)
        If yGraphy Is Nothing Then
            Return
        End If
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(yGraphy, mbr)

        Dim fids() As Integer = Nothing
        LayerObjectClass.GetObjfidsBymbr(srcCad, mbr, yfno, fids)
        If fids Is Nothing Then
            Return
        End If
        Dim rec1 As New GraphyRec
        Dim i As Integer = 0
        Dim graphy1 As CadLib.GraphicsBlock = Nothing
        Dim graphy As CadLib.GraphicsBlock = Nothing
        For i = 0 To fids.Length - 1
            graphy = srcCad.GetObjValue(yfno, fids(i), rec1)
            If rec1.status = yfid Then
                Dim rec2 As New GraphyRec
                rec2.type = type
                rec2.status = status
                rec2.fid = ProjFid.NextVal
                rec2.caption = rec1.caption
                graphy1 = Nothing
                ' graphy1 is reset first, so a missing source block leaves it Nothing and that
                ' object is skipped.
                Call GetMoveObj(graphy, Offlen, Angle, graphy1)
                If graphy1 Is Nothing Then
                    Continue For
                End If
                Call destCad.AppendObject(mfno, graphy1, rec2)

                graphy = srcCad.GetObjValue(yfno + 2, fids(i), rec1)
                If graphy Is Nothing Then
                    Continue For
                End If
                rec2.caption = rec1.caption
                Call GetMoveObj(graphy, Offlen, Angle, graphy1)
                If graphy1 Is Nothing Then
                    Continue For
                End If
                Call destCad.AppendObject(mfno + 2, graphy1, rec2)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a shifted copy of a block, with each point moved by GetExtendPt using the given
    ''' angle and distance. Polylines move every vertex; arcs and ellipses are rebuilt from the
    ''' centre and radius read from their bounding box; unions keep only their polyline and arc
    ''' members; text is moved in place on the object passed in. For any other type, MoveObj keeps
    ''' what the caller passed, or becomes obj when that was Nothing.
    ''' </summary>
    Private Sub GetMoveObj(ByVal obj As CadLib.GraphicsBlock, ByVal Movedist As Double, ByVal MoveAngle As Double,
                            ByRef MoveObj As CadLib.GraphicsBlock)
        If obj Is Nothing Then
            Return
        End If
        Dim i As Integer = 0
        If TypeOf obj Is PolyLineBlock Then
            Dim ps(CType(obj, PolyLineBlock).ps.Length - 1) As PointDouble
            For i = 0 To ps.Length - 1
                ps(i) = ComponentMath.GetExtendPt(CType(obj, PolyLineBlock).ps(i), MoveAngle, Movedist)
            Next
            MoveObj = LayerObjectClass.ConstructGraphy(ps)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim OrgPt As PointDouble
            Dim radius As Double
            OrgPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Arc angles are rebuilt as 360 minus the opposite end: a start of 30 and an end of 90
            ' are passed to ConstructGraphy as 270 and 330.
            Dim Ang1 As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim Ang2 As Double = 360 - CType(obj, ArcBlock).StartAng
            OrgPt = ComponentMath.GetExtendPt(OrgPt, MoveAngle, Movedist)
            MoveObj = LayerObjectClass.ConstructGraphy(OrgPt, radius, Ang1, Ang2)

        ElseIf TypeOf obj Is EllipseBlock Then
            Dim OrgPt As PointDouble
            Dim radius As Double
            OrgPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            OrgPt = ComponentMath.GetExtendPt(OrgPt, MoveAngle, Movedist)
            MoveObj = LayerObjectClass.ConstructGraphy(OrgPt, radius)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim bl As CadLib.GraphicsBlock = Nothing
            Dim uni As New UnionBlock
            ' The union's data collection is indexed from 1.
            For i = 1 To CType(obj, UnionBlock).data.Count
                bl = CType(obj, UnionBlock).data(i)
                If TypeOf bl Is CadLib.PolyLineBlock Then
                    Dim ps(CType(bl, PolyLineBlock).ps.Length - 1) As PointDouble
                    Dim j As Integer = 0
                    For j = 0 To ps.Length - 1
                        ps(j) = ComponentMath.GetExtendPt(CType(bl, PolyLineBlock).ps(j), MoveAngle, Movedist)
                    Next
                    bl = LayerObjectClass.ConstructGraphy(ps)
                    uni.data.Add(bl)
                ElseIf TypeOf bl Is CadLib.ArcBlock Then
                    Dim OrgPt As PointDouble
                    Dim radius As Double
                    OrgPt = ComponentMath.GetOriginPtByMbr(bl.DblMbr)
                    radius = ComponentMath.GetRadiusByMbr(bl.DblMbr)
                    Dim Ang1 As Double = 360 - CType(bl, ArcBlock).EndAng
                    Dim Ang2 As Double = 360 - CType(bl, ArcBlock).StartAng
                    OrgPt = ComponentMath.GetExtendPt(OrgPt, MoveAngle, Movedist)
                    bl = LayerObjectClass.ConstructGraphy(OrgPt, radius, Ang1, Ang2)
                    uni.data.Add(bl)
                End If
            Next
            MoveObj = uni
        ElseIf TypeOf obj Is TextObjectBlock Then
            Dim pt As PointDouble
            pt.X = CType(obj, TextObjectBlock).X
            pt.Y = CType(obj, TextObjectBlock).Y
            pt = ComponentMath.GetExtendPt(pt, MoveAngle, Movedist)
            CType(obj, TextObjectBlock).X = pt.X
            CType(obj, TextObjectBlock).Y = pt.Y
            MoveObj = obj
        End If
        If MoveObj Is Nothing Then
            MoveObj = obj
        Else
            ' The result takes the source's pen and pattern codes. When the text branch returned
            ' obj itself, this just reassigns its own values.
            MoveObj.PenCode = obj.PenCode
            MoveObj.PatternCode = obj.PatternCode
        End If
    End Sub

    ''' <summary>
    ''' Copies the drawing objects of each copied axis group. Source objects carry minus the old
    ''' axis id as their type, and copies carry minus the new one, so with ids 7 and 12, objects of
    ''' type -7 come across as type -12. Each axis has three groups: the main axes layer with six
    ''' companion layers, the OFNO layer, and the FNO5 layer, the last two each with an OFFNO
    ''' companion.
    ''' </summary>
    Private Sub CopyAxesObj(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal OffLen As Double, ByVal Angle As Double, ByVal oldtypes() As Integer, ByVal newtypes() As Integer)
        ' The axes layer is initialised even when there are no axes to copy.
        Call InitLayer("轴网", mPaperId)
        Dim yfno As Integer = 0, mfno As Integer = 0
        If oldtypes Is Nothing Then
            Return
        End If
        Dim newid As Integer = 0
        Dim i As Integer = 0
        For i = 0 To oldtypes.Length - 1
            newid = newtypes(i)
            Dim InRec As New GraphyRec
            InRec.type = -newid
            Dim fids() As Integer = Nothing
            yfno = srcCad.GetRealFno(yPaperId, AxesClass.FNO)
            mfno = destCad.GetRealFno(mPaperId, AxesClass.FNO)
            LayerObjectClass.GetFidsByType(yfno, srcCad, -oldtypes(i), fids)
            If fids IsNot Nothing AndAlso fids.Length > 0 Then
                Dim j As Integer = 0
                Dim objId As Integer = 0
                Dim fid As Integer = 0
                For j = 0 To fids.Length - 1
                    objId = fids(j)
                    fid = ProjFid.NextVal
                    InRec.fid = fid
                    Dim InRec1 As New GraphyRec
                    srcCad.GetRecByfid(yfno, objId, InRec1)
                    InRec.caption = InRec1.caption
                    ' Companion parts of an axis object share its object id on the other axes
                    ' layers, so the same objId fetches each one, and one new fid covers them all.
                    Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FFNO1), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FFNO1), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FNO1), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FNO1), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FNO2), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FNO2), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FNO), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FNO), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FFNO2), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FFNO2), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FNO3), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FNO3), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.FNO4), objId)
                    If graphy IsNot Nothing Then
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.FNO4), graphy, InRec)
                    End If
                Next
            End If


            fids = Nothing
            yfno = srcCad.GetRealFno(yPaperId, AxesClass.OFNO)
            mfno = destCad.GetRealFno(mPaperId, AxesClass.OFNO)
            LayerObjectClass.GetFidsByType(yfno, srcCad, -oldtypes(i), fids)
            If fids IsNot Nothing AndAlso fids.Length > 0 Then
                Dim j As Integer = 0
                Dim objId As Integer = 0
                Dim fid As Integer = 0
                For j = 0 To fids.Length - 1
                    objId = fids(j)
                    fid = ProjFid.NextVal
                    InRec.fid = fid
                    Dim InRec1 As New GraphyRec
                    Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.OFFNO), objId, InRec1)
                    If graphy IsNot Nothing Then
                        InRec.caption = InRec1.caption
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.OFFNO), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(yfno, objId, InRec1)
                    If graphy IsNot Nothing Then
                        InRec.caption = InRec1.caption
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(mfno, graphy, InRec)
                    End If
                Next
            End If

            fids = Nothing
            yfno = srcCad.GetRealFno(yPaperId, AxesClass.FNO5)
            mfno = destCad.GetRealFno(mPaperId, AxesClass.FNO5)
            LayerObjectClass.GetFidsByType(yfno, srcCad, -oldtypes(i), fids)
            If fids IsNot Nothing AndAlso fids.Length > 0 Then
                Dim j As Integer = 0
                Dim objId As Integer = 0
                Dim fid As Integer = 0
                For j = 0 To fids.Length - 1
                    objId = fids(j)
                    fid = ProjFid.NextVal
                    InRec.fid = fid
                    Dim InRec1 As New GraphyRec
                    Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(srcCad.GetRealFno(yPaperId, AxesClass.OFFNO), objId, InRec1)
                    If graphy IsNot Nothing Then
                        InRec.caption = InRec1.caption
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(destCad.GetRealFno(mPaperId, AxesClass.OFFNO), graphy, InRec)
                    End If
                    graphy = srcCad.GetObjValue(yfno, objId, InRec1)
                    If graphy IsNot Nothing Then
                        InRec.caption = InRec1.caption
                        Call GetMoveObj(graphy, OffLen, Angle, graphy)
                        Call destCad.AppendObject(mfno, graphy, InRec)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the components that belong to one room. Each gets a new fid and layout chain, and its
    ''' caption is set to the new room fid, which is how GetRoomCptFid recognises membership by
    ''' caption.
    ''' </summary>
    Private Sub CopyRoom(ByVal yfno As Integer, ByVal yfid As Integer, ByVal mfno As Integer, ByVal mfid As Integer,
            ByVal offlen As Double, ByVal Angle As Double)
        Dim ids() As Integer = Nothing
        GetRoomCptFid(yfno, yfid, ids)
        If ids Is Nothing Then
            Return
        End If
        Dim i As Integer = 0
        Dim objid As Integer = 0
        For i = 0 To ids.Length - 1
            objid = ids(i)
            Dim InRec As New GraphyRec
            Call srcCad.GetRecByfid(yfno, objid, InRec)
            Dim fid As Integer = ProjFid.NextVal
            Dim Type As Integer = EditLayParam(yfno, objid, offlen, Angle)
            InRec.fid = fid
            InRec.status = Type
            InRec.caption = mfid

            Dim ds As DataSet = Nothing
            Dim sSql As String = " select name,descript from pub_cpt_item where id=?"
            srcDb.SqlParameters.Clear()
            ' Component records store a pub_cpt_item id as a negative type, and the destination
            ' item is found by the source item's name and description. For example, source type
            ' -45 is looked up as id 45; if that matches destination id 60, the copy gets type
            ' -60. Components with no match are skipped.
            srcDb.SqlParameters.Add(-InRec.type)
            If srcDb.QueryInterfacePara(sSql, ds, "") = False Then
                Continue For
            End If

            Dim ds1 As DataSet = Nothing
            sSql = " select id from pub_cpt_item where name=? and descript=?"
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(0)("name")))
            destDb.SqlParameters.Add(CStr(ds.Tables(0).Rows(0)("descript")))
            If destDb.QueryInterfacePara(sSql, ds1, "") = False Then
                Continue For
            End If
            If ds1.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            InRec.type = -CInt(ds1.Tables(0).Rows(0)("id"))
            Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(yfno, objid)
            If Not graphy Is Nothing Then
                Call GetMoveObj(graphy, offlen, Angle, graphy)
                Call destCad.AppendObject(mfno, graphy, InRec)
            End If
            ' The part on the next layer shares the object id and the record.
            graphy = srcCad.GetObjValue(yfno + 1, objid)
            If Not graphy Is Nothing Then
                Call GetMoveObj(graphy, offlen, Angle, graphy)
                Call destCad.AppendObject(mfno + 1, graphy, InRec)
            End If
        Next

    End Sub

    ''' <summary>
    ''' 复制外墙混凝土柱构件
    ''' </summary>
    Private Sub CopyWallColse(ByVal classname As String, ByVal yfno As Integer, ByVal mfno As Integer,
            ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal offLen As Double, ByVal Angle As Double)
        ' Copies the objects on layer yfno+1 whose field 2 is -1, taking their parts from the
        ' layer codes listed in yy, and only the parts drawn with the class's pen code. Records
        ' get type -1 and an empty caption.
        Dim penCode As Integer = DBOperationClass.GetLayPenCode(classname)
        Dim yy(0) As Integer
        yy(0) = 202
        Dim ids() As Integer = Nothing
        srcCad.GetFidsByField(yfno + 1, ids, 2, -1)
        If ids Is Nothing OrElse ids.Length = 0 Then Return
        Dim CBoardStatus As Integer = -1
        srcCad.GetFidsByField(yfno + 1, ids, 2, -1)
        If ids Is Nothing OrElse ids.Length = 0 Then
            Return
        End If
        Dim rec As New GraphyRec
        rec.caption = ""
        rec.type = -1
        Dim i As Integer = 0
        For i = 0 To ids.Length - 1
            Dim fno As Integer = 0, fid As Integer = 0
            Dim j As Integer = 0
            Dim graphy As CadLib.GraphicsBlock = Nothing
            fid = ids(i)
            fno = ProjFid.NextVal()
            CBoardStatus = EditLayParam(yfno + 1, fid, offLen, Angle)
            rec.fid = fno
            rec.status = CBoardStatus
            For j = 0 To yy.Length - 1
                Dim destfno As Integer = srcCad.GetRealFno(yPaperId, yy(j))
                Dim desmfno As Integer = destCad.GetRealFno(mPaperId, yy(j))
                graphy = srcCad.GetObjValue(destfno, fid)
                If graphy IsNot Nothing AndAlso graphy.PenCode <> penCode Then
                    Continue For
                End If
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(desmfno, graphy, rec)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 通过pub_id的id号得到名字
    ''' </summary>
    Private Function GetClassNameByPubid(ByVal pub_id As Integer) As String
        ' Looks up the class name from a pub_cpt_item id; used when a record's type is negative.
        ' Returns an empty string when nothing matches.
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b where b.id=? and b.pid= a.id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pub_id)
        If srcDb.QueryInterfacePara(sSql, ds, "查询构件类型出错！") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return ""
        End If
        Dim ClassName As String = ds.Tables(0).Rows(0)(0)
        ds.Dispose()
        ds = Nothing
        Return ClassName
    End Function

    '通过实体id得到构件类型名
    Private Function GetClassName(ByVal ins_id As Integer) As String
        ' Looks up the class name from an instance id; used when a record's type is positive.
        ' Returns an empty string when nothing matches.
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select a.typename from pub_cpt_class a ,pub_cpt_item b ,ins_cpt_item c where " & _
                " c.id=? and  b.id=c.pub_id and b.pid= a.id"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(ins_id)
        If srcDb.QueryInterfacePara(sSql, ds, "查询构件类型出错！") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return ""
        End If
        Dim ClassName As String = ds.Tables(0).Rows(0)(0)
        Return ClassName
    End Function

    '房间上的引用构件
    Private Sub GetRoomCptFid(ByVal ryFno As Integer, ByVal ryFid As Integer, ByRef temfids() As Integer)
        ' Finds the components that belong to a room: objects on the room's layer, inside its
        ' bounding box, with a negative type, whose reference point is visible in the room
        ' according to LayerObjectClass.IsVisible or whose caption is the room id. Returns Nothing
        ' if the object is missing or its class is not 房间.
        temfids = Nothing
        Dim fids() As Integer = Nothing
        Dim Rec As New GraphyRec
        Dim PObj As CadLib.GraphicsBlock = srcCad.GetObjValue(ryFno, ryFid, Rec)
        If PObj Is Nothing Then
            Return
        End If
        Dim Region As New MBRVar

        LayerObjectClass.GetMbrValue(PObj, Region)

        Dim ClassName As String = ""
        If Rec.type < 0 Then
            ClassName = GetClassNameByPubid(Rec.type * -1)
        Else
            ClassName = GetClassName(Rec.type)
        End If
        fids = Nothing
        If ClassName = "房间" Then
            srcCad.GetLayerObj(ryFno, Region.XMin, Region.YMin, Region.XMax, Region.YMax, fids, True)
        Else
            Return
        End If
        If fids Is Nothing Then Return
        Dim i As Integer = 0
        For i = 0 To fids.Length - 1
            Dim Obj As CadLib.GraphicsBlock = srcCad.GetObjValue(ryFno, fids(i), Rec)
            If Obj Is Nothing Then Continue For
            Dim pt As New PointDouble
            Dim StartPoint As New PointDouble
            Dim EndPoint As New PointDouble
            ' The reference point is the start point for plain blocks. For unions, each polyline
            ' or arc member overwrites it, so the last such member decides.
            If TypeOf Obj Is CadLib.UnionBlock Then
                Dim Obj1 As CadLib.UnionBlock = Obj
                Dim k As Integer = 0
                For k = 1 To Obj1.data.Count
                    If TypeOf Obj1.data(k) Is CadLib.PolyLineBlock Then
                        pt = (CType(Obj1.data(k), CadLib.PolyLineBlock)).ps(0)
                    ElseIf TypeOf Obj1.data(k) Is CadLib.ArcBlock Then
                        CType(Obj1.data(k), CadLib.ArcBlock).GetBegEndPoint(pt, pt)
                    End If
                Next
            Else
                Obj.GetBegEndPoint(StartPoint, EndPoint)
                pt = StartPoint
            End If
            If Rec.type < 0 And (LayerObjectClass.IsVisible(PObj, pt) Or Rec.caption = CStr(ryFid)) Then
                ' The result grows by one slot per match: Nothing, then length 1, then 2, and so
                ' on.
                If temfids Is Nothing Then
                    ReDim temfids(0)
                Else
                    ReDim Preserve temfids(temfids.Length)
                End If
                temfids(temfids.Length - 1) = fids(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the destination layers registered under a layer name for one paper, once. A
    ''' prj_layer_set row for the paper and name means this is already done. Otherwise, every fno of
    ''' that name gets a layer id of paper times 100000 plus fno (paper 12 with fno 30 gives
    ''' 1200030), a layer file under ProjectPath, a .DAM load or else a .MAP load, and its style.
    ''' </summary>
    Public Sub InitLayer(ByVal LayerName As String, ByVal Paperid As Integer)
        Dim ds As DataSet = Nothing
        Dim dsStyle As DataSet = Nothing
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(Paperid)
        destDb.SqlParameters.Add(LayerName)
        If destDb.QueryInterfacePara("select * from prj_layer_set where paperid=? and layername=?", ds, "查询实际图层信息不成功") = False Then
            Return
        End If
        If ds.Tables(0).Rows.Count > 0 Then
            Return
        End If

        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(LayerName)
        If destDb.QueryInterfacePara("select fno from prj_layer_fno where name=? order by id", ds, "查询图层信息不成功") = False Then
            Return
        End If
        Dim LayerId As Integer = 0
        Dim ls As New GLayer
        Dim data As DataSet = Nothing
        Dim row1, row2 As DataRow
        For Each row1 In ds.Tables(0).Rows
            LayerId = Paperid * 100000 + CInt(row1("fno"))
            destCad.CreateLayerFile(ProjectPath, LayerId)
            If File.Exists(ProjectPath & LayerId & ".DAM") Then
                If Not destCad.AddLayer(ProjectPath & LayerId & ".DAM", CStr(LayerId), LayerId, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Return
                End If
            ElseIf Not destCad.AddLayer(ProjectPath & LayerId & ".MAP", CStr(LayerId), LayerId, -1) Then
                MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                Return
            End If
            destDb.SqlParameters.Clear()
            destDb.SqlParameters.Add(row1("fno"))
            If destDb.QueryInterfacePara("select * from prj_layer_style where fno=?", dsStyle, "查询图层信息不成功") = False Then
                Return
            End If
            If dsStyle.Tables(0).Rows.Count = 0 Then
                Return
            End If
            If CInt(dsStyle.Tables(0).Rows(0)("selected")) = 1 Then
                ls.Selected = True
            Else
                ls.Selected = False
            End If
            If CInt(dsStyle.Tables(0).Rows(0)("usestyle")) = 1 Then
                ls.UseLayerStyle = True
                ls.GraphyPenWidth = dsStyle.Tables(0).Rows(0)("penwidth")
                ls.GraphyPenColor = dsStyle.Tables(0).Rows(0)("pencolor")
                ls.BrushPattern = dsStyle.Tables(0).Rows(0)("brushpattern")
                ls.BrushForeColor = dsStyle.Tables(0).Rows(0)("brushforecolor")
                ls.BrushBackColor = dsStyle.Tables(0).Rows(0)("brushbackcolor")
                ls.GraphySize = dsStyle.Tables(0).Rows(0)("GraphySize")
                ls.GraphyFontColor = dsStyle.Tables(0).Rows(0)("GraphyFontColor")
            Else
                ls.UseLayerStyle = False
                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(row1("fno"))
                If destDb.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", data, "查询图层信息不成功") = False Then
                    Return
                End If
                For Each row2 In data.Tables(0).Rows
                    destCad.AddLayerColor(LayerId, 0, row2("pencolorr"), row2("pencolorg"), row2("pencolorb"), row2("penwidth"))
                Next

                destDb.SqlParameters.Clear()
                destDb.SqlParameters.Add(row1("fno"))
                If destDb.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", data, "查询图层信息不成功") = False Then
                    Return
                End If
                For Each row2 In data.Tables(0).Rows
                    destCad.AddLayerBrush(LayerId, 0, row2("brushpattern"),
                            row2("brushforecolorr"), row2("brushforecolorg"), row2("brushforecolorb"),
                            row2("brushbackcolorr"), row2("brushbackcolorg"), row2("brushbackcolorb"))
                Next
            End If
            If CInt(dsStyle.Tables(0).Rows(0)("labelneed")) = 1 Then
                ls.NeedLabel = True
                ls.LabelColor = dsStyle.Tables(0).Rows(0)("LabelColor")
                ls.LabelFont = dsStyle.Tables(0).Rows(0)("LabelFont")
                ls.LabelSize = dsStyle.Tables(0).Rows(0)("LabelSize")
            Else
                ls.NeedLabel = False
            End If
            destCad.SetLayerInfo(LayerId, ls)
        Next
        ' The marker row is written last, so an early return above leaves the next call free to
        ' try again.
        destDb.SqlParameters.Clear()
        destDb.SqlParameters.Add(Paperid)
        destDb.SqlParameters.Add(LayerName)
        If destDb.ExecSQLPara("insert into prj_layer_set(paperid, layername, layershow, layerfilter) values(?, ?, 1, '')", True, "新建图层", CommandType.Text) = False Then
            Return
        End If

    End Sub

    '修改构件图层数据 
    Private Function EditLayParam(ByVal yfno As Integer, ByVal yfid As Integer, ByVal Offlen As Double, ByVal Angle As Double) As Integer
        ' Duplicates a source object's layout-parameter chain with its points shifted, and returns
        ' the new lay_cpt_item id, which callers store as the copy's status. The source record's
        ' status is the pid of lay_cpt_item, whose id1 to id4 link to the property, pole and
        ' tip-board rows. Returns 0 when the chain cannot be read, and callers then store 0.
        Dim cptRec As New GraphyRec
        Dim Graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(yfno, yfid, cptRec)
        Dim id1 As Integer = 0, id2 As Integer = 0, id3 As Integer = 0, id4 As Integer = 0
        If Getlay_cpt_itemIds(cptRec.status, id1, id2, id3, id4) = False Then
            Return 0
        End If

        Dim lay_cpt_property_Id As Integer = 0
        Dim lay_cpt_itemId As Integer = 0
        Dim lay_Pole_param_Id As Integer = 0
        Dim lay_tipBoard_param_Id As Integer = 0

        Dim pt1 As New PointDouble
        Dim upHeight1 As String = ""
        Dim pt2 As New PointDouble
        Dim upheight2 As String = ""
        Dim DownHeight As String = ""
        Dim zcdHeight As String = ""
        Dim IsProper As Integer = 0
        ' A zero link means the row does not exist, and the defaults declared above are used
        ' instead.
        If id1 <> 0 Then
            If Getlay_cpt_property(id1, pt1, upHeight1, pt2, upheight2, DownHeight, zcdHeight, IsProper) = False Then
                Return 0
            End If
            If ComponentMath.IsPtDblNothing(pt1) = False Then
                Dim GraphypBegpt As New PointDouble
                Dim GraphypEndpt As New PointDouble

                Graphy.GetBegEndPoint(GraphypBegpt, GraphypEndpt)

                ' Both property points move by the same offset as the drawing, so the parameters
                ' stay aligned with the copied object.
                pt1 = ComponentMath.GetExtendPt(pt1, Angle, Offlen)
                pt2 = ComponentMath.GetExtendPt(pt2, Angle, Offlen)
            End If
        End If

        Dim polept As New PointDouble
        Dim EddyAng As Double = 0
        Dim JxAng As Double = 0

        If id2 <> 0 Then
            If GetLay_pole_param(id2, polept.X, polept.Y, EddyAng, JxAng) = False Then
                Return 0
            End If
            polept = ComponentMath.GetExtendPt(polept, Angle, Offlen)
        Else
            id2 = 0
        End If

        Dim tipBoardAng As Double = 0
        Dim TipboardHeight As Double = 0
        Dim pten1 As New PointDouble
        Dim pten2 As New PointDouble
        If id3 <> 0 Then
            If Me.GetLay_cpt_tipboard_param(id3,
                pten1.X, pten1.Y, pten2.X, pten2.Y, tipBoardAng, TipboardHeight) = False Then
                Return 0
            End If
            pten1 = ComponentMath.GetExtendPt(pten1, Angle, Offlen)
            pten2 = ComponentMath.GetExtendPt(pten2, Angle, Offlen)
        Else
            id3 = 0
        End If



        ' The property row is written unconditionally. The pole and tip-board rows are written
        ' only when the source had them; otherwise 0 is stored as the link.
        lay_cpt_property_Id = LayParamClass.GetLay_cpt_propertyNextId()
        Call LayParamClass.Insertlay_cpt_property(lay_cpt_property_Id, IsProper, upHeight1, upheight2, DownHeight, zcdHeight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        lay_Pole_param_Id = 0

        If id2 <> 0 Then
            lay_Pole_param_Id = LayParamClass.GetLay_Pole_paramNextId()
            Call LayParamClass.Insertlay_pole_param(lay_Pole_param_Id, polept.X, polept.Y, EddyAng, JxAng)
        Else
            lay_Pole_param_Id = 0
        End If

        lay_tipBoard_param_Id = 0
        If id3 <> 0 Then
            lay_tipBoard_param_Id = LayParamClass.Getlay_tipBoard_paramNextId()
            Call LayParamClass.Insertlay_tipBoard_Param(lay_tipBoard_param_Id, pten1, pten2, tipBoardAng, TipboardHeight)
        Else
            id3 = 0
        End If

        Dim lay_tipboardId As Integer = 0

        If id4 <> 0 Then
            lay_tipboardId = LayParamClass.Getlay_tipBoard_paramNextId()
            Call LayParamClass.Insertlay_tipBoard_Param(lay_tipboardId, pten1, pten2, tipBoardAng, TipboardHeight)
        Else
            id4 = 0
        End If

        lay_cpt_itemId = LayParamClass.GetLay_cpt_itemNextId()

        Call LayParamClass.Insertlay_cpt_item(lay_cpt_itemId, lay_cpt_property_Id, lay_Pole_param_Id, lay_tipBoard_param_Id, lay_tipboardId)
        Return lay_cpt_itemId
    End Function

    Private Function Getlay_cpt_itemIds(ByVal pid As Integer, ByRef id1 As Integer, ByRef id2 As Integer, ByRef id3 As Integer, ByRef id4 As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select id1 ,id2 ,id3,id4  from lay_cpt_item  where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pid)
        If srcDb.QueryInterfacePara(sSql, ds, "得构件对照表ids出错！") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return False
        End If
        ' Only the first matching row is used.
        id1 = ds.Tables(0).Rows(0)("id1")
        id2 = ds.Tables(0).Rows(0)("id2")
        id3 = ds.Tables(0).Rows(0)("id3")
        id4 = ds.Tables(0).Rows(0)("id4")
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    Private Function Getlay_cpt_property(ByVal pid As Integer, ByRef pt1 As PointDouble, ByRef upHeight1 As String,
            ByRef pt2 As PointDouble, ByRef upheight2 As String, ByRef downHeight As String,
            ByRef zcdHeight As String, ByRef IsProper As Integer) As Boolean
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select pt1x ,pt1y ,UpHeight1,pt2x,pt2y, upheight2 , DownHeight, zcdHeight, " & _
                "IsProper from lay_cpt_property  where pid=?  "
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pid)
        If srcDb.QueryInterfacePara(sSql, ds, "得图层属性出错！") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return False
        End If
        pt1.X = ds.Tables(0).Rows(0)("pt1x")
        pt1.Y = ds.Tables(0).Rows(0)("pt1y")
        upHeight1 = ds.Tables(0).Rows(0)("upHeight1")
        pt2.X = ds.Tables(0).Rows(0)("pt2x")
        pt2.Y = ds.Tables(0).Rows(0)("pt2y")
        upheight2 = ds.Tables(0).Rows(0)("upheight2")
        ' An empty second height falls back to the first: "3.0" and "" give "3.0" for both.
        If upheight2 = "" Then
            upheight2 = upHeight1
        End If
        downHeight = ds.Tables(0).Rows(0)("DownHeight")
        zcdHeight = ds.Tables(0).Rows(0)("zcdHeight")
        IsProper = ds.Tables(0).Rows(0)("isProper")
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    Private Function GetLay_pole_param(ByVal pid As Integer, ByRef x As Double, ByRef y As Double, ByRef EddyAng As Double,
            ByRef jxAng As Double) As Boolean
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select ptx ,pty ,rotate from lay_pole_Param where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pid)
        If srcDb.QueryInterfacePara(sSql, ds, "查询柱信息出错！") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox("得不到这样的柱信息！")
            ds.Dispose()
            ds = Nothing
            Return False
        End If
        x = ds.Tables(0).Rows(0)("ptx")
        y = ds.Tables(0).Rows(0)("pty")
        ' The rotate column fills EddyAng. jxAng is not read here and keeps the caller's value.
        EddyAng = ds.Tables(0).Rows(0)("rotate")
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    Private Function GetLay_cpt_tipboard_param(ByVal pid As Integer, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef angle As Double, ByRef height As Double) As Boolean
        Dim ds As DataSet = Nothing
        Dim sSql As String = "select x1,y1,x2,y2,angle ,height from lay_tipBoard_param  where pid=?"
        srcDb.SqlParameters.Clear()
        srcDb.SqlParameters.Add(pid)
        If srcDb.QueryInterfacePara(sSql, ds, "得图层属性出错！") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ds.Dispose()
            ds = Nothing
            Return False
        End If
        x1 = ds.Tables(0).Rows(0)("x1")
        y1 = ds.Tables(0).Rows(0)("y1")
        x2 = ds.Tables(0).Rows(0)("x2")
        y2 = ds.Tables(0).Rows(0)("y2")
        angle = ds.Tables(0).Rows(0)("angle")
        height = ds.Tables(0).Rows(0)("height")
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    ''' <summary>
    ''' 复制板洞
    ''' </summary>
    Private Sub CopyBDObj(ByVal yPaperId As Integer, ByVal offLen As Double, ByVal Angle As Double)
        ' Copies slab openings: the objects on the BDCNO layer of the source paper whose field 2
        ' is 0. They go to paper type 2 of the chosen destination floor, with record type 0 and an
        ' empty caption.
        Dim ids() As Integer = Nothing
        Dim ymfno As Integer = 0
        Dim mymfno As Integer = 0

        Dim mId As Integer = PaperClass.GetPaperId(2, PaperClass.Getlayerfrom(Me.CombodestFloor.Text))
        Call InitLayer("板洞", mId)

        ymfno = srcCad.GetRealFno(yPaperId, BoardWDClass.BDCNO)
        mymfno = destCad.GetRealFno(mId, BoardWDClass.BDCNO)
        ids = Nothing
        Dim rec As New GraphyRec
        ids = Nothing
        srcCad.GetFidsByField(ymfno, ids, 2, 0)
        If ids Is Nothing OrElse ids.Length = 0 Then
        Else
            Dim tp As Integer = 0
            rec.caption = ""
            rec.type = tp
            Dim i As Integer = 0
            For i = 0 To ids.Length - 1
                Dim fno As Integer = 0
                Dim j As Integer = 0, id As Integer = 0
                fno = ymfno
                id = ids(i)
                j = ProjFid.NextVal
                ' fno is reused here for the lay_cpt_item id returned by EditLayParam, which
                ' becomes the status; it is not a layer number.
                fno = EditLayParam(ymfno, id, offLen, Angle)
                rec.status = fno
                rec.fid = j

                Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(ymfno, id)
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(mymfno, graphy, rec)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' 复制墙,栏板(杆)
    ''' </summary>
    Private Sub CopyLQObj(ByVal yPaperId As Integer, ByVal offLen As Double, ByVal Angle As Double)
        ' Copies the walls listed as "0墙": the objects on the QCNO layer whose field 2 is 0, with
        ' their parts on the next three layers under the same object id. They go to paper type 3
        ' of the chosen destination floor.
        Dim ids() As Integer = Nothing

        Dim ymfno As Integer = 0
        Dim mymfno As Integer = 0
        Dim mId As Integer = 0
        mId = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(Me.CombodestFloor.Text))
        Call InitLayer("墙,栏板(杆)", mId)
        ymfno = srcCad.GetRealFno(yPaperId, WallClass.QCNO)
        mymfno = destCad.GetRealFno(mId, WallClass.QCNO)

        ids = Nothing
        Dim Rec As New GraphyRec
        ids = Nothing
        srcCad.GetFidsByField(ymfno, ids, 2, 0)
        If ids Is Nothing OrElse ids.Length = 0 Then
        Else
            Dim tp As Integer = 0
            Rec.caption = DBOperationClass.GetNameByType(tp)
            Rec.type = tp
            Dim i As Integer = 0
            For i = 0 To ids.Length - 1
                Dim fno As Integer = 0
                Dim fid As Integer = 0, id As Integer = 0
                fno = ymfno
                id = ids(i)
                fid = ProjFid.NextVal
                fno = EditLayParam(ymfno, id, offLen, Angle)
                ' As in CopyBDObj, fno now holds the layout-chain id, not a layer number.
                Rec.status = fno
                Rec.fid = fid
                Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(ymfno, id)
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(mymfno, graphy, Rec)
                End If
                graphy = srcCad.GetObjValue(ymfno + 1, id)
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(mymfno + 1, graphy, Rec)
                End If
                graphy = srcCad.GetObjValue(ymfno + 2, id)
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(mymfno + 2, graphy, Rec)
                End If
                graphy = srcCad.GetObjValue(ymfno + 3, id)
                If Not graphy Is Nothing Then
                    Call GetMoveObj(graphy, offLen, Angle, graphy)
                    Call destCad.AppendObject(mymfno + 3, graphy, Rec)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies auxiliary lines from the papers of types 0 to 3 for the chosen source floor into one
    ''' auxiliary layer on the type-0 destination paper. The yPaperId argument is replaced on each
    ''' pass.
    ''' </summary>
    Private Sub CopyFZXObj(ByVal yPaperId As Integer, ByVal offLen As Double, ByVal Angle As Double)
        Dim yfno As Integer = 0
        Dim mfno As Integer = 0
        Dim mId As Integer = PaperClass.GetPaperId(0, PaperClass.Getlayerfrom(Me.CombodestFloor.Text))
        Call InitLayer("辅助线", mId)
        yfno = 0
        mfno = destCad.GetRealFno(mId, AssistanCPTClass.ACNO)
        Dim ids() As Integer = Nothing
        Dim classId As Integer = 0
        Do
            yPaperId = GetSrcPaperId(classId, PaperClass.Getlayerfrom(Me.ComboFloor.Text))
            yfno = srcCad.GetRealFno(yPaperId, AssistanCPTClass.ACNO)
            ids = Nothing

            Dim rec As New GraphyRec
            ids = Nothing
            srcCad.GetFidsByField(yfno, ids, 2, 0)
            If ids Is Nothing OrElse ids.Length = 0 Then
            Else
                Dim i As Integer = 0
                For i = 0 To ids.Length - 1
                    Dim fno As Integer = 0
                    Dim fid As Integer = 0, id As Integer = 0
                    fno = yfno
                    id = ids(i)
                    fid = ProjFid.NextVal
                    fno = EditLayParam(yfno, id, offLen, Angle)
                    rec.status = fno
                    rec.fid = fid
                    Dim graphy As CadLib.GraphicsBlock = srcCad.GetObjValue(yfno, id)
                    If Not graphy Is Nothing Then
                        Call GetMoveObj(graphy, offLen, Angle, graphy)
                        Call destCad.AppendObject(mfno, graphy, rec)
                    End If
                Next
            End If
            classId += 1
        Loop While classId <= 3
    End Sub

#End Region

End Class
