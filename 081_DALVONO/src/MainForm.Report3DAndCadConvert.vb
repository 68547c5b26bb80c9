' Handles the main form's menu and toolbar commands for reports, export, 3D views, CAD import and
' conversion, and the tree of imported CAD files and layers. Most buttons only switch ReckonObj to
' a component mode, or open a dialog on the shared CadObj, dbData and g_Projectdb objects. The 3D
' commands attach three CadObj events that forward drawing changes to CPT3D, and the exit command
' detaches them again. The CAD layer tree has files at level 1 and their layers at level 2.
' Renaming, reordering or deleting a node updates the project tables first and then the drawing or
' the reloaded tree.
Imports CadLib
Imports CPT3D
Imports SqlDB
Imports Func
Imports report
Imports System.IO
Imports SolvoTixLib
Imports System.Data.SqlServerCe
Imports ComponentLib
Imports CADIntoLib
Imports ComponentProper
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "菜单工具栏相应函数"
    ''' <summary>
    ''' Only switches ReckonObj's component mode; the drawing work happens later in ReckonObj.
    ''' </summary>
    Private Sub Btnycxs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnycxs.Click
        ReckonObj.SetComponentMode(ComponentType.YCXS)
    End Sub

    ''' <summary>
    ''' Forwards to the preview handler with Nothing for sender and e, which that handler never
    ''' reads.
    ''' </summary>
    Private Sub 报表ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 报表ToolStripMenuItem.Click
        BtnJSSPreView_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Unlocks the type and class combo boxes of the property control, then clears the component
    ''' mode before the formula dialog opens on the system path, database and CAD object.
    ''' </summary>
    Private Sub BtnFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnFormula.Click
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True

        ReckonObj.SetComponentMode(ComponentType.None)
        Dim FormulaClass As New FormulaClass
        FormulaClass.ShowProperDlg(SysPath, dbData, CadObj)
    End Sub
    ''' <summary>
    ''' Does nothing while the CAD engine is not running, so no report is built without a live
    ''' drawing; otherwise any active tool is cleared before the report loads.
    ''' </summary>
    Private Sub BtnJSSPreView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBtnJsjPreview.Click
        If Not CadObj.IsRunning Then
            Exit Sub
        End If
        SetNoneState()
        Dim ReportObj As New DllAddClass
        ReportObj.LoadReport(dbData, sysData, CadObj, ComboPaperType, combofloor, Me)
    End Sub

    ''' <summary>
    ''' The dialog works on ReckonObj's CAD object rather than the form's own CadObj field.
    ''' </summary>
    Private Sub BtnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCheck.Click
        Dim Comp As New ComponentLib.Form1
        Comp.CadObj = ReckonObj.CadObj
        Comp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Centres the view on the current floor's objects. The floor comes from the floor combo box,
    ''' then the paper id on that floor, then the real fno of the axes layer on that paper.
    ''' </summary>
    Private Sub BtnReView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnReView.Click
        Dim layer As Integer, PaperId As Integer, fno As Integer, ObjID() As Integer
        layer = PaperClass.Getlayerfrom(combofloor.Text)
        PaperId = PaperClass.GetPaperId(0, layer)
        fno = CadObj.GetRealFno(PaperId, ComponentLib.AxesClass.FNO)

        ' ObjID is reset so an empty result can be told apart from leftover data.
        ObjID = Nothing
        CadObj.GetAllObjs(fno, ObjID)
        ' With no objects the view goes to a fixed point at scale 1/32, and the bounding box is
        ' skipped.
        If ObjID Is Nothing OrElse ObjID.Length = 0 Then
            CadObj.SetCurView(5000000.0#, 5000000.0#, 1 / 32.0)
            Exit Sub
        End If

        Dim m, n As PointDouble
        Dim Obj As GraphicsBlock
        Dim i As Integer
        ' The box starts as the single begin point of the first object, so later points only have
        ' to widen it, and a value can't be both below the minimum and above the maximum.
        Obj = CadObj.GetObjValue(fno, ObjID(0))
        m = New PointDouble
        n = New PointDouble
        Obj.GetBegEndPoint(m, n)
        Dim mMBR As New MBRDoubleVar
        mMBR.XMin = m.X
        mMBR.XMax = m.X
        mMBR.YMin = m.Y
        mMBR.YMax = m.Y

        ' Objects that can't be read, or that have an empty begin or end point, are skipped and
        ' leave the box unchanged.
        For Each i In ObjID
            Obj = CadObj.GetObjValue(fno, i)
            If Obj Is Nothing Then
                Continue For
            End If
            Obj.GetBegEndPoint(m, n)
            If ComponentMath.IsPtDblNothing(m) Or ComponentMath.IsPtDblNothing(n) Then
                Continue For
            End If
            If m.X < mMBR.XMin Then
                mMBR.XMin = m.X
            ElseIf m.X > mMBR.XMax Then
                mMBR.XMax = m.X
            End If
            If m.Y < mMBR.YMin Then
                mMBR.YMin = m.Y
            ElseIf m.Y > mMBR.YMax Then
                mMBR.YMax = m.Y
            End If
        Next

        ' The view centre is the middle of the box. For example, begin points (0,0) and (100,40)
        ' give a centre of (50,20) at scale 1/32.
        Dim pt As PointDouble
        pt.X = (mMBR.XMax + mMBR.XMin) / 2.0
        pt.Y = (mMBR.YMax + mMBR.YMin) / 2.0
        CadObj.SetCurView(pt.X, pt.Y, 1 / 32.0)

    End Sub

    ''' <summary>
    ''' Opens the whole-floor 3D view. It needs a running CAD engine and ties 2D edits to the 3D
    ''' model through three events.
    ''' </summary>
    Private Sub Btn3DView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtn3DView.Click

        If Not CadObj.IsRunning Then
            Exit Sub
        End If
        ' Each handler is removed before it is added, so repeated clicks keep exactly one
        ' subscription. RemoveHandler on a handler that isn't attached does nothing.
        RemoveHandler CadObj.ComponentGJChange, AddressOf ComponentGJChange
        RemoveHandler CadObj.ComponentGJDelete, AddressOf ComponentGJDelete
        RemoveHandler CadObj.ComponentReShow3D, AddressOf ComponentReShow3D
        AddHandler CadObj.ComponentGJChange, AddressOf ComponentGJChange
        AddHandler CadObj.ComponentGJDelete, AddressOf ComponentGJDelete
        AddHandler CadObj.ComponentReShow3D, AddressOf ComponentReShow3D
        ' The 2D context menu is taken off the drawing panel while in 3D.
        Me.pnlDraw.ContextMenuStrip = Nothing

        Dim flag As Boolean
        Dim layer As Integer
        layer = PaperClass.Getlayerfrom(combofloor.Text)
        ' The floor number must be set before Init3D and CPT3DView so the 3D model is built for
        ' the floor chosen in the combo box.
        CPT3D.floornum = layer
        CPT3D.Init3D(CadObj, g_Projectdb)

        ' The form enters the 3D state only when CPT3DView reports success; otherwise the 2D state
        ' stays as it is.
        flag = CPT3D.CPT3DView
        If flag Then
            SetIn3DState()
            CPT3D.SetPickRestrict(0)
        End If
        ' The 3D layer tree is filled only when its helper object exists, whether or not the view
        ' succeeded.
        If Layer3DObj1 Is Nothing Then Exit Sub
        Layer3DObj1.LayerLoad(TreeLayer3D)

    End Sub
    ''' <summary>
    ''' Fired by CadObj when a component changes; the 3D model redraws only that fno/fid pair.
    ''' </summary>
    Private Sub ComponentGJChange(ByVal Fno As Integer, ByVal Fid As Integer)
        CPT3D.setReShowData(Fno, Fid)
    End Sub

    ''' <summary>
    ''' Fired by CadObj when a component is deleted, so its 3D copy is removed as well.
    ''' </summary>
    Private Sub ComponentGJDelete(ByVal Fno As Integer, ByVal Fid As Integer)
        CPT3D.DeleteGJ(Fno, Fid)
    End Sub
    ''' <summary>
    ''' Fired by CadObj to ask for a full 3D redraw.
    ''' </summary>
    Private Sub ComponentReShow3D()
        CPT3D.ReShow3D()
    End Sub
    Private Sub 三维显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 三维显示ToolStripMenuItem.Click
        Btn3DView_Click(Nothing, Nothing)
    End Sub
    Private Sub 区域三维ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 区域三维ToolStripMenuItem.Click
        BtnAreaCPT3D_Click(Nothing, Nothing)
    End Sub
    Private Sub 三维退出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 三维退出ToolStripMenuItem.Click
        BtnCadOut_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Shows a 3D view by paper. Init3D runs before the dialog so the dialog and ProcFloorData
    ''' share a prepared model, and the floor number is passed to the dialog.
    ''' </summary>
    Private Sub 按图纸显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 按图纸显示ToolStripMenuItem.Click

        SetNoneState()

        Dim layer As Integer
        layer = PaperClass.Getlayerfrom(combofloor.Text)
        CPT3D.Init3D(CadObj, g_Projectdb)

        Dim paper As New CPT3D.PaperViewComponent
        paper.floornum = layer
        ' A cancelled dialog leaves the 3D data and the layer tree unchanged.
        If paper.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        CPT3D.ProcFloorData(paper)
        If Layer3DObj1 Is Nothing Then Exit Sub
        Layer3DObj1.LayerLoad(TreeLayer3D)

    End Sub
    ''' <summary>
    ''' Starts an area 3D pick instead of a full view. The events are wired the same way as in the
    ''' full view, and the model is handed to AreaCPT3DClass for the area tool to use.
    ''' </summary>
    Private Sub BtnAreaCPT3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnAreaCPT3D.Click
        If Not CadObj.IsRunning Then
            Exit Sub
        End If
        RemoveHandler CadObj.ComponentGJChange, AddressOf ComponentGJChange
        RemoveHandler CadObj.ComponentGJDelete, AddressOf ComponentGJDelete
        RemoveHandler CadObj.ComponentReShow3D, AddressOf ComponentReShow3D
        AddHandler CadObj.ComponentGJChange, AddressOf ComponentGJChange
        AddHandler CadObj.ComponentGJDelete, AddressOf ComponentGJDelete
        AddHandler CadObj.ComponentReShow3D, AddressOf ComponentReShow3D

        Dim layer As Integer
        layer = PaperClass.Getlayerfrom(combofloor.Text)
        CPT3D.floornum = layer

        ReckonObj.SetComponentMode(ComponentType.Area3D)
        AreaCPT3DClass.CPT3D = CPT3D
    End Sub
    ''' <summary>
    ''' Passes a layer check change to the 3D layer helper, which shows or hides that layer.
    ''' </summary>
    Private Sub TreeLayer3D_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeLayer3D.AfterCheck
        Layer3DObj1.TreeLayer3D_AfterCheck(e.Node)
    End Sub

    ''' <summary>
    ''' Clears the active tool before the 3D model draws its axes.
    ''' </summary>
    Private Sub DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 轴线显示ToolStripMenuItem.Click
        SetNoneState()
        Me.CPT3D.SetAxes()
    End Sub

    Private Sub btnDeleWallcloseLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnDeleWallcloseLine.Click
        ReckonObj.SetComponentMode(ComponentType.WallCloseLine)
    End Sub

    ''' <summary>
    ''' Runs after FormClosing has already stored the current view in Prjparam. It adds the current
    ''' paper and the paper type and saves all parameters together. The type is the combo index plus
    ''' one, so the first entry is saved as 1.
    ''' </summary>
    Private Sub MainForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ' Without a project object there is nothing to save.
            If Prjclass Is Nothing Then Exit Sub
            Prjparam.paperid = Me.CadObj.CurPaper
            Prjparam.papertype = Me.ComboPaperType.SelectedIndex + 1
            Prjclass.SaveParam()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the view centre and scale into Prjparam before the form closes, so the Closed handler
    ''' can write them out with SaveParam.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.CadObj.GetCurView(Prjparam.curViewx, Prjparam.curViewy, Prjparam.scale)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub toolbtnJX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolbtnJX.Click
        ReckonObj.SetComponentMode(ComponentType.JX)
    End Sub

    ''' <summary>
    ''' Merges another project into the drawing. Afterwards every layer is hidden and then only the
    ''' layers of the current floor's papers are shown again, so the imported layers follow the
    ''' floor chosen in the combo box.
    ''' </summary>
    Private Sub BtnPrjUnion_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrjUnion.Click
        Dim frm As New FormImpProj
        frm.SetDestObj(pnlDraw, CadObj, g_Projectdb)
        frm.ShowDialog()

        LayerVisibleClass.SetAllLayerUnVisible(dbData, CadObj)
        Dim paperids() As Integer = Nothing
        PaperClass.CalPaperIds(dbData, PaperClass.Getlayerfrom(combofloor.Text), paperids)
        LayerVisibleClass.SetfloorLayerVisible(dbData, CadObj, paperids)

        CadObj.Repaint(1)

    End Sub

    ''' <summary>
    ''' The import form is shown modeless with this form as owner, so the drawing stays usable and
    ''' the import form stays in front of it. The tree of CAD layers is passed in for it to fill.
    ''' </summary>
    Private Sub 导入CAD文件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导入CAD文件ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.CAD)
        Dim CADForm As New InForm
        CADForm.init(ReckonObj, CadObj, dbData, TreeCADLayer)
        CADForm.Owner = Me
        CADForm.Show()
    End Sub

    Private Sub 转化轴网ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化轴网ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.AxisChangle)
    End Sub

    ''' <summary>
    ''' Leaves 3D and detaches the three events, so later 2D edits no longer reach CPT3D.
    ''' </summary>
    Private Sub BtnCadOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnCadOut.Click
        SetExit3DState()
        RemoveHandler CadObj.ComponentGJChange, AddressOf ComponentGJChange
        RemoveHandler CadObj.ComponentGJDelete, AddressOf ComponentGJDelete
        RemoveHandler CadObj.ComponentReShow3D, AddressOf ComponentReShow3D

    End Sub

    ''' <summary>
    ''' Check changes are ignored while the tree is hidden, so checks made in code while it is not
    ''' shown don't change layer visibility.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeCADLayer.AfterCheck

        If Not TreeCADLayer.Visible Then Exit Sub

        LayerCAD.TreeLayer_AfterCheck(e.Node)
    End Sub

    ''' <summary>
    ''' Deletes a CAD tree node. Level 0 is the root and is kept. A level 1 file node is emptied one
    ''' layer at a time and then removed. A level 2 layer node is deleted on its own.
    ''' </summary>
    Private Sub ItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDelete.Click

        If TreeCADLayer.SelectedNode Is Nothing Then Exit Sub

        Dim CurNode As TreeNode = TreeCADLayer.SelectedNode
        If CurNode.Level = 0 Then
            Exit Sub
        ElseIf CurNode.Level = 1 Then


            Dim Node As TreeNode = Nothing
            ' Each pass deletes and removes the first child, so the child count falls to zero.
            ' Without Node.Remove the loop would never end.
            While CurNode.Nodes.Count > 0
                Node = CurNode.Nodes(0)
                DeleteNode(Node)
                Node.Remove()
            End While

            CurNode.Remove()
        Else
            DeleteNode(CurNode)
            CurNode.Remove()
        End If
        ' The drawing is repainted once, after all layers are gone.
        CadObj.Repaint(1)

    End Sub
    ''' <summary>
    ''' Only file and layer nodes can be renamed; the new name is checked and saved in
    ''' TreeCADLayer_AfterLabelEdit.
    ''' </summary>
    Private Sub 重命名ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        If TreeCADLayer.SelectedNode Is Nothing Then Exit Sub
        If TreeCADLayer.SelectedNode.Level = 0 Then Exit Sub
        TreeCADLayer.SelectedNode.BeginEdit()

    End Sub
    ''' <summary>
    ''' Moves a file one place up by swapping its orderid with the file before it. Only level 1
    ''' nodes carry an order.
    ''' </summary>
    Private Sub MenuItemMoveUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemMoveUP.Click
        If TreeCADLayer.SelectedNode Is Nothing Then Exit Sub

        Dim CurNode As TreeNode = TreeCADLayer.SelectedNode
        If CurNode.Level <> 1 Then Exit Sub

        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        Dim orderid As Integer
        sqlstr = "select orderid from prj_layerCAD_set where filename=?"

        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)

        g_Projectdb.QueryInterfacePara(sqlstr, ds)
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        orderid = ds.Tables(0).Rows(0).Item(0)
        ' Order 1 is already at the top.
        If orderid = 1 Then Exit Sub

        ' The neighbour at orderid-1 is moved down first. If the file's own row were changed
        ' first, both rows would share orderid-1 and this update would move both. With orderid 3,
        ' the row at 2 becomes 3, then the file becomes 2.
        sqlstr = "update prj_layerCAD_set set orderid=? where orderid=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(orderid, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(orderid - 1, Nothing, Nothing, Nothing)
        g_Projectdb.ExecSQLPara(sqlstr, True)

        sqlstr = "update prj_layerCAD_set set orderid=? where filename=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(orderid - 1, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)
        g_Projectdb.ExecSQLPara(sqlstr, True)


        ' A new layer helper is made and the tree is reloaded so it shows the new order.
        LayerCAD = New LayerCADClass
        LayerCAD.CadObj = CadObj
        LayerCAD.dbData = dbData
        LayerCAD.LayerLoad(TreeCADLayer)
    End Sub


    ''' <summary>
    ''' Mirror of the move-up handler. The file swaps orderid with the row after it, and nothing
    ''' happens when it already has the largest orderid.
    ''' </summary>
    Private Sub MenuItemMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemMoveDown.Click
        If TreeCADLayer.SelectedNode Is Nothing Then Exit Sub

        Dim CurNode As TreeNode = TreeCADLayer.SelectedNode
        If CurNode.Level <> 1 Then Exit Sub

        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        Dim orderid As Integer
        Dim m As Integer
        sqlstr = "select orderid from prj_layerCAD_set where filename=?"

        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)

        g_Projectdb.QueryInterfacePara(sqlstr, ds)
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        orderid = ds.Tables(0).Rows(0).Item(0)
        m = 0

        sqlstr = "select max(orderid) from prj_layerCAD_set "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.QueryInterfacePara(sqlstr, ds)

        ' The largest orderid across the table marks the last place. With orderid 2 and a maximum
        ' of 4, the row at 3 becomes 2 and then the file becomes 3.
        If orderid = CInt(ds.Tables(0).Rows(0).Item(0)) Then Exit Sub

        sqlstr = "update prj_layerCAD_set set orderid=? where orderid=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(orderid, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(orderid + 1, Nothing, Nothing, Nothing)
        g_Projectdb.ExecSQLPara(sqlstr, True)

        sqlstr = "update prj_layerCAD_set set orderid=? where filename=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(orderid + 1, Nothing, Nothing, Nothing)
        g_Projectdb.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing)
        g_Projectdb.ExecSQLPara(sqlstr, True)


        LayerCAD = New LayerCADClass
        LayerCAD.CadObj = CadObj
        LayerCAD.dbData = dbData
        LayerCAD.LayerLoad(TreeCADLayer)
    End Sub
    ''' <summary>
    ''' Deletes one CAD layer from the drawing and from every table that refers to it. The node's
    ''' parent text is the file name, so only level 2 nodes may be passed in.
    ''' </summary>
    Private Sub DeleteNode(ByVal CurNode As TreeNode)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select fno from prj_layer_cad where filename=? and layername=?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CurNode.Parent.Text, Nothing, Nothing, Nothing) 'filename
        dbData.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing) 'layername

        ' The layer's fno is read before any row is deleted; the DataSet keeps it for the deletes
        ' below.
        If Not dbData.QueryInterfacePara(sqlstr, ds, "查询图层信息") Then Exit Sub

        ' The drawing layer id is fno + CADpaperid * 100000; fno 12 on paper 3 gives 300012. The
        ' deletion holds the CAD engine's lock so no other thread uses the layer at the same time.
        SyncLock CadObj.threadLock()
            Try
                CadObj.DelLayer(CInt(ds.Tables(0).Rows(0).Item(0)) + CADpaperid * 100000, True)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End SyncLock

        sqlstr = "delete  from prj_layerCAD_set where filename=? and layername=? "
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CurNode.Parent.Text, Nothing, Nothing, Nothing) 'filename
        dbData.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing) 'layername
        dbData.ExecSQLPara(sqlstr, True, "删除失败")

        sqlstr = "delete  from prj_layer_cad where filename=? and layername=? "
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CurNode.Parent.Text, Nothing, Nothing, Nothing) 'filename
        dbData.SqlParameters.Add(CurNode.Text, Nothing, Nothing, Nothing) 'layername
        dbData.ExecSQLPara(sqlstr, True, "删除失败")

        ' The pen table is keyed by the raw fno, while CAD_Save_fno and the wall lists use the
        ' combined id.
        sqlstr = "delete  from prj_layerCAD_pen2 where fno=? "
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(CInt(ds.Tables(0).Rows(0).Item(0)), Nothing, Nothing, Nothing)
        dbData.ExecSQLPara(sqlstr, True, "删除失败")
        Dim fno As Integer
        fno = CInt(ds.Tables(0).Rows(0).Item(0)) + CADpaperid * 100000

        sqlstr = "delete from CAD_Save_fno where fno=? "
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        dbData.ExecSQLPara(sqlstr, True, "删除失败")

        Delete_CAD_Save_fno_wall(fno)
    End Sub
    ''' <summary>
    ''' Strips this drawing layer id out of the wfno and mfno text of every CAD_Save_fno_Wall row.
    ''' The id is removed as a whole entry between commas, e.g. wfno "300012,300013," with fno
    ''' 300012 becomes "300013,", and "1300012," stays. Only rows where a list changed are written back.
    ''' </summary>
    Private Sub Delete_CAD_Save_fno_wall(ByVal fno As Integer)
        Dim bool_Replace As Boolean
        Dim ds As DataSet
        Dim sqlstr As String = "select * from CAD_Save_fno_Wall"
        Dim i As Integer
        Dim str As String, m_mfno As String
        ds = Nothing
        dbData.SqlParameters.Clear()
        If Not dbData.QueryInterfacePara(sqlstr, ds, "查询表出错") Then Exit Sub
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Exit Sub

        bool_Replace = False
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ' Reset for every row, so each row is written back only when its own lists changed.
            bool_Replace = False
            str = ds.Tables(0).Rows(i)("wfno")

            ' A leading comma is added so that only a whole id, bounded by commas, is matched.
            If ("," & str).Contains("," & fno & ",") Then
                bool_Replace = True
                ' Replacing the matched id with one comma keeps the separator before it, and
                ' Substring(1) removes the comma added in front.
                str = ("," & str).Replace("," & fno & ",", ",").Substring(1)
            End If

            m_mfno = ds.Tables(0).Rows(i)("mfno")
            If ("," & m_mfno).Contains("," & fno & ",") Then
                bool_Replace = True
                m_mfno = ("," & m_mfno).Replace("," & fno & ",", ",").Substring(1)
            End If

            If bool_Replace Then
                DBOperationClass.Update_CAD_Save_fno_wall(CInt(ds.Tables(0).Rows(i)("id")), str, m_mfno)
            End If

        Next

    End Sub
    ''' <summary>
    ''' The conversion commands below clear any active tool and then choose the conversion mode that
    ''' ReckonObj uses on the next picks.
    ''' </summary>
    Private Sub 转换柱ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转换柱ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.PoleChangle)
    End Sub

    Private Sub 转化梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化梁ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.GirderChangle)
    End Sub
    Private Sub 转化基础梁ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化基础梁ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.JCLChangle)
    End Sub
    ''' <summary>
    ''' The table dialog is modal. It is disposed afterwards only when its IsClose flag is set.
    ''' </summary>
    Private Sub 转化表ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化表ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.CAD)
        Dim frm As New TableForm
        frm.Init(CadObj, ReckonObj)
        frm.Owner = Me
        frm.ShowDialog()
        If frm.IsClose Then
            frm.Dispose()
        End If
    End Sub
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDLJC.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.DLJChangle)
    End Sub

    ''' <summary>
    ''' Same pattern as the table conversion, with the layer tree passed to the wall form.
    ''' </summary>
    Private Sub 转化墙ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化墙ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.CAD)
        Dim frm As New WallForm
        frm.Owner = Me
        frm.Init(ReckonObj.CadObj, ReckonObj, TreeCADLayer)
        frm.ShowDialog()
        If frm.Isclose Then
            frm.Dispose()
        End If
    End Sub

    Private Sub 转化门窗洞ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 转化门窗洞ToolStripMenuItem.Click
        SetNoneState()
        ReckonObj.SetComponentMode(ComponentType.MCDChangle)
    End Sub
    Private Sub btnfindOverGraphy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripbtnfindOverGraphy.Click
        ReckonObj.SetComponentMode(ComponentType.GraphyOver)
    End Sub
    ''' <summary>
    ''' Repairs the project database in g_Projectdb in one call.
    ''' </summary>
    Private Sub BtnrePair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnrePair.Click
        RePairClass.RePairProject(g_Projectdb)
    End Sub

    Private Sub MenuItemqzqcz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemqzqcz.Click
        Dim frm As New qzqsetdlg
        frm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Checks and saves a node rename. During this event the node's Text still holds the old name,
    ''' so it serves as the WHERE value. e.Label is Nothing when the edit was cancelled.
    ''' </summary>
    Private Sub TreeCADLayer_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeCADLayer.AfterLabelEdit
        If e.Label Is Nothing Then Exit Sub
        If TreeCADLayer.SelectedNode Is Nothing Then Exit Sub
        If TreeCADLayer.SelectedNode.Level = 0 Then Exit Sub



        If TreeCADLayer.SelectedNode.Level = 1 Then

            ' A file name already present in prj_layer_cad is refused. CancelEdit restores the old
            ' label and no table changes.
            If isHaveFileName(e.Label) Then
                e.CancelEdit = True
                Exit Sub
            End If
            ' Both tables are renamed, so the layer rows and the order rows keep matching by file
            ' name.
            Update_prj_layer_cad(TreeCADLayer.SelectedNode.Text, e.Label)

            Update_prj_layerCAD_set(TreeCADLayer.SelectedNode.Text, e.Label)

        ElseIf TreeCADLayer.SelectedNode.Level = 2 Then
            Dim parentNode As TreeNode
            parentNode = TreeCADLayer.SelectedNode.Parent
            '判断文件里的图层改名有没有重复
            If isHaveFileName(parentNode.Text, e.Label) Then
                e.CancelEdit = True
                Exit Sub
            End If
            Update_prj_layer_cad(parentNode.Text, TreeCADLayer.SelectedNode.Text, e.Label)

            Update_prj_layerCAD_set(parentNode.Text, TreeCADLayer.SelectedNode.Text, e.Label)


        End If
    End Sub
    ''' <summary>
    ''' Renames a file across all of its layer rows. newFileName is ByRef but only read.
    ''' </summary>
    Private Sub Update_prj_layer_cad(ByVal filename As String, ByRef newFileName As String)
        Dim sqlstr As String = "update prj_layer_cad set fileName =? where fileName=?"

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(newFileName, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)

        dbData.ExecSQLPara(sqlstr, True, "更新CAD图层出错")
    End Sub
    Private Sub Update_prj_layerCAD_set(ByVal filename As String, ByRef newFileName As String)
        Dim sqlstr As String = "update prj_layerCAD_set set fileName =? where fileName=?"

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(newFileName, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)

        dbData.ExecSQLPara(sqlstr, True, "更新CAD图层出错")
    End Sub
    ''' <summary>
    ''' Renames one layer inside one file; the old layer name limits the update to that row.
    ''' </summary>
    Private Sub Update_prj_layer_cad(ByVal filename As String, ByVal layername As String, ByVal newLayername As String)
        Dim sqlstr As String = "update prj_layer_cad set layername =? where fileName=? and layername =?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(newLayername, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(layername, Nothing, Nothing, Nothing)

        dbData.ExecSQLPara(sqlstr, True, "更新CAD图层出错")
    End Sub
    Private Sub Update_prj_layerCAD_set(ByVal filename As String, ByVal layername As String, ByVal newLayername As String)
        Dim sqlstr As String = "update prj_layerCAD_set set layername =? where fileName=? and layername =?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(newLayername, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(layername, Nothing, Nothing, Nothing)

        dbData.ExecSQLPara(sqlstr, True, "更新CAD图层出错")
    End Sub
    ''' <summary>
    ''' True when any layer row has this file name. A failed query counts as not found, so the
    ''' rename then goes ahead.
    ''' </summary>
    Private Function isHaveFileName(ByVal filename As String) As Boolean
        Dim sqlstr As String = "select * from prj_layer_cad where filename=?"
        Dim ds As DataSet = Nothing

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)

        If Not dbData.QueryInterfacePara(sqlstr, ds, "查询CAD图层出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' True when the file already has a layer with this name; a failed query likewise counts as not
    ''' found.
    ''' </summary>
    Private Function isHaveFileName(ByVal filename As String, ByVal layerename As String) As Boolean
        Dim sqlstr As String = "select * from prj_layer_cad where filename=? and layername =?"
        Dim ds As DataSet = Nothing

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
        dbData.SqlParameters.Add(layerename, Nothing, Nothing, Nothing)

        If Not dbData.QueryInterfacePara(sqlstr, ds, "查询CAD图层出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Unlocks the type and class combo boxes and starts the line-break tool, like the union tool
    ''' below.
    ''' </summary>
    Private Sub ToolStripBtnBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnBreak.Click
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True

        ReckonObj.SetComponentMode(ComponentType.LineCPTBreak)

    End Sub

    ''' <summary>
    ''' Clears the active tool, then runs the XML export on the project database.
    ''' </summary>
    Private Sub btnXmlOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXmlOut.Click
        SetNoneState()
        Dim DllAddClass As New DllAddClass
        DllAddClass.LoadXmlOut(dbData)

    End Sub

    Private Sub 导出晨曦计价规则ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出晨曦计价规则ToolStripMenuItem.Click
        btnXmlOut_Click(Nothing, Nothing)
    End Sub


    Private Sub ToolStripBtnLineUnion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnLineUnion.Click
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True
        ReckonObj.SetComponentMode(ComponentType.LineCPTUnion)
    End Sub

    ''' <summary>
    ''' The help file is looked for in the system path. A missing file does nothing, with no
    ''' message.
    ''' </summary>
    Private Sub 操作说明文档ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHelpchm.Click
        Dim url As String = SysPath & "\晨曦三维操作说明.chm"
        If File.Exists(url) Then
            Help.ShowHelp(Me, url)
        End If

    End Sub

    Private Sub mnupLive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnupLive.Click
        ' Starts the external program minimized with focus and does not wait for it to finish.
        Shell("uplive.exe", AppWinStyle.MinimizedFocus)
    End Sub
    Private Sub OutShouGaoXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutShouGaoXML.Click
        SetNoneState()
        Dim DllAddClass As New DllAddClass
        DllAddClass.LoadShouGaoOut(dbData)

    End Sub

    ''' <summary>
    ''' Toggles the left panel and keeps the toggle button on the visible side. Adding the button to
    ''' the other panel's Controls moves it there from its old parent. Its dock side and arrow
    ''' cursor point to where the next click will move the splitter, and the menu check mark is
    ''' flipped each time to follow.
    ''' </summary>
    Private Sub BtnGjControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGjControl.Click
        mniViewFunc.Checked = Not mniViewFunc.Checked
        If SplBigContainer.Panel1Collapsed Then
            SplBigContainer.Panel1Collapsed = False
            BtnGjControl.Cursor = Cursors.PanWest
            BtnGjControl.Dock = DockStyle.Right
            SplBigContainer.Panel1.Controls.Add(BtnGjControl)
        Else
            SplBigContainer.Panel1Collapsed = True
            BtnGjControl.Cursor = Cursors.PanEast
            BtnGjControl.Dock = DockStyle.Left
            SplBigContainer.Panel2.Controls.Add(BtnGjControl)
        End If
    End Sub
#End Region
End Class
