' Handles the main form's toolbar buttons and menu items for editing and querying components. Most
' handlers either switch ReckonObj into a ComponentType mode through SetComponentMode, or forward
' to another click handler with Nothing arguments, so a menu item and its toolbar button share one
' implementation. Two toggle buttons collapse or expand a split-container panel and move
' themselves to whichever panel stays visible. Opening the layer panel builds three layer managers
' from CadObj and dbData, and closing it drops them. The remaining handlers open dialogs or a help
' file.
Imports sqlDB
Imports ComponentLib
Imports System.IO
Imports CPT3D
Imports Func
Imports ComponentProper
Imports CadLib
Imports CPTCalc
Imports SolvoTixLib
Imports System.Data.SqlServerCe


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


 
    '查看属性设置
    Private Sub BtnProper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProper.Click
        ' The menu item's check state is flipped on every click. It stays in step with the panel
        ' only if both start out agreeing.
        mniViewAttribute.Checked = Not mniViewAttribute.Checked
        ' When the panel is collapsed, it is expanded and the button is moved into it, docked
        ' right, with a west-pointing cursor. Adding a control to another Controls collection
        ' takes it out of its previous parent, so the button is never in two places.
        If SplMidContainer.Panel1Collapsed Then
            SplMidContainer.Panel1Collapsed = False
            Me.BtnProper.Cursor = Cursors.PanWest
            Me.BtnProper.Dock = DockStyle.Right
            SplMidContainer.Panel1.Controls.Add(BtnProper)
        Else
            ' Collapsing Panel1 hides everything inside it. The button therefore moves to Panel2,
            ' docked left, so it stays clickable and the panel can be reopened.
            SplMidContainer.Panel1Collapsed = True
            Me.BtnProper.Cursor = Cursors.PanEast
            Me.BtnProper.Dock = DockStyle.Left
            SplMidContainer.Panel2.Controls.Add(BtnProper)
        End If
    End Sub


    '查看图层
    Private Sub BtnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnView.Click
        mniViewLayer.Checked = Not mniViewLayer.Checked
        If pnlAttribute.Panel1Collapsed Then
            pnlAttribute.Panel1Collapsed = False
            Me.BtnView.Cursor = Cursors.PanWest
            Me.BtnView.Dock = DockStyle.Right
            pnlAttribute.Panel1.Controls.Add(BtnView)

            ' Each time the panel opens, fresh managers are created and given CadObj and dbData
            ' before LayerLoad runs. LayerObj also receives combofloor's current text, so its tree
            ' reflects the floor selected at the moment the panel opens.
            LayerObj = New LayerClass
            LayerObj.CadObj = CadObj
            LayerObj.dbData = dbData
            LayerObj.LayerLoad(TreeLayer, combofloor.Text)

            ' The 3D and CAD layer trees are loaded without a floor argument, unlike TreeLayer
            ' above.
            Layer3DObj1 = New Layer3DClass1
            Layer3DObj1.CadObj = CadObj
            Layer3DObj1.dbData = dbData
            Layer3DObj1.LayerLoad(TreeLayer3D)

            LayerCAD = New LayerCADClass
            LayerCAD.CadObj = CadObj
            LayerCAD.dbData = dbData
            LayerCAD.LayerLoad(TreeCADLayer)
        Else
            pnlAttribute.Panel1Collapsed = True
            Me.BtnView.Cursor = Cursors.PanEast
            Me.BtnView.Dock = DockStyle.Left
            pnlAttribute.Panel2.Controls.Add(BtnView)
            pnlAttribute.Panel1Collapsed = True

            ' The managers are released on close, so the next open rebuilds them. Any use of these
            ' fields while the panel is hidden finds Nothing.
            LayerObj = Nothing   '图层管理
            Layer3DObj1 = Nothing  '三维图层管理
            LayerCAD = Nothing
        End If

    End Sub

    '旋转
    Private Sub btnCADRotate_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCADRotate.Click
        ' This only sets ReckonObj's mode. No component is rotated inside this handler.
        ReckonObj.SetComponentMode(ComponentType.Rotate)

    End Sub

    Private Sub BtnSigleCPTVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The type and class combo boxes of CtlProper are enabled before YCXS mode is entered.
        CtlProper.ComboType.Enabled = True
        CtlProper.ComboClass.Enabled = True


        ReckonObj.SetComponentMode(ComponentType.YCXS)

    End Sub

    Private Sub tztqd_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tqdtz.Click
        '单构件砼强度
        ReckonObj.SetComponentMode(ComponentType.TQDTZ)

    End Sub

    Private Sub BtnPreFloorVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPreFloorVisible.Click
        ' Init is called before Show because the form's Load handler, which runs on Show, reads
        ' the floor text passed here. Show is non-modal, so the main form stays usable, and each
        ' call opens a new window.
        Dim myform As New PreFloorNumVisible
        myform.Init(CadObj, dbData, combofloor.Text)
        myform.Show()

    End Sub
    Private Sub btnGJCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGJCalc.Click
    End Sub


    Private Sub 福建2005年定额说明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 福建2017年定额说明ToolStripMenuItem.Click
        ' The help file is looked up under PubProc.SysPath. If it is missing, the click does
        ' nothing and shows no message.
        Dim fileName As String = PubProc.SysPath + "\福建2017年定额说明.chm"
        If File.Exists(fileName) Then
            Help.ShowHelp(Me, fileName)
        End If
    End Sub
    Private Sub ToolStripBtnCalAdust_Click(sender As Object, e As EventArgs) Handles ToolStripBtnCalAdust.Click
        ' CalcRule is shown modally, and its DialogResult is not read.
        Dim dlg As New CalcRule
        dlg.ShowDialog()
    End Sub


    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripBtnLKD.Click
        ' This enters GirderKD mode, in the same way as the other mode buttons.
        ReckonObj.SetComponentMode(ComponentType.GirderKD)
    End Sub


    Private Sub nbiTools3_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles nbiTools3.ItemClicked
    End Sub

    Private Sub 节点手算ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 节点手算ToolStripMenuItem.Click
        ' From here on, menu handlers call the matching button handler with Nothing for both
        ' sender and e. Those target handlers must therefore not read their arguments.
        BtnFormula_Click(Nothing, Nothing)
    End Sub

    Private Sub 导出晨曦计价格式ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出晨曦计价格式ToolStripMenuItem.Click
        btnXmlOut_Click(Nothing, Nothing)
    End Sub

    Private Sub 导出晨曦08手稿ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出晨曦08手稿ToolStripMenuItem.Click
        OutShouGaoXML_Click(Nothing, Nothing)
    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        Me.ToolStripBtnDel_Click(Nothing, Nothing)
    End Sub

    Private Sub 伸缩ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 伸缩ToolStripMenuItem.Click
        BtnCPTSC_Click(Nothing, Nothing)
    End Sub

    Private Sub 移动ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 移动ToolStripMenuItem.Click
        ToolStripBtnMoveCPT_Click(Nothing, Nothing)
    End Sub

    Private Sub 对齐ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 对齐ToolStripMenuItem.Click
        BtnZLQdq_Click(Nothing, Nothing)
    End Sub

    Private Sub 复制ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem1.Click
        BtnAreaCopy_Click(Nothing, Nothing)
    End Sub

    Private Sub 打断ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 打断ToolStripMenuItem1.Click
        ToolStripBtnBreak_Click(Nothing, Nothing)
    End Sub


    Private Sub 连通ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 连通ToolStripMenuItem1.Click
        ToolStripBtnLineUnion_Click(Nothing, Nothing)
    End Sub

    Private Sub 旋转ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 旋转ToolStripMenuItem.Click
        ' The menu reuses the toolbar rotate handler, so both paths end in ComponentType.Rotate.
        btnCADRotate_Click_1(Nothing, Nothing)
    End Sub

    Private Sub 楼层复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 楼层复制ToolStripMenuItem.Click
        Btncopyfloor_Click(Nothing, Nothing)
    End Sub

    Private Sub 跨层复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 跨层复制ToolStripMenuItem.Click
        ToolStripBtnAreaCopy_Click(Nothing, Nothing)
    End Sub

    Private Sub 工程合并ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 工程合并ToolStripMenuItem.Click
        BtnPrjUnion_Click_1(Nothing, Nothing)
    End Sub


    Private Sub 重复构件查找ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 重复构件查找ToolStripMenuItem.Click
        btnfindOverGraphy_Click(Nothing, Nothing)
    End Sub

    Private Sub 前一层显示控制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 前一层显示控制ToolStripMenuItem.Click
        ' Like the toolbar button, each click creates a separate PreFloorNumVisible window.
        BtnPreFloorVisible_Click(Nothing, Nothing)
    End Sub

    Private Sub 构件查找ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 构件查找ToolStripMenuItem.Click
        ToolStripbtnCPTfind_Click(Nothing, Nothing)
    End Sub

    Private Sub 构件更换ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 构件更换ToolStripMenuItem.Click
        ToolStripBtnReName_Click(Nothing, Nothing)
    End Sub

    Private Sub 高度调整ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 高度调整ToolStripMenuItem.Click
        ToolStripBtnComHeight_Click(Nothing, Nothing)
    End Sub

    Private Sub 随板调高ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 随板调高ToolStripMenuItem.Click
        BtnReBoardH_Click(Nothing, Nothing)
    End Sub


    Private Sub 镜像ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 镜像ToolStripMenuItem.Click
        toolbtnJX_Click(Nothing, Nothing)
    End Sub

    Private Sub 辅助线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 辅助线ToolStripMenuItem.Click
        ToolStripBtnFZX_Click(Nothing, Nothing)
    End Sub

    Private Sub 尺寸标注ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 尺寸标注ToolStripMenuItem.Click
        ToolStripbtnSizeLen_Click(Nothing, Nothing)
    End Sub

    Private Sub 柱墙随基础顶ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 柱墙随基础顶ToolStripMenuItem.Click
        btnzqsjd_Click(Nothing, Nothing)
    End Sub

    Private Sub 随满堂基高ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 随满堂基高ToolStripMenuItem.Click
        BtnReMTJH_Click(Nothing, Nothing)
    End Sub


    Private Sub 柱随下层柱墙顶ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 柱随下层柱墙顶ToolStripMenuItem.Click

        ToolStripBtnZQszqd_Click(Nothing, Nothing)
    End Sub

    Private Sub 砼强度调整ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 砼强度调整ToolStripMenuItem.Click
        ' This goes through tztqd_ButtonClick and so enters TQDTZ mode.
        tztqd_ButtonClick(Nothing, Nothing)
    End Sub

    Private Sub 单构件查量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 单构件查量ToolStripMenuItem.Click
        BtnCPTcal_Click(Nothing, Nothing)
    End Sub

    Private Sub 局部查量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 局部查量ToolStripMenuItem.Click
        btnSomeCalc_Click(Nothing, Nothing)
    End Sub


    Private Sub 查看属性ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查看属性ToolStripMenuItem.Click
        ' The last few menu items set a ReckonObj mode directly instead of forwarding to a button
        ' handler.
        ReckonObj.SetComponentMode(ComponentType.CKGJSX)
    End Sub

    Private Sub 冻结图层ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 冻结图层ToolStripMenuItem.Click
        ReckonObj.SetComponentMode(ComponentType.DJCADLay)
    End Sub


    Private Sub btn3DRotate_Click(sender As Object, e As EventArgs) Handles btn3DRotate.Click
        ' CAD3DRotate is a mode of its own, separate from the ComponentType.Rotate mode used by
        ' btnCADRotate.
        ReckonObj.SetComponentMode(ComponentType.CAD3DRotate)
    End Sub
End Class
