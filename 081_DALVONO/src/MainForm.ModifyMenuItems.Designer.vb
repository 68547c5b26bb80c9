Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnProper As System.Windows.Forms.Button
    Friend WithEvents BtnView As System.Windows.Forms.Button
    Friend WithEvents btnCADRotate As System.Windows.Forms.ToolStripButton
    Friend WithEvents tqdtz As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnPreFloorVisible As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGJCalc As System.Windows.Forms.ToolStripButton
    Friend WithEvents 福建2017年定额说明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripBtnCalAdust As System.Windows.Forms.ToolStripButton
    Friend WithEvents Btnycxs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBtnLKD As System.Windows.Forms.ToolStripButton
    Friend WithEvents 节点手算ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出晨曦计价格式ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出晨曦08手稿ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 楼层复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 跨层复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 工程合并ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重复构件查找ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 前一层显示控制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 构件查找ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 构件更换ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 单构件查量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 局部查量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 高度调整ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 随板调高ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 构件修改ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打断ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 连通ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 伸缩ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 移动ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 对齐ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 镜像ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 辅助线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 尺寸标注ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 柱墙随基础顶ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 随满堂基高ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 柱随下层柱墙顶ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 砼强度调整ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 旋转ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 查看属性ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 冻结图层ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn3DRotate As System.Windows.Forms.ToolStripButton
End Class
