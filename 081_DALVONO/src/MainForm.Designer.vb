Partial Class MainForm
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.pmnProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniNewProj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniOpenProj = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniProjInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnifloorcopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.导出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出晨曦计价规则ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniQuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.pmnView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniViewFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniViewAttribute = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniViewLayer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mniStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniFD = New System.Windows.Forms.ToolStripMenuItem()
        Me.minSX = New System.Windows.Forms.ToolStripMenuItem()
        Me.pmnAxes = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnAxesLineAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAsexLineDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesLineMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesLineRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAxesLineRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.轴网线延长ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.视图VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnBace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnDrawTJ = New System.Windows.Forms.ToolStripMenuItem()
        Me.独基承台ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.独基承台偏心ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.独基承台转角ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布满堂基ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制基础梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制墙ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.生成墙ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnOffWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnCopyWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制弧形墙弦加半径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制弧形墙三点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.电梯进壁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnDoor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnSetMCD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnMidSetMCD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAutoBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置斜板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置楼梯ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制弧形板ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.板边线偏移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnPole = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnDrawPole = New System.Windows.Forms.ToolStripMenuItem()
        Me.自动布置构造柱ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnCreatePole = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnConnerSetPole = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnOffSetPole = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnManyOffSetPole = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnGirder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnDrawGirder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnCreateGirder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnOffGirder = New System.Windows.Forms.ToolStripMenuItem()
        Me.弧形梁三点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.弧形梁弦加半径ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnDecorate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAreaRoomDeco = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnOutWallDeco = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnLayWallDeco = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnLayPoleDeco = New System.Windows.Forms.ToolStripMenuItem()
        Me.梁侧装饰ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制装饰ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.楼地面ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.天棚ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.屋面装饰ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.屋面变斜ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.屋面起卷ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.踢脚线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.圈反过梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置圈梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置反梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置过梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.自动布置过梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.过梁搁置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置窗台ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.窗台搁置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnSporadic = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnTY = New System.Windows.Forms.ToolStripMenuItem()
        Me.生成建筑面积ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.建筑面积系数调整ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.布置平整场地ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.分割建筑面积ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制外脚手架ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制建筑面积ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.外墙脚手架系数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnVolume = New System.Windows.Forms.ToolStripMenuItem()
        Me.编辑EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.楼层复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.跨层复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.工程合并ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重复构件查找ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.前一层显示控制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.构件查找ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.构件更换ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.高度调整ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.随板调高ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.构件修改ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.打断ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.连通ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.伸缩ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移动ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.对齐ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.旋转ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.镜像ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.辅助线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.尺寸标注ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.柱墙随基础顶ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.随满堂基高ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.柱随下层柱墙顶ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.砼强度调整ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查看属性ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.冻结图层ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.构件绘制PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniShowProper = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemShowByPaper = New System.Windows.Forms.ToolStripMenuItem()
        Me.三维显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.区域三维ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.三维退出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.按图纸显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.轴线显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.报表RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.报表ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清除计算结果ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.节点手算ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出晨曦计价格式ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导出晨曦08手稿ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.计算CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.工程量计算ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.单构件查量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.局部查量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.工具ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniReDo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniSelectTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniFocusCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniAxisCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniLineCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniCrossCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniMidPtCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mniNorPtCap = New System.Windows.Forms.ToolStripMenuItem()
        Me.自动保存备份设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemqzqcz = New System.Windows.Forms.ToolStripMenuItem()
        Me.CAD导入转换ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入CAD文件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化轴网ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转换柱ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化基础梁ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化表ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemDLJC = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化墙ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.转化门窗洞ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pmnHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemHelpchm = New System.Windows.Forms.ToolStripMenuItem()
        Me.福建2017年定额说明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pmnuplive = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnupLive = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainStatus = New System.Windows.Forms.StatusStrip()
        Me.stsProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.stsFocus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsAxis = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsLine = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsCross = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsMidPt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsNorPt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsNumtip = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLblFloorInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ContextMenuCADLayer = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.重命名ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemMoveUP = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.nbiTools2 = New System.Windows.Forms.ToolStrip()
        Me.ComboPaperType = New System.Windows.Forms.ToolStripComboBox()
        Me.combofloor = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtX = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtY = New System.Windows.Forms.ToolStripTextBox()
        Me.nbiTools = New System.Windows.Forms.ToolStrip()
        Me.ToolStripbtnCPTfind = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnReName = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnComHeight = New System.Windows.Forms.ToolStripButton()
        Me.BtnReBoardH = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnAreaCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnBreak = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnLineUnion = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnMoveCPT = New System.Windows.Forms.ToolStripButton()
        Me.btnCADRotate = New System.Windows.Forms.ToolStripButton()
        Me.BtnCPTSC = New System.Windows.Forms.ToolStripButton()
        Me.BtnZLQdq = New System.Windows.Forms.ToolStripButton()
        Me.toolbtnJX = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnFZX = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripbtnSizeLen = New System.Windows.Forms.ToolStripButton()
        Me.btnzqsjd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnrePair = New System.Windows.Forms.ToolStripButton()
        Me.BtnCheck = New System.Windows.Forms.ToolStripButton()
        Me.BtnReMTJH = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnZQszqd = New System.Windows.Forms.ToolStripButton()
        Me.tqdtz = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnCalAdust = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnLKD = New System.Windows.Forms.ToolStripButton()
        Me.nbiTools3 = New System.Windows.Forms.ToolStrip()
        Me.ToolBtnNew = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnOpen = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolBtnSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnProper = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnFormula = New System.Windows.Forms.ToolStripButton()
        Me.ToolBtnJsjPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolBtnLayer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnReView = New System.Windows.Forms.ToolStripButton()
        Me.btn3DRotate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtn3DView = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnAreaCPT3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnCadOut = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripBtnCPTcal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnSingleCPTcal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripbtnSomeCalc = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.Btncopyfloor = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripBtnAreaCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnPrjUnion = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripbtnfindOverGraphy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripbtnDeleWallcloseLine = New System.Windows.Forms.ToolStripButton()
        Me.toolbtnColorChang = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripbtnAreaCollation = New System.Windows.Forms.ToolStripButton()
        Me.btnXmlOut = New System.Windows.Forms.ToolStripButton()
        Me.OutShouGaoXML = New System.Windows.Forms.ToolStripButton()
        Me.BtnPreFloorVisible = New System.Windows.Forms.ToolStripButton()
        Me.btnGJCalc = New System.Windows.Forms.ToolStripButton()
        Me.Btnycxs = New System.Windows.Forms.ToolStripButton()
        Me.SplBar = New System.Windows.Forms.Splitter()
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.imageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuDrawWall = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LineWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArcWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerSave = New System.Windows.Forms.Timer(Me.components)
        Me.TimerBF = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.SplBigContainer = New System.Windows.Forms.SplitContainer()
        Me.BtnGjControl = New System.Windows.Forms.Button()
        Me.GjControl1 = New DALVONO.GjControl()
        Me.SplMidContainer = New System.Windows.Forms.SplitContainer()
        Me.BtnProper = New System.Windows.Forms.Button()
        Me.CtlProper = New ComponentLib.UserCtlProper()
        Me.pnlAttribute = New System.Windows.Forms.SplitContainer()
        Me.pnlLayer = New System.Windows.Forms.Panel()
        Me.BtnView = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.Tablayer = New System.Windows.Forms.TabControl()
        Me.PagePM = New System.Windows.Forms.TabPage()
        Me.TreeLayer = New System.Windows.Forms.TreeView()
        Me.PageSW = New System.Windows.Forms.TabPage()
        Me.TreeLayer3D = New System.Windows.Forms.TreeView()
        Me.PageCAD = New System.Windows.Forms.TabPage()
        Me.TreeCADLayer = New System.Windows.Forms.TreeView()
        Me.pnlDraw = New System.Windows.Forms.Panel()
        Me.MainMenu.SuspendLayout()
        Me.MainStatus.SuspendLayout()
        Me.ContextMenuCADLayer.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.nbiTools2.SuspendLayout()
        Me.nbiTools.SuspendLayout()
        Me.nbiTools3.SuspendLayout()
        CType(Me.SplBigContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplBigContainer.Panel1.SuspendLayout()
        Me.SplBigContainer.Panel2.SuspendLayout()
        Me.SplBigContainer.SuspendLayout()
        CType(Me.SplMidContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplMidContainer.Panel1.SuspendLayout()
        Me.SplMidContainer.Panel2.SuspendLayout()
        Me.SplMidContainer.SuspendLayout()
        CType(Me.pnlAttribute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAttribute.Panel1.SuspendLayout()
        Me.pnlAttribute.Panel2.SuspendLayout()
        Me.pnlAttribute.SuspendLayout()
        Me.pnlLayer.SuspendLayout()
        Me.Tablayer.SuspendLayout()
        Me.PagePM.SuspendLayout()
        Me.PageSW.SuspendLayout()
        Me.PageCAD.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.BackColor = System.Drawing.SystemColors.Control
        Me.MainMenu.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pmnProject, Me.pmnView, Me.pmnAxes, Me.视图VToolStripMenuItem, Me.编辑EToolStripMenuItem, Me.构件绘制PToolStripMenuItem, Me.MenuItemShowByPaper, Me.报表RToolStripMenuItem, Me.计算CToolStripMenuItem, Me.工具ToolStripMenuItem, Me.CAD导入转换ToolStripMenuItem, Me.pmnHelp, Me.pmnuplive})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.MainMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MainMenu.Size = New System.Drawing.Size(1708, 25)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Text = "MenuStrip1"
        '
        'pmnProject
        '
        Me.pmnProject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniNewProj, Me.mniOpenProj, Me.ToolStripSeparator2, Me.mniProjInfo, Me.ToolStripMenuItem2, Me.mnifloorcopy, Me.mniSave, Me.mniSaveAs, Me.ToolStripMenuItem3, Me.导出ToolStripMenuItem, Me.ToolStripSeparator13, Me.mniQuit})
        Me.pmnProject.Name = "pmnProject"
        Me.pmnProject.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.pmnProject.Size = New System.Drawing.Size(58, 21)
        Me.pmnProject.Text = "工程(&F)"
        '
        'mniNewProj
        '
        Me.mniNewProj.Image = CType(resources.GetObject("mniNewProj.Image"), System.Drawing.Image)
        Me.mniNewProj.Name = "mniNewProj"
        Me.mniNewProj.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mniNewProj.Size = New System.Drawing.Size(189, 22)
        Me.mniNewProj.Text = "新建工程(&N)"
        '
        'mniOpenProj
        '
        Me.mniOpenProj.Image = CType(resources.GetObject("mniOpenProj.Image"), System.Drawing.Image)
        Me.mniOpenProj.Name = "mniOpenProj"
        Me.mniOpenProj.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mniOpenProj.Size = New System.Drawing.Size(189, 22)
        Me.mniOpenProj.Text = "打开工程(&O)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(186, 6)
        '
        'mniProjInfo
        '
        Me.mniProjInfo.Image = CType(resources.GetObject("mniProjInfo.Image"), System.Drawing.Image)
        Me.mniProjInfo.Name = "mniProjInfo"
        Me.mniProjInfo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mniProjInfo.Size = New System.Drawing.Size(189, 22)
        Me.mniProjInfo.Text = "工程设置(&P)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(186, 6)
        '
        'mnifloorcopy
        '
        Me.mnifloorcopy.Image = CType(resources.GetObject("mnifloorcopy.Image"), System.Drawing.Image)
        Me.mnifloorcopy.Name = "mnifloorcopy"
        Me.mnifloorcopy.Size = New System.Drawing.Size(189, 22)
        Me.mnifloorcopy.Text = "楼层复制(&C)"
        '
        'mniSave
        '
        Me.mniSave.Image = CType(resources.GetObject("mniSave.Image"), System.Drawing.Image)
        Me.mniSave.Name = "mniSave"
        Me.mniSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mniSave.Size = New System.Drawing.Size(189, 22)
        Me.mniSave.Text = "保存(&S)"
        '
        'mniSaveAs
        '
        Me.mniSaveAs.Image = CType(resources.GetObject("mniSaveAs.Image"), System.Drawing.Image)
        Me.mniSaveAs.Name = "mniSaveAs"
        Me.mniSaveAs.Size = New System.Drawing.Size(189, 22)
        Me.mniSaveAs.Text = "另存为(&A)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(186, 6)
        '
        '导出ToolStripMenuItem
        '
        Me.导出ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导出晨曦计价规则ToolStripMenuItem})
        Me.导出ToolStripMenuItem.Image = CType(resources.GetObject("导出ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.导出ToolStripMenuItem.Name = "导出ToolStripMenuItem"
        Me.导出ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
        Me.导出ToolStripMenuItem.Text = "导出"
        '
        '导出晨曦计价规则ToolStripMenuItem
        '
        Me.导出晨曦计价规则ToolStripMenuItem.Image = CType(resources.GetObject("导出晨曦计价规则ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.导出晨曦计价规则ToolStripMenuItem.Name = "导出晨曦计价规则ToolStripMenuItem"
        Me.导出晨曦计价规则ToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.导出晨曦计价规则ToolStripMenuItem.Text = "导出晨曦计价格式文件"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(186, 6)
        '
        'mniQuit
        '
        Me.mniQuit.Image = CType(resources.GetObject("mniQuit.Image"), System.Drawing.Image)
        Me.mniQuit.Name = "mniQuit"
        Me.mniQuit.Size = New System.Drawing.Size(189, 22)
        Me.mniQuit.Text = "退出系统(&Q)"
        '
        'pmnView
        '
        Me.pmnView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniViewFunc, Me.mniViewAttribute, Me.ToolStripMenuItem12, Me.mniViewLayer, Me.ToolStripMenuItem7, Me.mniStatus, Me.mniFD, Me.minSX})
        Me.pmnView.Name = "pmnView"
        Me.pmnView.Size = New System.Drawing.Size(60, 21)
        Me.pmnView.Text = "视图(&V)"
        '
        'mniViewFunc
        '
        Me.mniViewFunc.Checked = True
        Me.mniViewFunc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniViewFunc.Name = "mniViewFunc"
        Me.mniViewFunc.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mniViewFunc.Size = New System.Drawing.Size(181, 22)
        Me.mniViewFunc.Text = "功能窗口(&F)"
        '
        'mniViewAttribute
        '
        Me.mniViewAttribute.Checked = True
        Me.mniViewAttribute.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniViewAttribute.Name = "mniViewAttribute"
        Me.mniViewAttribute.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mniViewAttribute.Size = New System.Drawing.Size(181, 22)
        Me.mniViewAttribute.Text = "属性窗口"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(178, 6)
        '
        'mniViewLayer
        '
        Me.mniViewLayer.Checked = True
        Me.mniViewLayer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniViewLayer.Name = "mniViewLayer"
        Me.mniViewLayer.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mniViewLayer.Size = New System.Drawing.Size(181, 22)
        Me.mniViewLayer.Text = "图层管理(&P)"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(178, 6)
        '
        'mniStatus
        '
        Me.mniStatus.Checked = True
        Me.mniStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniStatus.Name = "mniStatus"
        Me.mniStatus.Size = New System.Drawing.Size(181, 22)
        Me.mniStatus.Text = "状态栏(&S)"
        '
        'mniFD
        '
        Me.mniFD.Name = "mniFD"
        Me.mniFD.Size = New System.Drawing.Size(181, 22)
        Me.mniFD.Text = "放大(&I)"
        '
        'minSX
        '
        Me.minSX.Name = "minSX"
        Me.minSX.Size = New System.Drawing.Size(181, 22)
        Me.minSX.Text = "缩小(&O)"
        '
        'pmnAxes
        '
        Me.pmnAxes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnAxesAdd, Me.mnAxesMove, Me.mnAxesDel, Me.ToolStripMenuItem13, Me.mnAxesLineAdd, Me.mnAsexLineDel, Me.mnAxesLineMove, Me.mnAxesLineRotate, Me.mnAxesLineRename, Me.ToolStripMenuItem15, Me.轴网线延长ToolStripMenuItem})
        Me.pmnAxes.Name = "pmnAxes"
        Me.pmnAxes.Size = New System.Drawing.Size(60, 21)
        Me.pmnAxes.Text = "轴网(&A)"
        '
        'mnAxesAdd
        '
        Me.mnAxesAdd.Image = CType(resources.GetObject("mnAxesAdd.Image"), System.Drawing.Image)
        Me.mnAxesAdd.Name = "mnAxesAdd"
        Me.mnAxesAdd.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesAdd.Text = "绘制轴网"
        '
        'mnAxesMove
        '
        Me.mnAxesMove.Image = CType(resources.GetObject("mnAxesMove.Image"), System.Drawing.Image)
        Me.mnAxesMove.Name = "mnAxesMove"
        Me.mnAxesMove.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesMove.Text = "移动轴网"
        '
        'mnAxesDel
        '
        Me.mnAxesDel.Image = CType(resources.GetObject("mnAxesDel.Image"), System.Drawing.Image)
        Me.mnAxesDel.Name = "mnAxesDel"
        Me.mnAxesDel.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesDel.Text = "删除轴网"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(121, 6)
        '
        'mnAxesLineAdd
        '
        Me.mnAxesLineAdd.Image = CType(resources.GetObject("mnAxesLineAdd.Image"), System.Drawing.Image)
        Me.mnAxesLineAdd.Name = "mnAxesLineAdd"
        Me.mnAxesLineAdd.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesLineAdd.Text = "增加轴线"
        '
        'mnAsexLineDel
        '
        Me.mnAsexLineDel.Image = CType(resources.GetObject("mnAsexLineDel.Image"), System.Drawing.Image)
        Me.mnAsexLineDel.Name = "mnAsexLineDel"
        Me.mnAsexLineDel.Size = New System.Drawing.Size(124, 22)
        Me.mnAsexLineDel.Text = "删除轴线"
        '
        'mnAxesLineMove
        '
        Me.mnAxesLineMove.Image = CType(resources.GetObject("mnAxesLineMove.Image"), System.Drawing.Image)
        Me.mnAxesLineMove.Name = "mnAxesLineMove"
        Me.mnAxesLineMove.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesLineMove.Text = "偏移轴线"
        '
        'mnAxesLineRotate
        '
        Me.mnAxesLineRotate.Image = CType(resources.GetObject("mnAxesLineRotate.Image"), System.Drawing.Image)
        Me.mnAxesLineRotate.Name = "mnAxesLineRotate"
        Me.mnAxesLineRotate.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesLineRotate.Text = "旋转轴线"
        '
        'mnAxesLineRename
        '
        Me.mnAxesLineRename.Image = CType(resources.GetObject("mnAxesLineRename.Image"), System.Drawing.Image)
        Me.mnAxesLineRename.Name = "mnAxesLineRename"
        Me.mnAxesLineRename.Size = New System.Drawing.Size(124, 22)
        Me.mnAxesLineRename.Text = "更换轴名"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(121, 6)
        '
        '轴网线延长ToolStripMenuItem
        '
        Me.轴网线延长ToolStripMenuItem.Image = CType(resources.GetObject("轴网线延长ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.轴网线延长ToolStripMenuItem.Name = "轴网线延长ToolStripMenuItem"
        Me.轴网线延长ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.轴网线延长ToolStripMenuItem.Text = "轴线延长"
        '
        '视图VToolStripMenuItem
        '
        Me.视图VToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnBace, Me.ToolStripMenuItem4, Me.mnWall, Me.mnDoor, Me.mnBoard, Me.mnPole, Me.mnGirder, Me.ToolStripMenuItem5, Me.mnDecorate, Me.ToolStripMenuItem14, Me.圈反过梁ToolStripMenuItem, Me.mnSporadic, Me.mnOther})
        Me.视图VToolStripMenuItem.Name = "视图VToolStripMenuItem"
        Me.视图VToolStripMenuItem.Size = New System.Drawing.Size(61, 21)
        Me.视图VToolStripMenuItem.Text = "绘制(&D)"
        Me.视图VToolStripMenuItem.Visible = False
        '
        'mnBace
        '
        Me.mnBace.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnDrawTJ, Me.独基承台ToolStripMenuItem, Me.独基承台偏心ToolStripMenuItem, Me.独基承台转角ToolStripMenuItem, Me.布满堂基ToolStripMenuItem, Me.绘制基础梁ToolStripMenuItem})
        Me.mnBace.Image = CType(resources.GetObject("mnBace.Image"), System.Drawing.Image)
        Me.mnBace.Name = "mnBace"
        Me.mnBace.Size = New System.Drawing.Size(153, 22)
        Me.mnBace.Text = "基础(&B)"
        '
        'mnDrawTJ
        '
        Me.mnDrawTJ.Image = CType(resources.GetObject("mnDrawTJ.Image"), System.Drawing.Image)
        Me.mnDrawTJ.Name = "mnDrawTJ"
        Me.mnDrawTJ.Size = New System.Drawing.Size(148, 22)
        Me.mnDrawTJ.Text = "绘制条基"
        '
        '独基承台ToolStripMenuItem
        '
        Me.独基承台ToolStripMenuItem.Image = CType(resources.GetObject("独基承台ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.独基承台ToolStripMenuItem.Name = "独基承台ToolStripMenuItem"
        Me.独基承台ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.独基承台ToolStripMenuItem.Text = "独基承台"
        '
        '独基承台偏心ToolStripMenuItem
        '
        Me.独基承台偏心ToolStripMenuItem.Image = CType(resources.GetObject("独基承台偏心ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.独基承台偏心ToolStripMenuItem.Name = "独基承台偏心ToolStripMenuItem"
        Me.独基承台偏心ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.独基承台偏心ToolStripMenuItem.Text = "独基承台偏心"
        '
        '独基承台转角ToolStripMenuItem
        '
        Me.独基承台转角ToolStripMenuItem.Image = CType(resources.GetObject("独基承台转角ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.独基承台转角ToolStripMenuItem.Name = "独基承台转角ToolStripMenuItem"
        Me.独基承台转角ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.独基承台转角ToolStripMenuItem.Text = "独基承台转角"
        '
        '布满堂基ToolStripMenuItem
        '
        Me.布满堂基ToolStripMenuItem.Image = CType(resources.GetObject("布满堂基ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布满堂基ToolStripMenuItem.Name = "布满堂基ToolStripMenuItem"
        Me.布满堂基ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.布满堂基ToolStripMenuItem.Text = "布满堂基"
        '
        '绘制基础梁ToolStripMenuItem
        '
        Me.绘制基础梁ToolStripMenuItem.Image = CType(resources.GetObject("绘制基础梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制基础梁ToolStripMenuItem.Name = "绘制基础梁ToolStripMenuItem"
        Me.绘制基础梁ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.绘制基础梁ToolStripMenuItem.Text = "绘制基础梁"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(150, 6)
        '
        'mnWall
        '
        Me.mnWall.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.绘制墙ToolStripMenuItem, Me.生成墙ToolStripMenuItem, Me.mnOffWall, Me.mnCopyWall, Me.绘制弧形墙弦加半径ToolStripMenuItem, Me.绘制弧形墙三点ToolStripMenuItem, Me.电梯进壁ToolStripMenuItem})
        Me.mnWall.Image = CType(resources.GetObject("mnWall.Image"), System.Drawing.Image)
        Me.mnWall.Name = "mnWall"
        Me.mnWall.Size = New System.Drawing.Size(153, 22)
        Me.mnWall.Text = "墙、栏板(&W)"
        '
        '绘制墙ToolStripMenuItem
        '
        Me.绘制墙ToolStripMenuItem.Image = CType(resources.GetObject("绘制墙ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制墙ToolStripMenuItem.Name = "绘制墙ToolStripMenuItem"
        Me.绘制墙ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.绘制墙ToolStripMenuItem.Text = "绘制墙"
        '
        '生成墙ToolStripMenuItem
        '
        Me.生成墙ToolStripMenuItem.Image = CType(resources.GetObject("生成墙ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.生成墙ToolStripMenuItem.Name = "生成墙ToolStripMenuItem"
        Me.生成墙ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.生成墙ToolStripMenuItem.Text = "生成墙"
        '
        'mnOffWall
        '
        Me.mnOffWall.Image = CType(resources.GetObject("mnOffWall.Image"), System.Drawing.Image)
        Me.mnOffWall.Name = "mnOffWall"
        Me.mnOffWall.Size = New System.Drawing.Size(208, 22)
        Me.mnOffWall.Text = "墙偏移"
        '
        'mnCopyWall
        '
        Me.mnCopyWall.Image = CType(resources.GetObject("mnCopyWall.Image"), System.Drawing.Image)
        Me.mnCopyWall.Name = "mnCopyWall"
        Me.mnCopyWall.Size = New System.Drawing.Size(208, 22)
        Me.mnCopyWall.Text = "墙偏移复制"
        '
        '绘制弧形墙弦加半径ToolStripMenuItem
        '
        Me.绘制弧形墙弦加半径ToolStripMenuItem.Image = CType(resources.GetObject("绘制弧形墙弦加半径ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制弧形墙弦加半径ToolStripMenuItem.Name = "绘制弧形墙弦加半径ToolStripMenuItem"
        Me.绘制弧形墙弦加半径ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.绘制弧形墙弦加半径ToolStripMenuItem.Text = "绘制弧形墙（弦加半径）"
        '
        '绘制弧形墙三点ToolStripMenuItem
        '
        Me.绘制弧形墙三点ToolStripMenuItem.Image = CType(resources.GetObject("绘制弧形墙三点ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制弧形墙三点ToolStripMenuItem.Name = "绘制弧形墙三点ToolStripMenuItem"
        Me.绘制弧形墙三点ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.绘制弧形墙三点ToolStripMenuItem.Text = "绘制弧形墙（三点）"
        '
        '电梯进壁ToolStripMenuItem
        '
        Me.电梯进壁ToolStripMenuItem.Image = CType(resources.GetObject("电梯进壁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.电梯进壁ToolStripMenuItem.Name = "电梯进壁ToolStripMenuItem"
        Me.电梯进壁ToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.电梯进壁ToolStripMenuItem.Text = "电梯进壁"
        '
        'mnDoor
        '
        Me.mnDoor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnSetMCD, Me.mnMidSetMCD})
        Me.mnDoor.Image = CType(resources.GetObject("mnDoor.Image"), System.Drawing.Image)
        Me.mnDoor.Name = "mnDoor"
        Me.mnDoor.Size = New System.Drawing.Size(153, 22)
        Me.mnDoor.Text = "门、窗、洞(&D)"
        '
        'mnSetMCD
        '
        Me.mnSetMCD.Image = CType(resources.GetObject("mnSetMCD.Image"), System.Drawing.Image)
        Me.mnSetMCD.Name = "mnSetMCD"
        Me.mnSetMCD.Size = New System.Drawing.Size(148, 22)
        Me.mnSetMCD.Text = "布门窗洞"
        '
        'mnMidSetMCD
        '
        Me.mnMidSetMCD.Image = CType(resources.GetObject("mnMidSetMCD.Image"), System.Drawing.Image)
        Me.mnMidSetMCD.Name = "mnMidSetMCD"
        Me.mnMidSetMCD.Size = New System.Drawing.Size(148, 22)
        Me.mnMidSetMCD.Text = "中点布门窗洞"
        '
        'mnBoard
        '
        Me.mnBoard.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnAutoBoard, Me.布置板ToolStripMenuItem, Me.绘制板ToolStripMenuItem, Me.设置斜板ToolStripMenuItem, Me.布置楼梯ToolStripMenuItem, Me.绘制弧形板ToolStripMenuItem, Me.板边线偏移ToolStripMenuItem})
        Me.mnBoard.Image = CType(resources.GetObject("mnBoard.Image"), System.Drawing.Image)
        Me.mnBoard.Name = "mnBoard"
        Me.mnBoard.Size = New System.Drawing.Size(153, 22)
        Me.mnBoard.Text = "板、楼梯(&L)"
        '
        'mnAutoBoard
        '
        Me.mnAutoBoard.Image = CType(resources.GetObject("mnAutoBoard.Image"), System.Drawing.Image)
        Me.mnAutoBoard.Name = "mnAutoBoard"
        Me.mnAutoBoard.Size = New System.Drawing.Size(136, 22)
        Me.mnAutoBoard.Text = "自动形成板"
        '
        '布置板ToolStripMenuItem
        '
        Me.布置板ToolStripMenuItem.Image = CType(resources.GetObject("布置板ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置板ToolStripMenuItem.Name = "布置板ToolStripMenuItem"
        Me.布置板ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.布置板ToolStripMenuItem.Text = "布置板"
        '
        '绘制板ToolStripMenuItem
        '
        Me.绘制板ToolStripMenuItem.Image = CType(resources.GetObject("绘制板ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制板ToolStripMenuItem.Name = "绘制板ToolStripMenuItem"
        Me.绘制板ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.绘制板ToolStripMenuItem.Text = "绘制板"
        '
        '设置斜板ToolStripMenuItem
        '
        Me.设置斜板ToolStripMenuItem.Image = CType(resources.GetObject("设置斜板ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.设置斜板ToolStripMenuItem.Name = "设置斜板ToolStripMenuItem"
        Me.设置斜板ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.设置斜板ToolStripMenuItem.Text = "设置斜板"
        '
        '布置楼梯ToolStripMenuItem
        '
        Me.布置楼梯ToolStripMenuItem.Image = CType(resources.GetObject("布置楼梯ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置楼梯ToolStripMenuItem.Name = "布置楼梯ToolStripMenuItem"
        Me.布置楼梯ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.布置楼梯ToolStripMenuItem.Text = "布置楼梯"
        '
        '绘制弧形板ToolStripMenuItem
        '
        Me.绘制弧形板ToolStripMenuItem.Image = CType(resources.GetObject("绘制弧形板ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制弧形板ToolStripMenuItem.Name = "绘制弧形板ToolStripMenuItem"
        Me.绘制弧形板ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.绘制弧形板ToolStripMenuItem.Text = "绘制弧形板"
        '
        '板边线偏移ToolStripMenuItem
        '
        Me.板边线偏移ToolStripMenuItem.Image = CType(resources.GetObject("板边线偏移ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.板边线偏移ToolStripMenuItem.Name = "板边线偏移ToolStripMenuItem"
        Me.板边线偏移ToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.板边线偏移ToolStripMenuItem.Text = "板边线偏移"
        '
        'mnPole
        '
        Me.mnPole.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnDrawPole, Me.自动布置构造柱ToolStripMenuItem, Me.mnCreatePole, Me.mnConnerSetPole, Me.mnOffSetPole, Me.mnManyOffSetPole})
        Me.mnPole.Image = CType(resources.GetObject("mnPole.Image"), System.Drawing.Image)
        Me.mnPole.Name = "mnPole"
        Me.mnPole.Size = New System.Drawing.Size(153, 22)
        Me.mnPole.Text = "柱(&P)"
        '
        'mnDrawPole
        '
        Me.mnDrawPole.Image = CType(resources.GetObject("mnDrawPole.Image"), System.Drawing.Image)
        Me.mnDrawPole.Name = "mnDrawPole"
        Me.mnDrawPole.Size = New System.Drawing.Size(160, 22)
        Me.mnDrawPole.Text = "点击布置柱"
        '
        '自动布置构造柱ToolStripMenuItem
        '
        Me.自动布置构造柱ToolStripMenuItem.Image = CType(resources.GetObject("自动布置构造柱ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.自动布置构造柱ToolStripMenuItem.Name = "自动布置构造柱ToolStripMenuItem"
        Me.自动布置构造柱ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.自动布置构造柱ToolStripMenuItem.Text = "自动布置构造柱"
        '
        'mnCreatePole
        '
        Me.mnCreatePole.Image = CType(resources.GetObject("mnCreatePole.Image"), System.Drawing.Image)
        Me.mnCreatePole.Name = "mnCreatePole"
        Me.mnCreatePole.Size = New System.Drawing.Size(160, 22)
        Me.mnCreatePole.Text = "生成柱"
        '
        'mnConnerSetPole
        '
        Me.mnConnerSetPole.Image = CType(resources.GetObject("mnConnerSetPole.Image"), System.Drawing.Image)
        Me.mnConnerSetPole.Name = "mnConnerSetPole"
        Me.mnConnerSetPole.Size = New System.Drawing.Size(160, 22)
        Me.mnConnerSetPole.Text = "转角设置"
        '
        'mnOffSetPole
        '
        Me.mnOffSetPole.Image = CType(resources.GetObject("mnOffSetPole.Image"), System.Drawing.Image)
        Me.mnOffSetPole.Name = "mnOffSetPole"
        Me.mnOffSetPole.Size = New System.Drawing.Size(160, 22)
        Me.mnOffSetPole.Text = "偏心设置"
        '
        'mnManyOffSetPole
        '
        Me.mnManyOffSetPole.Image = CType(resources.GetObject("mnManyOffSetPole.Image"), System.Drawing.Image)
        Me.mnManyOffSetPole.Name = "mnManyOffSetPole"
        Me.mnManyOffSetPole.Size = New System.Drawing.Size(160, 22)
        Me.mnManyOffSetPole.Text = "批量偏心设置"
        '
        'mnGirder
        '
        Me.mnGirder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnDrawGirder, Me.mnCreateGirder, Me.mnOffGirder, Me.弧形梁三点ToolStripMenuItem, Me.弧形梁弦加半径ToolStripMenuItem})
        Me.mnGirder.Image = CType(resources.GetObject("mnGirder.Image"), System.Drawing.Image)
        Me.mnGirder.Name = "mnGirder"
        Me.mnGirder.Size = New System.Drawing.Size(153, 22)
        Me.mnGirder.Text = "梁(&R)"
        '
        'mnDrawGirder
        '
        Me.mnDrawGirder.Image = CType(resources.GetObject("mnDrawGirder.Image"), System.Drawing.Image)
        Me.mnDrawGirder.Name = "mnDrawGirder"
        Me.mnDrawGirder.Size = New System.Drawing.Size(184, 22)
        Me.mnDrawGirder.Text = "绘制梁"
        '
        'mnCreateGirder
        '
        Me.mnCreateGirder.Image = CType(resources.GetObject("mnCreateGirder.Image"), System.Drawing.Image)
        Me.mnCreateGirder.Name = "mnCreateGirder"
        Me.mnCreateGirder.Size = New System.Drawing.Size(184, 22)
        Me.mnCreateGirder.Text = "生成梁"
        '
        'mnOffGirder
        '
        Me.mnOffGirder.Image = CType(resources.GetObject("mnOffGirder.Image"), System.Drawing.Image)
        Me.mnOffGirder.Name = "mnOffGirder"
        Me.mnOffGirder.Size = New System.Drawing.Size(184, 22)
        Me.mnOffGirder.Text = "梁偏移"
        '
        '弧形梁三点ToolStripMenuItem
        '
        Me.弧形梁三点ToolStripMenuItem.Image = CType(resources.GetObject("弧形梁三点ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.弧形梁三点ToolStripMenuItem.Name = "弧形梁三点ToolStripMenuItem"
        Me.弧形梁三点ToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.弧形梁三点ToolStripMenuItem.Text = "弧形梁（三点）"
        '
        '弧形梁弦加半径ToolStripMenuItem
        '
        Me.弧形梁弦加半径ToolStripMenuItem.Image = CType(resources.GetObject("弧形梁弦加半径ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.弧形梁弦加半径ToolStripMenuItem.Name = "弧形梁弦加半径ToolStripMenuItem"
        Me.弧形梁弦加半径ToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.弧形梁弦加半径ToolStripMenuItem.Text = "弧形梁（弦加半径）"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(150, 6)
        '
        'mnDecorate
        '
        Me.mnDecorate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnAreaRoomDeco, Me.mnOutWallDeco, Me.mnLayWallDeco, Me.mnLayPoleDeco, Me.梁侧装饰ToolStripMenuItem, Me.绘制装饰ToolStripMenuItem, Me.楼地面ToolStripMenuItem, Me.天棚ToolStripMenuItem, Me.屋面装饰ToolStripMenuItem, Me.屋面变斜ToolStripMenuItem1, Me.屋面起卷ToolStripMenuItem, Me.踢脚线ToolStripMenuItem})
        Me.mnDecorate.Image = CType(resources.GetObject("mnDecorate.Image"), System.Drawing.Image)
        Me.mnDecorate.Name = "mnDecorate"
        Me.mnDecorate.Size = New System.Drawing.Size(153, 22)
        Me.mnDecorate.Text = "装饰"
        '
        'mnAreaRoomDeco
        '
        Me.mnAreaRoomDeco.Image = CType(resources.GetObject("mnAreaRoomDeco.Image"), System.Drawing.Image)
        Me.mnAreaRoomDeco.Name = "mnAreaRoomDeco"
        Me.mnAreaRoomDeco.Size = New System.Drawing.Size(124, 22)
        Me.mnAreaRoomDeco.Text = "房间装饰"
        '
        'mnOutWallDeco
        '
        Me.mnOutWallDeco.Image = CType(resources.GetObject("mnOutWallDeco.Image"), System.Drawing.Image)
        Me.mnOutWallDeco.Name = "mnOutWallDeco"
        Me.mnOutWallDeco.Size = New System.Drawing.Size(124, 22)
        Me.mnOutWallDeco.Text = "外墙装饰"
        '
        'mnLayWallDeco
        '
        Me.mnLayWallDeco.Image = CType(resources.GetObject("mnLayWallDeco.Image"), System.Drawing.Image)
        Me.mnLayWallDeco.Name = "mnLayWallDeco"
        Me.mnLayWallDeco.Size = New System.Drawing.Size(124, 22)
        Me.mnLayWallDeco.Text = "布墙装饰"
        '
        'mnLayPoleDeco
        '
        Me.mnLayPoleDeco.Image = CType(resources.GetObject("mnLayPoleDeco.Image"), System.Drawing.Image)
        Me.mnLayPoleDeco.Name = "mnLayPoleDeco"
        Me.mnLayPoleDeco.Size = New System.Drawing.Size(124, 22)
        Me.mnLayPoleDeco.Text = "布柱装饰"
        '
        '梁侧装饰ToolStripMenuItem
        '
        Me.梁侧装饰ToolStripMenuItem.Image = CType(resources.GetObject("梁侧装饰ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.梁侧装饰ToolStripMenuItem.Name = "梁侧装饰ToolStripMenuItem"
        Me.梁侧装饰ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.梁侧装饰ToolStripMenuItem.Text = "梁侧装饰"
        '
        '绘制装饰ToolStripMenuItem
        '
        Me.绘制装饰ToolStripMenuItem.Image = CType(resources.GetObject("绘制装饰ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制装饰ToolStripMenuItem.Name = "绘制装饰ToolStripMenuItem"
        Me.绘制装饰ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.绘制装饰ToolStripMenuItem.Text = "绘制装饰"
        '
        '楼地面ToolStripMenuItem
        '
        Me.楼地面ToolStripMenuItem.Image = CType(resources.GetObject("楼地面ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.楼地面ToolStripMenuItem.Name = "楼地面ToolStripMenuItem"
        Me.楼地面ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.楼地面ToolStripMenuItem.Text = "楼地面"
        '
        '天棚ToolStripMenuItem
        '
        Me.天棚ToolStripMenuItem.Image = CType(resources.GetObject("天棚ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.天棚ToolStripMenuItem.Name = "天棚ToolStripMenuItem"
        Me.天棚ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.天棚ToolStripMenuItem.Text = "天棚"
        '
        '屋面装饰ToolStripMenuItem
        '
        Me.屋面装饰ToolStripMenuItem.Image = CType(resources.GetObject("屋面装饰ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.屋面装饰ToolStripMenuItem.Name = "屋面装饰ToolStripMenuItem"
        Me.屋面装饰ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.屋面装饰ToolStripMenuItem.Text = "屋面装饰"
        '
        '屋面变斜ToolStripMenuItem1
        '
        Me.屋面变斜ToolStripMenuItem1.Image = CType(resources.GetObject("屋面变斜ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.屋面变斜ToolStripMenuItem1.Name = "屋面变斜ToolStripMenuItem1"
        Me.屋面变斜ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.屋面变斜ToolStripMenuItem1.Text = "屋面变斜"
        '
        '屋面起卷ToolStripMenuItem
        '
        Me.屋面起卷ToolStripMenuItem.Image = CType(resources.GetObject("屋面起卷ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.屋面起卷ToolStripMenuItem.Name = "屋面起卷ToolStripMenuItem"
        Me.屋面起卷ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.屋面起卷ToolStripMenuItem.Text = "屋面起卷"
        '
        '踢脚线ToolStripMenuItem
        '
        Me.踢脚线ToolStripMenuItem.Image = CType(resources.GetObject("踢脚线ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.踢脚线ToolStripMenuItem.Name = "踢脚线ToolStripMenuItem"
        Me.踢脚线ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.踢脚线ToolStripMenuItem.Text = "踢脚线"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(150, 6)
        '
        '圈反过梁ToolStripMenuItem
        '
        Me.圈反过梁ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.布置圈梁ToolStripMenuItem, Me.布置反梁ToolStripMenuItem, Me.布置过梁ToolStripMenuItem, Me.自动布置过梁ToolStripMenuItem, Me.过梁搁置ToolStripMenuItem, Me.布置窗台ToolStripMenuItem, Me.窗台搁置ToolStripMenuItem})
        Me.圈反过梁ToolStripMenuItem.Image = CType(resources.GetObject("圈反过梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.圈反过梁ToolStripMenuItem.Name = "圈反过梁ToolStripMenuItem"
        Me.圈反过梁ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.圈反过梁ToolStripMenuItem.Text = "圈、反、过梁"
        '
        '布置圈梁ToolStripMenuItem
        '
        Me.布置圈梁ToolStripMenuItem.Image = CType(resources.GetObject("布置圈梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置圈梁ToolStripMenuItem.Name = "布置圈梁ToolStripMenuItem"
        Me.布置圈梁ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.布置圈梁ToolStripMenuItem.Text = "布置圈梁"
        '
        '布置反梁ToolStripMenuItem
        '
        Me.布置反梁ToolStripMenuItem.Image = CType(resources.GetObject("布置反梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置反梁ToolStripMenuItem.Name = "布置反梁ToolStripMenuItem"
        Me.布置反梁ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.布置反梁ToolStripMenuItem.Text = "布置反梁"
        '
        '布置过梁ToolStripMenuItem
        '
        Me.布置过梁ToolStripMenuItem.Image = CType(resources.GetObject("布置过梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置过梁ToolStripMenuItem.Name = "布置过梁ToolStripMenuItem"
        Me.布置过梁ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.布置过梁ToolStripMenuItem.Text = "布置过梁"
        '
        '自动布置过梁ToolStripMenuItem
        '
        Me.自动布置过梁ToolStripMenuItem.Image = CType(resources.GetObject("自动布置过梁ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.自动布置过梁ToolStripMenuItem.Name = "自动布置过梁ToolStripMenuItem"
        Me.自动布置过梁ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.自动布置过梁ToolStripMenuItem.Text = "自动布置过梁"
        '
        '过梁搁置ToolStripMenuItem
        '
        Me.过梁搁置ToolStripMenuItem.Image = CType(resources.GetObject("过梁搁置ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.过梁搁置ToolStripMenuItem.Name = "过梁搁置ToolStripMenuItem"
        Me.过梁搁置ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.过梁搁置ToolStripMenuItem.Text = "过梁搁置"
        '
        '布置窗台ToolStripMenuItem
        '
        Me.布置窗台ToolStripMenuItem.Image = CType(resources.GetObject("布置窗台ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置窗台ToolStripMenuItem.Name = "布置窗台ToolStripMenuItem"
        Me.布置窗台ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.布置窗台ToolStripMenuItem.Text = "布置窗台"
        '
        '窗台搁置ToolStripMenuItem
        '
        Me.窗台搁置ToolStripMenuItem.Image = CType(resources.GetObject("窗台搁置ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.窗台搁置ToolStripMenuItem.Name = "窗台搁置ToolStripMenuItem"
        Me.窗台搁置ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.窗台搁置ToolStripMenuItem.Text = "窗台搁置"
        '
        'mnSporadic
        '
        Me.mnSporadic.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnTY, Me.生成建筑面积ToolStripMenuItem, Me.建筑面积系数调整ToolStripMenuItem, Me.布置平整场地ToolStripMenuItem, Me.分割建筑面积ToolStripMenuItem, Me.绘制外脚手架ToolStripMenuItem, Me.绘制建筑面积ToolStripMenuItem, Me.外墙脚手架系数ToolStripMenuItem})
        Me.mnSporadic.Image = CType(resources.GetObject("mnSporadic.Image"), System.Drawing.Image)
        Me.mnSporadic.Name = "mnSporadic"
        Me.mnSporadic.Size = New System.Drawing.Size(153, 22)
        Me.mnSporadic.Text = "杂项(X)"
        '
        'mnTY
        '
        Me.mnTY.Image = CType(resources.GetObject("mnTY.Image"), System.Drawing.Image)
        Me.mnTY.Name = "mnTY"
        Me.mnTY.Size = New System.Drawing.Size(188, 22)
        Me.mnTY.Text = "生成外墙脚手架"
        '
        '生成建筑面积ToolStripMenuItem
        '
        Me.生成建筑面积ToolStripMenuItem.Image = CType(resources.GetObject("生成建筑面积ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.生成建筑面积ToolStripMenuItem.Name = "生成建筑面积ToolStripMenuItem"
        Me.生成建筑面积ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.生成建筑面积ToolStripMenuItem.Text = "生成建筑面积"
        '
        '建筑面积系数调整ToolStripMenuItem
        '
        Me.建筑面积系数调整ToolStripMenuItem.Image = CType(resources.GetObject("建筑面积系数调整ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.建筑面积系数调整ToolStripMenuItem.Name = "建筑面积系数调整ToolStripMenuItem"
        Me.建筑面积系数调整ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.建筑面积系数调整ToolStripMenuItem.Text = "建筑面积系数调整"
        '
        '布置平整场地ToolStripMenuItem
        '
        Me.布置平整场地ToolStripMenuItem.Image = CType(resources.GetObject("布置平整场地ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.布置平整场地ToolStripMenuItem.Name = "布置平整场地ToolStripMenuItem"
        Me.布置平整场地ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.布置平整场地ToolStripMenuItem.Text = "布置平整场地"
        '
        '分割建筑面积ToolStripMenuItem
        '
        Me.分割建筑面积ToolStripMenuItem.Image = CType(resources.GetObject("分割建筑面积ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.分割建筑面积ToolStripMenuItem.Name = "分割建筑面积ToolStripMenuItem"
        Me.分割建筑面积ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.分割建筑面积ToolStripMenuItem.Text = "分割建筑面积"
        '
        '绘制外脚手架ToolStripMenuItem
        '
        Me.绘制外脚手架ToolStripMenuItem.Image = CType(resources.GetObject("绘制外脚手架ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制外脚手架ToolStripMenuItem.Name = "绘制外脚手架ToolStripMenuItem"
        Me.绘制外脚手架ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.绘制外脚手架ToolStripMenuItem.Text = "绘制外脚手架"
        '
        '绘制建筑面积ToolStripMenuItem
        '
        Me.绘制建筑面积ToolStripMenuItem.Image = CType(resources.GetObject("绘制建筑面积ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.绘制建筑面积ToolStripMenuItem.Name = "绘制建筑面积ToolStripMenuItem"
        Me.绘制建筑面积ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.绘制建筑面积ToolStripMenuItem.Text = "绘制建筑面积"
        '
        '外墙脚手架系数ToolStripMenuItem
        '
        Me.外墙脚手架系数ToolStripMenuItem.Name = "外墙脚手架系数ToolStripMenuItem"
        Me.外墙脚手架系数ToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.外墙脚手架系数ToolStripMenuItem.Text = "外墙脚手架系数调整 "
        '
        'mnOther
        '
        Me.mnOther.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnPoint, Me.mnLine, Me.mnArea, Me.mnVolume})
        Me.mnOther.Image = CType(resources.GetObject("mnOther.Image"), System.Drawing.Image)
        Me.mnOther.Name = "mnOther"
        Me.mnOther.Size = New System.Drawing.Size(153, 22)
        Me.mnOther.Text = "其它(&O)"
        '
        'mnPoint
        '
        Me.mnPoint.Image = CType(resources.GetObject("mnPoint.Image"), System.Drawing.Image)
        Me.mnPoint.Name = "mnPoint"
        Me.mnPoint.Size = New System.Drawing.Size(124, 22)
        Me.mnPoint.Text = "布点构件"
        '
        'mnLine
        '
        Me.mnLine.Image = CType(resources.GetObject("mnLine.Image"), System.Drawing.Image)
        Me.mnLine.Name = "mnLine"
        Me.mnLine.Size = New System.Drawing.Size(124, 22)
        Me.mnLine.Text = "布线构件"
        '
        'mnArea
        '
        Me.mnArea.Image = CType(resources.GetObject("mnArea.Image"), System.Drawing.Image)
        Me.mnArea.Name = "mnArea"
        Me.mnArea.Size = New System.Drawing.Size(124, 22)
        Me.mnArea.Text = "布面构件"
        '
        'mnVolume
        '
        Me.mnVolume.Image = CType(resources.GetObject("mnVolume.Image"), System.Drawing.Image)
        Me.mnVolume.Name = "mnVolume"
        Me.mnVolume.Size = New System.Drawing.Size(124, 22)
        Me.mnVolume.Text = "布体构件"
        '
        '编辑EToolStripMenuItem
        '
        Me.编辑EToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.楼层复制ToolStripMenuItem, Me.跨层复制ToolStripMenuItem, Me.工程合并ToolStripMenuItem, Me.重复构件查找ToolStripMenuItem, Me.前一层显示控制ToolStripMenuItem, Me.构件查找ToolStripMenuItem, Me.构件更换ToolStripMenuItem, Me.高度调整ToolStripMenuItem, Me.随板调高ToolStripMenuItem, Me.构件修改ToolStripMenuItem, Me.镜像ToolStripMenuItem, Me.辅助线ToolStripMenuItem, Me.尺寸标注ToolStripMenuItem, Me.柱墙随基础顶ToolStripMenuItem, Me.随满堂基高ToolStripMenuItem, Me.柱随下层柱墙顶ToolStripMenuItem, Me.砼强度调整ToolStripMenuItem, Me.查看属性ToolStripMenuItem, Me.冻结图层ToolStripMenuItem})
        Me.编辑EToolStripMenuItem.Name = "编辑EToolStripMenuItem"
        Me.编辑EToolStripMenuItem.Size = New System.Drawing.Size(59, 21)
        Me.编辑EToolStripMenuItem.Text = "编辑(&E)"
        '
        '楼层复制ToolStripMenuItem
        '
        Me.楼层复制ToolStripMenuItem.Name = "楼层复制ToolStripMenuItem"
        Me.楼层复制ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.楼层复制ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.楼层复制ToolStripMenuItem.Text = "楼层复制"
        '
        '跨层复制ToolStripMenuItem
        '
        Me.跨层复制ToolStripMenuItem.Name = "跨层复制ToolStripMenuItem"
        Me.跨层复制ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D4), System.Windows.Forms.Keys)
        Me.跨层复制ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.跨层复制ToolStripMenuItem.Text = "跨层复制"
        '
        '工程合并ToolStripMenuItem
        '
        Me.工程合并ToolStripMenuItem.Name = "工程合并ToolStripMenuItem"
        Me.工程合并ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D5), System.Windows.Forms.Keys)
        Me.工程合并ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.工程合并ToolStripMenuItem.Text = "工程合并"
        '
        '重复构件查找ToolStripMenuItem
        '
        Me.重复构件查找ToolStripMenuItem.Name = "重复构件查找ToolStripMenuItem"
        Me.重复构件查找ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D6), System.Windows.Forms.Keys)
        Me.重复构件查找ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.重复构件查找ToolStripMenuItem.Text = "重复构件查找"
        '
        '前一层显示控制ToolStripMenuItem
        '
        Me.前一层显示控制ToolStripMenuItem.Name = "前一层显示控制ToolStripMenuItem"
        Me.前一层显示控制ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D0), System.Windows.Forms.Keys)
        Me.前一层显示控制ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.前一层显示控制ToolStripMenuItem.Text = "前一层显示控制"
        '
        '构件查找ToolStripMenuItem
        '
        Me.构件查找ToolStripMenuItem.Name = "构件查找ToolStripMenuItem"
        Me.构件查找ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.构件查找ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.构件查找ToolStripMenuItem.Text = "构件查找"
        '
        '构件更换ToolStripMenuItem
        '
        Me.构件更换ToolStripMenuItem.Name = "构件更换ToolStripMenuItem"
        Me.构件更换ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.构件更换ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.构件更换ToolStripMenuItem.Text = "构件更换"
        '
        '高度调整ToolStripMenuItem
        '
        Me.高度调整ToolStripMenuItem.Name = "高度调整ToolStripMenuItem"
        Me.高度调整ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.高度调整ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.高度调整ToolStripMenuItem.Text = "高度调整"
        '
        '随板调高ToolStripMenuItem
        '
        Me.随板调高ToolStripMenuItem.Name = "随板调高ToolStripMenuItem"
        Me.随板调高ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.随板调高ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.随板调高ToolStripMenuItem.Text = "随板调高"
        '
        '构件修改ToolStripMenuItem
        '
        Me.构件修改ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.删除ToolStripMenuItem, Me.复制ToolStripMenuItem1, Me.打断ToolStripMenuItem1, Me.连通ToolStripMenuItem1, Me.伸缩ToolStripMenuItem, Me.移动ToolStripMenuItem, Me.对齐ToolStripMenuItem, Me.旋转ToolStripMenuItem})
        Me.构件修改ToolStripMenuItem.Name = "构件修改ToolStripMenuItem"
        Me.构件修改ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.构件修改ToolStripMenuItem.Text = "构件修改"
        '
        '删除ToolStripMenuItem
        '
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.删除ToolStripMenuItem.Text = "删除"
        '
        '复制ToolStripMenuItem1
        '
        Me.复制ToolStripMenuItem1.Name = "复制ToolStripMenuItem1"
        Me.复制ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.复制ToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.复制ToolStripMenuItem1.Text = "复制"
        '
        '打断ToolStripMenuItem1
        '
        Me.打断ToolStripMenuItem1.Name = "打断ToolStripMenuItem1"
        Me.打断ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.打断ToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.打断ToolStripMenuItem1.Text = "打断"
        '
        '连通ToolStripMenuItem1
        '
        Me.连通ToolStripMenuItem1.Name = "连通ToolStripMenuItem1"
        Me.连通ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.连通ToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.连通ToolStripMenuItem1.Text = "连通"
        '
        '伸缩ToolStripMenuItem
        '
        Me.伸缩ToolStripMenuItem.Name = "伸缩ToolStripMenuItem"
        Me.伸缩ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.伸缩ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.伸缩ToolStripMenuItem.Text = "伸缩"
        '
        '移动ToolStripMenuItem
        '
        Me.移动ToolStripMenuItem.Name = "移动ToolStripMenuItem"
        Me.移动ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.移动ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.移动ToolStripMenuItem.Text = "移动"
        '
        '对齐ToolStripMenuItem
        '
        Me.对齐ToolStripMenuItem.Name = "对齐ToolStripMenuItem"
        Me.对齐ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.对齐ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.对齐ToolStripMenuItem.Text = "对齐"
        '
        '旋转ToolStripMenuItem
        '
        Me.旋转ToolStripMenuItem.Name = "旋转ToolStripMenuItem"
        Me.旋转ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.旋转ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.旋转ToolStripMenuItem.Text = "旋转"
        '
        '镜像ToolStripMenuItem
        '
        Me.镜像ToolStripMenuItem.Name = "镜像ToolStripMenuItem"
        Me.镜像ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.镜像ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.镜像ToolStripMenuItem.Text = "镜像"
        '
        '辅助线ToolStripMenuItem
        '
        Me.辅助线ToolStripMenuItem.Name = "辅助线ToolStripMenuItem"
        Me.辅助线ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.辅助线ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.辅助线ToolStripMenuItem.Text = "辅助线"
        '
        '尺寸标注ToolStripMenuItem
        '
        Me.尺寸标注ToolStripMenuItem.Name = "尺寸标注ToolStripMenuItem"
        Me.尺寸标注ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Tab), System.Windows.Forms.Keys)
        Me.尺寸标注ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.尺寸标注ToolStripMenuItem.Text = "尺寸标注"
        '
        '柱墙随基础顶ToolStripMenuItem
        '
        Me.柱墙随基础顶ToolStripMenuItem.Name = "柱墙随基础顶ToolStripMenuItem"
        Me.柱墙随基础顶ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.柱墙随基础顶ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.柱墙随基础顶ToolStripMenuItem.Text = "柱墙随基础顶"
        '
        '随满堂基高ToolStripMenuItem
        '
        Me.随满堂基高ToolStripMenuItem.Name = "随满堂基高ToolStripMenuItem"
        Me.随满堂基高ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.随满堂基高ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.随满堂基高ToolStripMenuItem.Text = "随满堂基高"
        '
        '柱随下层柱墙顶ToolStripMenuItem
        '
        Me.柱随下层柱墙顶ToolStripMenuItem.Name = "柱随下层柱墙顶ToolStripMenuItem"
        Me.柱随下层柱墙顶ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.柱随下层柱墙顶ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.柱随下层柱墙顶ToolStripMenuItem.Text = "柱随下层柱墙顶"
        '
        '砼强度调整ToolStripMenuItem
        '
        Me.砼强度调整ToolStripMenuItem.Name = "砼强度调整ToolStripMenuItem"
        Me.砼强度调整ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.砼强度调整ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.砼强度调整ToolStripMenuItem.Text = "砼强度调整"
        '
        '查看属性ToolStripMenuItem
        '
        Me.查看属性ToolStripMenuItem.Name = "查看属性ToolStripMenuItem"
        Me.查看属性ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.查看属性ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.查看属性ToolStripMenuItem.Text = "查看属性信息"
        '
        '冻结图层ToolStripMenuItem
        '
        Me.冻结图层ToolStripMenuItem.Name = "冻结图层ToolStripMenuItem"
        Me.冻结图层ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.冻结图层ToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.冻结图层ToolStripMenuItem.Text = "冻结CAD图层"
        '
        '构件绘制PToolStripMenuItem
        '
        Me.构件绘制PToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniShowProper})
        Me.构件绘制PToolStripMenuItem.Name = "构件绘制PToolStripMenuItem"
        Me.构件绘制PToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F18
        Me.构件绘制PToolStripMenuItem.Size = New System.Drawing.Size(59, 21)
        Me.构件绘制PToolStripMenuItem.Text = "属性(&P)"
        '
        'mniShowProper
        '
        Me.mniShowProper.Image = CType(resources.GetObject("mniShowProper.Image"), System.Drawing.Image)
        Me.mniShowProper.Name = "mniShowProper"
        Me.mniShowProper.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.mniShowProper.Size = New System.Drawing.Size(161, 22)
        Me.mniShowProper.Text = "构件定义(&A)"
        '
        'MenuItemShowByPaper
        '
        Me.MenuItemShowByPaper.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.三维显示ToolStripMenuItem, Me.区域三维ToolStripMenuItem, Me.三维退出ToolStripMenuItem, Me.按图纸显示ToolStripMenuItem, Me.轴线显示ToolStripMenuItem})
        Me.MenuItemShowByPaper.Name = "MenuItemShowByPaper"
        Me.MenuItemShowByPaper.Size = New System.Drawing.Size(64, 21)
        Me.MenuItemShowByPaper.Text = "三维(&M)"
        '
        '三维显示ToolStripMenuItem
        '
        Me.三维显示ToolStripMenuItem.Image = CType(resources.GetObject("三维显示ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.三维显示ToolStripMenuItem.Name = "三维显示ToolStripMenuItem"
        Me.三维显示ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.三维显示ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.三维显示ToolStripMenuItem.Text = "三维显示"
        '
        '区域三维ToolStripMenuItem
        '
        Me.区域三维ToolStripMenuItem.Image = CType(resources.GetObject("区域三维ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.区域三维ToolStripMenuItem.Name = "区域三维ToolStripMenuItem"
        Me.区域三维ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.区域三维ToolStripMenuItem.Text = "区域三维"
        '
        '三维退出ToolStripMenuItem
        '
        Me.三维退出ToolStripMenuItem.Image = CType(resources.GetObject("三维退出ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.三维退出ToolStripMenuItem.Name = "三维退出ToolStripMenuItem"
        Me.三维退出ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.三维退出ToolStripMenuItem.Text = "平面显示"
        '
        '按图纸显示ToolStripMenuItem
        '
        Me.按图纸显示ToolStripMenuItem.Image = CType(resources.GetObject("按图纸显示ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.按图纸显示ToolStripMenuItem.Name = "按图纸显示ToolStripMenuItem"
        Me.按图纸显示ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.按图纸显示ToolStripMenuItem.Text = "按图纸显示"
        '
        '轴线显示ToolStripMenuItem
        '
        Me.轴线显示ToolStripMenuItem.Image = CType(resources.GetObject("轴线显示ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.轴线显示ToolStripMenuItem.Name = "轴线显示ToolStripMenuItem"
        Me.轴线显示ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.轴线显示ToolStripMenuItem.Text = "3D轴线显示"
        '
        '报表RToolStripMenuItem
        '
        Me.报表RToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.报表ToolStripMenuItem, Me.清除计算结果ToolStripMenuItem, Me.节点手算ToolStripMenuItem, Me.导出晨曦计价格式ToolStripMenuItem, Me.导出晨曦08手稿ToolStripMenuItem})
        Me.报表RToolStripMenuItem.Name = "报表RToolStripMenuItem"
        Me.报表RToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.报表RToolStripMenuItem.Size = New System.Drawing.Size(60, 21)
        Me.报表RToolStripMenuItem.Text = "报表(&R)"
        '
        '报表ToolStripMenuItem
        '
        Me.报表ToolStripMenuItem.Image = CType(resources.GetObject("报表ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.报表ToolStripMenuItem.Name = "报表ToolStripMenuItem"
        Me.报表ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.报表ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.报表ToolStripMenuItem.Text = "报表预览"
        '
        '清除计算结果ToolStripMenuItem
        '
        Me.清除计算结果ToolStripMenuItem.Image = CType(resources.GetObject("清除计算结果ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.清除计算结果ToolStripMenuItem.Name = "清除计算结果ToolStripMenuItem"
        Me.清除计算结果ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.清除计算结果ToolStripMenuItem.Text = "清除计算结果"
        '
        '节点手算ToolStripMenuItem
        '
        Me.节点手算ToolStripMenuItem.Name = "节点手算ToolStripMenuItem"
        Me.节点手算ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.节点手算ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.节点手算ToolStripMenuItem.Text = "节点手算"
        '
        '导出晨曦计价格式ToolStripMenuItem
        '
        Me.导出晨曦计价格式ToolStripMenuItem.Name = "导出晨曦计价格式ToolStripMenuItem"
        Me.导出晨曦计价格式ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.导出晨曦计价格式ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.导出晨曦计价格式ToolStripMenuItem.Text = "导出晨曦计价格式"
        '
        '导出晨曦08手稿ToolStripMenuItem
        '
        Me.导出晨曦08手稿ToolStripMenuItem.Name = "导出晨曦08手稿ToolStripMenuItem"
        Me.导出晨曦08手稿ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.导出晨曦08手稿ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.导出晨曦08手稿ToolStripMenuItem.Text = "导出晨曦08手稿"
        '
        '计算CToolStripMenuItem
        '
        Me.计算CToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.工程量计算ToolStripMenuItem, Me.单构件查量ToolStripMenuItem, Me.局部查量ToolStripMenuItem})
        Me.计算CToolStripMenuItem.Name = "计算CToolStripMenuItem"
        Me.计算CToolStripMenuItem.Size = New System.Drawing.Size(60, 21)
        Me.计算CToolStripMenuItem.Text = "计算(&C)"
        '
        '工程量计算ToolStripMenuItem
        '
        Me.工程量计算ToolStripMenuItem.Image = CType(resources.GetObject("工程量计算ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.工程量计算ToolStripMenuItem.Name = "工程量计算ToolStripMenuItem"
        Me.工程量计算ToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.工程量计算ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.工程量计算ToolStripMenuItem.Text = "工程量计算"
        '
        '单构件查量ToolStripMenuItem
        '
        Me.单构件查量ToolStripMenuItem.Name = "单构件查量ToolStripMenuItem"
        Me.单构件查量ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.单构件查量ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.单构件查量ToolStripMenuItem.Text = "单构件查量"
        '
        '局部查量ToolStripMenuItem
        '
        Me.局部查量ToolStripMenuItem.Name = "局部查量ToolStripMenuItem"
        Me.局部查量ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.局部查量ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.局部查量ToolStripMenuItem.Text = "局部查量"
        '
        '工具ToolStripMenuItem
        '
        Me.工具ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniUndo, Me.mniReDo, Me.mniSelectTool, Me.mniFocusCap, Me.mniAxisCap, Me.mniLineCap, Me.mniCrossCap, Me.mniMidPtCap, Me.mniNorPtCap, Me.自动保存备份设置ToolStripMenuItem, Me.MenuItemqzqcz})
        Me.工具ToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.工具ToolStripMenuItem.Name = "工具ToolStripMenuItem"
        Me.工具ToolStripMenuItem.Size = New System.Drawing.Size(59, 21)
        Me.工具ToolStripMenuItem.Text = "工具(&T)"
        '
        'mniUndo
        '
        Me.mniUndo.Name = "mniUndo"
        Me.mniUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mniUndo.Size = New System.Drawing.Size(180, 22)
        Me.mniUndo.Text = "撤销(&U)"
        '
        'mniReDo
        '
        Me.mniReDo.Name = "mniReDo"
        Me.mniReDo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.mniReDo.Size = New System.Drawing.Size(180, 22)
        Me.mniReDo.Text = "重复(&R)"
        '
        'mniSelectTool
        '
        Me.mniSelectTool.Name = "mniSelectTool"
        Me.mniSelectTool.Size = New System.Drawing.Size(180, 22)
        Me.mniSelectTool.Text = "选择(&S)"
        '
        'mniFocusCap
        '
        Me.mniFocusCap.Checked = True
        Me.mniFocusCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniFocusCap.Name = "mniFocusCap"
        Me.mniFocusCap.Size = New System.Drawing.Size(180, 22)
        Me.mniFocusCap.Text = "焦点"
        '
        'mniAxisCap
        '
        Me.mniAxisCap.Checked = True
        Me.mniAxisCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniAxisCap.Name = "mniAxisCap"
        Me.mniAxisCap.Size = New System.Drawing.Size(180, 22)
        Me.mniAxisCap.Text = "极轴"
        '
        'mniLineCap
        '
        Me.mniLineCap.Checked = True
        Me.mniLineCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniLineCap.Name = "mniLineCap"
        Me.mniLineCap.Size = New System.Drawing.Size(180, 22)
        Me.mniLineCap.Text = "图线"
        '
        'mniCrossCap
        '
        Me.mniCrossCap.Checked = True
        Me.mniCrossCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniCrossCap.Name = "mniCrossCap"
        Me.mniCrossCap.Size = New System.Drawing.Size(180, 22)
        Me.mniCrossCap.Text = "交点"
        '
        'mniMidPtCap
        '
        Me.mniMidPtCap.Checked = True
        Me.mniMidPtCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniMidPtCap.Name = "mniMidPtCap"
        Me.mniMidPtCap.Size = New System.Drawing.Size(180, 22)
        Me.mniMidPtCap.Text = "中点"
        '
        'mniNorPtCap
        '
        Me.mniNorPtCap.Checked = True
        Me.mniNorPtCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniNorPtCap.Name = "mniNorPtCap"
        Me.mniNorPtCap.Size = New System.Drawing.Size(180, 22)
        Me.mniNorPtCap.Text = "垂足"
        '
        '自动保存备份设置ToolStripMenuItem
        '
        Me.自动保存备份设置ToolStripMenuItem.Name = "自动保存备份设置ToolStripMenuItem"
        Me.自动保存备份设置ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.自动保存备份设置ToolStripMenuItem.Text = "自动保存(备份设置)"
        '
        'MenuItemqzqcz
        '
        Me.MenuItemqzqcz.Name = "MenuItemqzqcz"
        Me.MenuItemqzqcz.Size = New System.Drawing.Size(180, 22)
        Me.MenuItemqzqcz.Text = "砌筑墙材质的设置"
        '
        'CAD导入转换ToolStripMenuItem
        '
        Me.CAD导入转换ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.导入CAD文件ToolStripMenuItem, Me.转化轴网ToolStripMenuItem, Me.转换柱ToolStripMenuItem, Me.转化梁ToolStripMenuItem, Me.转化基础梁ToolStripMenuItem, Me.转化表ToolStripMenuItem, Me.MenuItemDLJC, Me.转化墙ToolStripMenuItem, Me.转化门窗洞ToolStripMenuItem})
        Me.CAD导入转换ToolStripMenuItem.Name = "CAD导入转换ToolStripMenuItem"
        Me.CAD导入转换ToolStripMenuItem.Size = New System.Drawing.Size(93, 21)
        Me.CAD导入转换ToolStripMenuItem.Text = "CAD导入转换"
        '
        '导入CAD文件ToolStripMenuItem
        '
        Me.导入CAD文件ToolStripMenuItem.Image = CType(resources.GetObject("导入CAD文件ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.导入CAD文件ToolStripMenuItem.Name = "导入CAD文件ToolStripMenuItem"
        Me.导入CAD文件ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.导入CAD文件ToolStripMenuItem.Text = "导入CAD文件"
        '
        '转化轴网ToolStripMenuItem
        '
        Me.转化轴网ToolStripMenuItem.Image = CType(resources.GetObject("转化轴网ToolStripMenuItem.Image"), System.Drawing.Image)
        Me.转化轴网ToolStripMenuItem.Name = "转化轴网ToolStripMenuItem"
        Me.转化轴网ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化轴网ToolStripMenuItem.Text = "转化轴网"
        '
        '转换柱ToolStripMenuItem
        '
        Me.转换柱ToolStripMenuItem.Name = "转换柱ToolStripMenuItem"
        Me.转换柱ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转换柱ToolStripMenuItem.Text = "转换柱"
        '
        '转化梁ToolStripMenuItem
        '
        Me.转化梁ToolStripMenuItem.Name = "转化梁ToolStripMenuItem"
        Me.转化梁ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化梁ToolStripMenuItem.Text = "转化梁"
        '
        '转化基础梁ToolStripMenuItem
        '
        Me.转化基础梁ToolStripMenuItem.Name = "转化基础梁ToolStripMenuItem"
        Me.转化基础梁ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化基础梁ToolStripMenuItem.Text = "转化基础梁"
        '
        '转化表ToolStripMenuItem
        '
        Me.转化表ToolStripMenuItem.Name = "转化表ToolStripMenuItem"
        Me.转化表ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化表ToolStripMenuItem.Text = "转化表"
        '
        'MenuItemDLJC
        '
        Me.MenuItemDLJC.Name = "MenuItemDLJC"
        Me.MenuItemDLJC.Size = New System.Drawing.Size(149, 22)
        Me.MenuItemDLJC.Text = "转化独立基础"
        '
        '转化墙ToolStripMenuItem
        '
        Me.转化墙ToolStripMenuItem.Name = "转化墙ToolStripMenuItem"
        Me.转化墙ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化墙ToolStripMenuItem.Text = "转化墙"
        '
        '转化门窗洞ToolStripMenuItem
        '
        Me.转化门窗洞ToolStripMenuItem.Name = "转化门窗洞ToolStripMenuItem"
        Me.转化门窗洞ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.转化门窗洞ToolStripMenuItem.Text = "转化门窗洞"
        '
        'pmnHelp
        '
        Me.pmnHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnAbout, Me.MenuItemHelpchm, Me.福建2017年定额说明ToolStripMenuItem})
        Me.pmnHelp.Name = "pmnHelp"
        Me.pmnHelp.Size = New System.Drawing.Size(61, 21)
        Me.pmnHelp.Text = "帮助(&H)"
        '
        'mnAbout
        '
        Me.mnAbout.Image = CType(resources.GetObject("mnAbout.Image"), System.Drawing.Image)
        Me.mnAbout.Name = "mnAbout"
        Me.mnAbout.Size = New System.Drawing.Size(200, 22)
        Me.mnAbout.Text = "关于"
        '
        'MenuItemHelpchm
        '
        Me.MenuItemHelpchm.Name = "MenuItemHelpchm"
        Me.MenuItemHelpchm.ShortcutKeyDisplayString = ""
        Me.MenuItemHelpchm.ShowShortcutKeys = False
        Me.MenuItemHelpchm.Size = New System.Drawing.Size(200, 22)
        Me.MenuItemHelpchm.Text = "操作说明文档"
        '
        '福建2017年定额说明ToolStripMenuItem
        '
        Me.福建2017年定额说明ToolStripMenuItem.Name = "福建2017年定额说明ToolStripMenuItem"
        Me.福建2017年定额说明ToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.福建2017年定额说明ToolStripMenuItem.Text = "福建省2017年定额说明"
        '
        'pmnuplive
        '
        Me.pmnuplive.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnupLive})
        Me.pmnuplive.Name = "pmnuplive"
        Me.pmnuplive.Size = New System.Drawing.Size(68, 21)
        Me.pmnuplive.Text = "在线升级"
        '
        'mnupLive
        '
        Me.mnupLive.Name = "mnupLive"
        Me.mnupLive.Size = New System.Drawing.Size(124, 22)
        Me.mnupLive.Text = "软件升级"
        '
        'MainStatus
        '
        Me.MainStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsProgress, Me.stsFocus, Me.stsAxis, Me.stsLine, Me.stsCross, Me.stsMidPt, Me.stsNorPt, Me.stsPos, Me.stsNumtip, Me.ToolStripStatusLblFloorInfo})
        Me.MainStatus.Location = New System.Drawing.Point(0, 701)
        Me.MainStatus.Name = "MainStatus"
        Me.MainStatus.Size = New System.Drawing.Size(1708, 30)
        Me.MainStatus.TabIndex = 10
        Me.MainStatus.Text = "MainStatus"
        '
        'stsProgress
        '
        Me.stsProgress.Name = "stsProgress"
        Me.stsProgress.Size = New System.Drawing.Size(100, 24)
        '
        'stsFocus
        '
        Me.stsFocus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsFocus.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsFocus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stsFocus.Image = CType(resources.GetObject("stsFocus.Image"), System.Drawing.Image)
        Me.stsFocus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stsFocus.Name = "stsFocus"
        Me.stsFocus.Size = New System.Drawing.Size(36, 25)
        Me.stsFocus.Text = "焦点"
        '
        'stsAxis
        '
        Me.stsAxis.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsAxis.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsAxis.Name = "stsAxis"
        Me.stsAxis.Size = New System.Drawing.Size(36, 25)
        Me.stsAxis.Text = "极轴"
        '
        'stsLine
        '
        Me.stsLine.BackColor = System.Drawing.SystemColors.Control
        Me.stsLine.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsLine.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsLine.Name = "stsLine"
        Me.stsLine.Size = New System.Drawing.Size(36, 25)
        Me.stsLine.Text = "图线"
        '
        'stsCross
        '
        Me.stsCross.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsCross.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsCross.Name = "stsCross"
        Me.stsCross.Size = New System.Drawing.Size(36, 25)
        Me.stsCross.Text = "交点"
        '
        'stsMidPt
        '
        Me.stsMidPt.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsMidPt.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsMidPt.Name = "stsMidPt"
        Me.stsMidPt.Size = New System.Drawing.Size(36, 25)
        Me.stsMidPt.Text = "中点"
        '
        'stsNorPt
        '
        Me.stsNorPt.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.stsNorPt.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.stsNorPt.Name = "stsNorPt"
        Me.stsNorPt.Size = New System.Drawing.Size(36, 25)
        Me.stsNorPt.Text = "垂足"
        '
        'stsPos
        '
        Me.stsPos.AutoSize = False
        Me.stsPos.ForeColor = System.Drawing.Color.Blue
        Me.stsPos.Name = "stsPos"
        Me.stsPos.Size = New System.Drawing.Size(400, 25)
        Me.stsPos.Text = "                     "
        '
        'stsNumtip
        '
        Me.stsNumtip.ForeColor = System.Drawing.Color.Red
        Me.stsNumtip.Name = "stsNumtip"
        Me.stsNumtip.Size = New System.Drawing.Size(0, 25)
        '
        'ToolStripStatusLblFloorInfo
        '
        Me.ToolStripStatusLblFloorInfo.Name = "ToolStripStatusLblFloorInfo"
        Me.ToolStripStatusLblFloorInfo.Size = New System.Drawing.Size(71, 25)
        Me.ToolStripStatusLblFloorInfo.Text = "本图纸信息:"
        '
        'ContextMenuCADLayer
        '
        Me.ContextMenuCADLayer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ItemDelete, Me.重命名ToolStripMenuItem, Me.MenuItemMoveUP, Me.MenuItemMoveDown})
        Me.ContextMenuCADLayer.Name = "ContextMenuCADLayer"
        Me.ContextMenuCADLayer.Size = New System.Drawing.Size(113, 92)
        '
        'ItemDelete
        '
        Me.ItemDelete.Name = "ItemDelete"
        Me.ItemDelete.Size = New System.Drawing.Size(112, 22)
        Me.ItemDelete.Text = "删除"
        '
        '重命名ToolStripMenuItem
        '
        Me.重命名ToolStripMenuItem.Name = "重命名ToolStripMenuItem"
        Me.重命名ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.重命名ToolStripMenuItem.Text = "重命名"
        '
        'MenuItemMoveUP
        '
        Me.MenuItemMoveUP.Name = "MenuItemMoveUP"
        Me.MenuItemMoveUP.Size = New System.Drawing.Size(112, 22)
        Me.MenuItemMoveUP.Text = "上移"
        '
        'MenuItemMoveDown
        '
        Me.MenuItemMoveDown.Name = "MenuItemMoveDown"
        Me.MenuItemMoveDown.Size = New System.Drawing.Size(112, 22)
        Me.MenuItemMoveDown.Text = "下移"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 50)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.nbiTools2)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.nbiTools)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(1708, 32)
        Me.SplitContainer1.SplitterDistance = 377
        Me.SplitContainer1.TabIndex = 0
        '
        'nbiTools2
        '
        Me.nbiTools2.BackColor = System.Drawing.SystemColors.Control
        Me.nbiTools2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nbiTools2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboPaperType, Me.combofloor, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.txtX, Me.ToolStripLabel2, Me.txtY})
        Me.nbiTools2.Location = New System.Drawing.Point(0, 0)
        Me.nbiTools2.Name = "nbiTools2"
        Me.nbiTools2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.nbiTools2.Size = New System.Drawing.Size(377, 32)
        Me.nbiTools2.TabIndex = 1
        Me.nbiTools2.Text = "ToolStrip1"
        '
        'ComboPaperType
        '
        Me.ComboPaperType.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboPaperType.DropDownHeight = 200
        Me.ComboPaperType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPaperType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboPaperType.IntegralHeight = False
        Me.ComboPaperType.Name = "ComboPaperType"
        Me.ComboPaperType.Size = New System.Drawing.Size(100, 32)
        '
        'combofloor
        '
        Me.combofloor.BackColor = System.Drawing.SystemColors.HighlightText
        Me.combofloor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combofloor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.combofloor.Name = "combofloor"
        Me.combofloor.Size = New System.Drawing.Size(100, 32)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 32)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(47, 29)
        Me.ToolStripLabel1.Text = "偏移 X:"
        '
        'txtX
        '
        Me.txtX.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(38, 32)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(22, 29)
        Me.ToolStripLabel2.Text = " Y:"
        '
        'txtY
        '
        Me.txtY.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(38, 32)
        '
        'nbiTools
        '
        Me.nbiTools.BackColor = System.Drawing.SystemColors.Control
        Me.nbiTools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nbiTools.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.nbiTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.nbiTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripbtnCPTfind, Me.ToolStripBtnReName, Me.ToolStripBtnComHeight, Me.BtnReBoardH, Me.ToolStripSeparator12, Me.BtnAreaCopy, Me.ToolStripBtnDel, Me.ToolStripBtnBreak, Me.ToolStripBtnLineUnion, Me.ToolStripBtnMoveCPT, Me.btnCADRotate, Me.BtnCPTSC, Me.BtnZLQdq, Me.toolbtnJX, Me.ToolStripSeparator6, Me.ToolStripBtnFZX, Me.ToolStripbtnSizeLen, Me.btnzqsjd, Me.ToolStripSeparator4, Me.BtnrePair, Me.BtnCheck, Me.BtnReMTJH, Me.ToolStripBtnZQszqd, Me.tqdtz, Me.ToolStripBtnCalAdust, Me.ToolStripBtnLKD})
        Me.nbiTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.nbiTools.Location = New System.Drawing.Point(0, 0)
        Me.nbiTools.Name = "nbiTools"
        Me.nbiTools.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.nbiTools.Size = New System.Drawing.Size(1327, 32)
        Me.nbiTools.TabIndex = 4
        Me.nbiTools.Text = "ToolStrip1"
        '
        'ToolStripbtnCPTfind
        '
        Me.ToolStripbtnCPTfind.Image = CType(resources.GetObject("ToolStripbtnCPTfind.Image"), System.Drawing.Image)
        Me.ToolStripbtnCPTfind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnCPTfind.Name = "ToolStripbtnCPTfind"
        Me.ToolStripbtnCPTfind.Size = New System.Drawing.Size(73, 29)
        Me.ToolStripbtnCPTfind.Text = "构件查找"
        '
        'ToolStripBtnReName
        '
        Me.ToolStripBtnReName.Image = CType(resources.GetObject("ToolStripBtnReName.Image"), System.Drawing.Image)
        Me.ToolStripBtnReName.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnReName.Name = "ToolStripBtnReName"
        Me.ToolStripBtnReName.Size = New System.Drawing.Size(73, 29)
        Me.ToolStripBtnReName.Text = "构件更换"
        '
        'ToolStripBtnComHeight
        '
        Me.ToolStripBtnComHeight.Image = CType(resources.GetObject("ToolStripBtnComHeight.Image"), System.Drawing.Image)
        Me.ToolStripBtnComHeight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnComHeight.Name = "ToolStripBtnComHeight"
        Me.ToolStripBtnComHeight.Size = New System.Drawing.Size(73, 29)
        Me.ToolStripBtnComHeight.Text = "高度调整"
        '
        'BtnReBoardH
        '
        Me.BtnReBoardH.Image = CType(resources.GetObject("BtnReBoardH.Image"), System.Drawing.Image)
        Me.BtnReBoardH.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnReBoardH.Name = "BtnReBoardH"
        Me.BtnReBoardH.Size = New System.Drawing.Size(73, 29)
        Me.BtnReBoardH.Text = "随板调高"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 32)
        '
        'BtnAreaCopy
        '
        Me.BtnAreaCopy.Image = CType(resources.GetObject("BtnAreaCopy.Image"), System.Drawing.Image)
        Me.BtnAreaCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAreaCopy.Name = "BtnAreaCopy"
        Me.BtnAreaCopy.Size = New System.Drawing.Size(49, 29)
        Me.BtnAreaCopy.Text = "复制"
        '
        'ToolStripBtnDel
        '
        Me.ToolStripBtnDel.Image = CType(resources.GetObject("ToolStripBtnDel.Image"), System.Drawing.Image)
        Me.ToolStripBtnDel.ImageTransparentColor = System.Drawing.SystemColors.ButtonFace
        Me.ToolStripBtnDel.Name = "ToolStripBtnDel"
        Me.ToolStripBtnDel.Size = New System.Drawing.Size(49, 29)
        Me.ToolStripBtnDel.Text = "删除"
        '
        'ToolStripBtnBreak
        '
        Me.ToolStripBtnBreak.Image = My.Resources.Resources.打断
        Me.ToolStripBtnBreak.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnBreak.Name = "ToolStripBtnBreak"
        Me.ToolStripBtnBreak.Size = New System.Drawing.Size(49, 29)
        Me.ToolStripBtnBreak.Text = "打断"
        '
        'ToolStripBtnLineUnion
        '
        Me.ToolStripBtnLineUnion.Image = My.Resources.Resources.连接
        Me.ToolStripBtnLineUnion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnLineUnion.Name = "ToolStripBtnLineUnion"
        Me.ToolStripBtnLineUnion.Size = New System.Drawing.Size(49, 29)
        Me.ToolStripBtnLineUnion.Text = "连通"
        '
        'ToolStripBtnMoveCPT
        '
        Me.ToolStripBtnMoveCPT.Image = CType(resources.GetObject("ToolStripBtnMoveCPT.Image"), System.Drawing.Image)
        Me.ToolStripBtnMoveCPT.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnMoveCPT.Name = "ToolStripBtnMoveCPT"
        Me.ToolStripBtnMoveCPT.Size = New System.Drawing.Size(49, 29)
        Me.ToolStripBtnMoveCPT.Text = "移动"
        '
        'btnCADRotate
        '
        Me.btnCADRotate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCADRotate.Name = "btnCADRotate"
        Me.btnCADRotate.Size = New System.Drawing.Size(33, 29)
        Me.btnCADRotate.Text = "旋转"
        '
        'BtnCPTSC
        '
        Me.BtnCPTSC.Image = CType(resources.GetObject("BtnCPTSC.Image"), System.Drawing.Image)
        Me.BtnCPTSC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCPTSC.Name = "BtnCPTSC"
        Me.BtnCPTSC.Size = New System.Drawing.Size(49, 29)
        Me.BtnCPTSC.Text = "伸缩"
        '
        'BtnZLQdq
        '
        Me.BtnZLQdq.Image = CType(resources.GetObject("BtnZLQdq.Image"), System.Drawing.Image)
        Me.BtnZLQdq.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnZLQdq.Name = "BtnZLQdq"
        Me.BtnZLQdq.Size = New System.Drawing.Size(49, 29)
        Me.BtnZLQdq.Text = "对齐"
        '
        'toolbtnJX
        '
        Me.toolbtnJX.Image = CType(resources.GetObject("toolbtnJX.Image"), System.Drawing.Image)
        Me.toolbtnJX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbtnJX.Name = "toolbtnJX"
        Me.toolbtnJX.Size = New System.Drawing.Size(49, 29)
        Me.toolbtnJX.Text = "镜像"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 32)
        '
        'ToolStripBtnFZX
        '
        Me.ToolStripBtnFZX.Image = CType(resources.GetObject("ToolStripBtnFZX.Image"), System.Drawing.Image)
        Me.ToolStripBtnFZX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnFZX.Name = "ToolStripBtnFZX"
        Me.ToolStripBtnFZX.Size = New System.Drawing.Size(61, 29)
        Me.ToolStripBtnFZX.Text = "辅助线"
        '
        'ToolStripbtnSizeLen
        '
        Me.ToolStripbtnSizeLen.Image = CType(resources.GetObject("ToolStripbtnSizeLen.Image"), System.Drawing.Image)
        Me.ToolStripbtnSizeLen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnSizeLen.Name = "ToolStripbtnSizeLen"
        Me.ToolStripbtnSizeLen.Size = New System.Drawing.Size(73, 29)
        Me.ToolStripbtnSizeLen.Text = "尺寸标注"
        '
        'btnzqsjd
        '
        Me.btnzqsjd.Image = CType(resources.GetObject("btnzqsjd.Image"), System.Drawing.Image)
        Me.btnzqsjd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnzqsjd.Name = "btnzqsjd"
        Me.btnzqsjd.Size = New System.Drawing.Size(97, 29)
        Me.btnzqsjd.Text = "柱墙随基础顶"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 32)
        Me.ToolStripSeparator4.Visible = False
        '
        'BtnrePair
        '
        Me.BtnrePair.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnrePair.Image = CType(resources.GetObject("BtnrePair.Image"), System.Drawing.Image)
        Me.BtnrePair.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnrePair.Name = "BtnrePair"
        Me.BtnrePair.Size = New System.Drawing.Size(23, 29)
        Me.BtnrePair.Text = "修复工程"
        Me.BtnrePair.Visible = False
        '
        'BtnCheck
        '
        Me.BtnCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCheck.Image = CType(resources.GetObject("BtnCheck.Image"), System.Drawing.Image)
        Me.BtnCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCheck.Name = "BtnCheck"
        Me.BtnCheck.Size = New System.Drawing.Size(23, 29)
        Me.BtnCheck.Text = "合法性检查"
        Me.BtnCheck.Visible = False
        '
        'BtnReMTJH
        '
        Me.BtnReMTJH.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnReMTJH.Image = My.Resources.Resources.随满堂基础高
        Me.BtnReMTJH.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnReMTJH.Name = "BtnReMTJH"
        Me.BtnReMTJH.Size = New System.Drawing.Size(23, 29)
        Me.BtnReMTJH.Text = "随满堂基高"
        '
        'ToolStripBtnZQszqd
        '
        Me.ToolStripBtnZQszqd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnZQszqd.Image = CType(resources.GetObject("ToolStripBtnZQszqd.Image"), System.Drawing.Image)
        Me.ToolStripBtnZQszqd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnZQszqd.Name = "ToolStripBtnZQszqd"
        Me.ToolStripBtnZQszqd.Size = New System.Drawing.Size(23, 29)
        Me.ToolStripBtnZQszqd.Text = "柱随下层柱墙顶"
        '
        'tqdtz
        '
        Me.tqdtz.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tqdtz.Image = CType(resources.GetObject("tqdtz.Image"), System.Drawing.Image)
        Me.tqdtz.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tqdtz.Name = "tqdtz"
        Me.tqdtz.Size = New System.Drawing.Size(23, 29)
        Me.tqdtz.Text = "砼强度调整"
        Me.tqdtz.ToolTipText = "砼强度调整"
        '
        'ToolStripBtnCalAdust
        '
        Me.ToolStripBtnCalAdust.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnCalAdust.Image = CType(resources.GetObject("ToolStripBtnCalAdust.Image"), System.Drawing.Image)
        Me.ToolStripBtnCalAdust.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnCalAdust.Name = "ToolStripBtnCalAdust"
        Me.ToolStripBtnCalAdust.Size = New System.Drawing.Size(23, 29)
        Me.ToolStripBtnCalAdust.Text = "计算规则调整"
        Me.ToolStripBtnCalAdust.Visible = False
        '
        'ToolStripBtnLKD
        '
        Me.ToolStripBtnLKD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnLKD.Image = CType(resources.GetObject("ToolStripBtnLKD.Image"), System.Drawing.Image)
        Me.ToolStripBtnLKD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnLKD.Name = "ToolStripBtnLKD"
        Me.ToolStripBtnLKD.Size = New System.Drawing.Size(23, 29)
        Me.ToolStripBtnLKD.Text = "查看梁跨度"
        Me.ToolStripBtnLKD.Visible = False
        '
        'nbiTools3
        '
        Me.nbiTools3.BackColor = System.Drawing.SystemColors.Control
        Me.nbiTools3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolBtnNew, Me.ToolBtnOpen, Me.ToolBtnSave, Me.ToolBtnUndo, Me.ToolBtndo, Me.ToolStripSeparator8, Me.ToolBtnSet, Me.ToolBtnProper, Me.ToolBtnFormula, Me.ToolBtnJsjPreview, Me.ToolStripSeparator9, Me.ToolBtnLayer, Me.ToolStripBtnReView, Me.btn3DRotate, Me.ToolStripSeparator3, Me.ToolStripBtn3DView, Me.ToolStripBtnAreaCPT3D, Me.ToolStripBtnCadOut, Me.ToolStripSeparator5, Me.ToolStripBtnCPTcal, Me.ToolStripBtnSingleCPTcal, Me.ToolStripbtnSomeCalc, Me.ToolStripSeparator7, Me.Btncopyfloor, Me.ToolStripBtnAreaCopy, Me.ToolStripSeparator10, Me.BtnPrjUnion, Me.ToolStripSeparator11, Me.ToolStripbtnfindOverGraphy, Me.ToolStripbtnDeleWallcloseLine, Me.toolbtnColorChang, Me.ToolStripbtnAreaCollation, Me.btnXmlOut, Me.OutShouGaoXML, Me.BtnPreFloorVisible, Me.btnGJCalc, Me.Btnycxs})
        Me.nbiTools3.Location = New System.Drawing.Point(0, 25)
        Me.nbiTools3.Name = "nbiTools3"
        Me.nbiTools3.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.nbiTools3.Size = New System.Drawing.Size(1708, 25)
        Me.nbiTools3.TabIndex = 0
        Me.nbiTools3.Text = "ToolStrip1"
        '
        'ToolBtnNew
        '
        Me.ToolBtnNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolBtnNew.Image = CType(resources.GetObject("ToolBtnNew.Image"), System.Drawing.Image)
        Me.ToolBtnNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnNew.Name = "ToolBtnNew"
        Me.ToolBtnNew.Size = New System.Drawing.Size(23, 22)
        Me.ToolBtnNew.Text = "新建"
        Me.ToolBtnNew.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolBtnOpen
        '
        Me.ToolBtnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolBtnOpen.Image = CType(resources.GetObject("ToolBtnOpen.Image"), System.Drawing.Image)
        Me.ToolBtnOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolBtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnOpen.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.ToolBtnOpen.Name = "ToolBtnOpen"
        Me.ToolBtnOpen.Size = New System.Drawing.Size(23, 22)
        Me.ToolBtnOpen.Text = "打开"
        '
        'ToolBtnSave
        '
        Me.ToolBtnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolBtnSave.Image = CType(resources.GetObject("ToolBtnSave.Image"), System.Drawing.Image)
        Me.ToolBtnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnSave.Margin = New System.Windows.Forms.Padding(1, 1, 1, 2)
        Me.ToolBtnSave.Name = "ToolBtnSave"
        Me.ToolBtnSave.Size = New System.Drawing.Size(23, 22)
        Me.ToolBtnSave.Text = "保存"
        '
        'ToolBtnUndo
        '
        Me.ToolBtnUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolBtnUndo.Image = CType(resources.GetObject("ToolBtnUndo.Image"), System.Drawing.Image)
        Me.ToolBtnUndo.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolBtnUndo.Name = "ToolBtnUndo"
        Me.ToolBtnUndo.Size = New System.Drawing.Size(23, 22)
        Me.ToolBtnUndo.Text = "撤消"
        '
        'ToolBtndo
        '
        Me.ToolBtndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolBtndo.Image = CType(resources.GetObject("ToolBtndo.Image"), System.Drawing.Image)
        Me.ToolBtndo.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolBtndo.Name = "ToolBtndo"
        Me.ToolBtndo.Size = New System.Drawing.Size(23, 22)
        Me.ToolBtndo.Text = "前进"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'ToolBtnSet
        '
        Me.ToolBtnSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolBtnSet.ForeColor = System.Drawing.Color.Blue
        Me.ToolBtnSet.Image = CType(resources.GetObject("ToolBtnSet.Image"), System.Drawing.Image)
        Me.ToolBtnSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnSet.Name = "ToolBtnSet"
        Me.ToolBtnSet.Size = New System.Drawing.Size(60, 22)
        Me.ToolBtnSet.Text = "工程设置"
        '
        'ToolBtnProper
        '
        Me.ToolBtnProper.BackColor = System.Drawing.SystemColors.Control
        Me.ToolBtnProper.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolBtnProper.ForeColor = System.Drawing.Color.Blue
        Me.ToolBtnProper.Image = CType(resources.GetObject("ToolBtnProper.Image"), System.Drawing.Image)
        Me.ToolBtnProper.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnProper.Name = "ToolBtnProper"
        Me.ToolBtnProper.Size = New System.Drawing.Size(60, 22)
        Me.ToolBtnProper.Text = "构件定义"
        '
        'ToolBtnFormula
        '
        Me.ToolBtnFormula.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolBtnFormula.ForeColor = System.Drawing.Color.Blue
        Me.ToolBtnFormula.Image = CType(resources.GetObject("ToolBtnFormula.Image"), System.Drawing.Image)
        Me.ToolBtnFormula.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnFormula.Name = "ToolBtnFormula"
        Me.ToolBtnFormula.Size = New System.Drawing.Size(60, 22)
        Me.ToolBtnFormula.Text = "节点手算"
        '
        'ToolBtnJsjPreview
        '
        Me.ToolBtnJsjPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolBtnJsjPreview.ForeColor = System.Drawing.Color.Blue
        Me.ToolBtnJsjPreview.Image = CType(resources.GetObject("ToolBtnJsjPreview.Image"), System.Drawing.Image)
        Me.ToolBtnJsjPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolBtnJsjPreview.Name = "ToolBtnJsjPreview"
        Me.ToolBtnJsjPreview.Size = New System.Drawing.Size(60, 22)
        Me.ToolBtnJsjPreview.Text = "报表预览"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'ToolBtnLayer
        '
        Me.ToolBtnLayer.Image = CType(resources.GetObject("ToolBtnLayer.Image"), System.Drawing.Image)
        Me.ToolBtnLayer.ImageTransparentColor = System.Drawing.SystemColors.Control
        Me.ToolBtnLayer.Name = "ToolBtnLayer"
        Me.ToolBtnLayer.Size = New System.Drawing.Size(76, 22)
        Me.ToolBtnLayer.Text = "图层管理"
        '
        'ToolStripBtnReView
        '
        Me.ToolStripBtnReView.Image = CType(resources.GetObject("ToolStripBtnReView.Image"), System.Drawing.Image)
        Me.ToolStripBtnReView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnReView.Name = "ToolStripBtnReView"
        Me.ToolStripBtnReView.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnReView.Text = "原始视野"
        '
        'btn3DRotate
        '
        Me.btn3DRotate.Image = CType(resources.GetObject("btn3DRotate.Image"), System.Drawing.Image)
        Me.btn3DRotate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn3DRotate.Name = "btn3DRotate"
        Me.btn3DRotate.Size = New System.Drawing.Size(76, 22)
        Me.btn3DRotate.Text = "三维旋转"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtn3DView
        '
        Me.ToolStripBtn3DView.Image = CType(resources.GetObject("ToolStripBtn3DView.Image"), System.Drawing.Image)
        Me.ToolStripBtn3DView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtn3DView.Name = "ToolStripBtn3DView"
        Me.ToolStripBtn3DView.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtn3DView.Text = "三维显示"
        '
        'ToolStripBtnAreaCPT3D
        '
        Me.ToolStripBtnAreaCPT3D.Image = CType(resources.GetObject("ToolStripBtnAreaCPT3D.Image"), System.Drawing.Image)
        Me.ToolStripBtnAreaCPT3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnAreaCPT3D.Name = "ToolStripBtnAreaCPT3D"
        Me.ToolStripBtnAreaCPT3D.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnAreaCPT3D.Text = "区域三维"
        '
        'ToolStripBtnCadOut
        '
        Me.ToolStripBtnCadOut.Image = CType(resources.GetObject("ToolStripBtnCadOut.Image"), System.Drawing.Image)
        Me.ToolStripBtnCadOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnCadOut.Name = "ToolStripBtnCadOut"
        Me.ToolStripBtnCadOut.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnCadOut.Text = "平面显示"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnCPTcal
        '
        Me.ToolStripBtnCPTcal.Image = CType(resources.GetObject("ToolStripBtnCPTcal.Image"), System.Drawing.Image)
        Me.ToolStripBtnCPTcal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnCPTcal.Name = "ToolStripBtnCPTcal"
        Me.ToolStripBtnCPTcal.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnCPTcal.Text = "工程计算"
        '
        'ToolStripBtnSingleCPTcal
        '
        Me.ToolStripBtnSingleCPTcal.Image = CType(resources.GetObject("ToolStripBtnSingleCPTcal.Image"), System.Drawing.Image)
        Me.ToolStripBtnSingleCPTcal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnSingleCPTcal.Name = "ToolStripBtnSingleCPTcal"
        Me.ToolStripBtnSingleCPTcal.Size = New System.Drawing.Size(88, 22)
        Me.ToolStripBtnSingleCPTcal.Text = "单构件查量"
        '
        'ToolStripbtnSomeCalc
        '
        Me.ToolStripbtnSomeCalc.Image = CType(resources.GetObject("ToolStripbtnSomeCalc.Image"), System.Drawing.Image)
        Me.ToolStripbtnSomeCalc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnSomeCalc.Name = "ToolStripbtnSomeCalc"
        Me.ToolStripbtnSomeCalc.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripbtnSomeCalc.Text = "局部查量"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'Btncopyfloor
        '
        Me.Btncopyfloor.Image = CType(resources.GetObject("Btncopyfloor.Image"), System.Drawing.Image)
        Me.Btncopyfloor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btncopyfloor.Name = "Btncopyfloor"
        Me.Btncopyfloor.Size = New System.Drawing.Size(76, 22)
        Me.Btncopyfloor.Text = "楼层复制"
        '
        'ToolStripBtnAreaCopy
        '
        Me.ToolStripBtnAreaCopy.Image = CType(resources.GetObject("ToolStripBtnAreaCopy.Image"), System.Drawing.Image)
        Me.ToolStripBtnAreaCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnAreaCopy.Name = "ToolStripBtnAreaCopy"
        Me.ToolStripBtnAreaCopy.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripBtnAreaCopy.Text = "跨层复制"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'BtnPrjUnion
        '
        Me.BtnPrjUnion.Image = CType(resources.GetObject("BtnPrjUnion.Image"), System.Drawing.Image)
        Me.BtnPrjUnion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPrjUnion.Name = "BtnPrjUnion"
        Me.BtnPrjUnion.Size = New System.Drawing.Size(76, 22)
        Me.BtnPrjUnion.Text = "工程合并"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripbtnfindOverGraphy
        '
        Me.ToolStripbtnfindOverGraphy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnfindOverGraphy.Image = CType(resources.GetObject("ToolStripbtnfindOverGraphy.Image"), System.Drawing.Image)
        Me.ToolStripbtnfindOverGraphy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnfindOverGraphy.Name = "ToolStripbtnfindOverGraphy"
        Me.ToolStripbtnfindOverGraphy.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripbtnfindOverGraphy.Text = "重复构件查找"
        '
        'ToolStripbtnDeleWallcloseLine
        '
        Me.ToolStripbtnDeleWallcloseLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnDeleWallcloseLine.Image = CType(resources.GetObject("ToolStripbtnDeleWallcloseLine.Image"), System.Drawing.Image)
        Me.ToolStripbtnDeleWallcloseLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnDeleWallcloseLine.Name = "ToolStripbtnDeleWallcloseLine"
        Me.ToolStripbtnDeleWallcloseLine.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripbtnDeleWallcloseLine.Text = "删除墙体闭合线"
        '
        'toolbtnColorChang
        '
        Me.toolbtnColorChang.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolbtnColorChang.Image = CType(resources.GetObject("toolbtnColorChang.Image"), System.Drawing.Image)
        Me.toolbtnColorChang.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolbtnColorChang.Name = "toolbtnColorChang"
        Me.toolbtnColorChang.Size = New System.Drawing.Size(23, 22)
        Me.toolbtnColorChang.Text = "梁颜色转化"
        '
        'ToolStripbtnAreaCollation
        '
        Me.ToolStripbtnAreaCollation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripbtnAreaCollation.Image = CType(resources.GetObject("ToolStripbtnAreaCollation.Image"), System.Drawing.Image)
        Me.ToolStripbtnAreaCollation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripbtnAreaCollation.Name = "ToolStripbtnAreaCollation"
        Me.ToolStripbtnAreaCollation.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripbtnAreaCollation.Text = "删除不在墙上的门窗洞圈反过梁窗台"
        '
        'btnXmlOut
        '
        Me.btnXmlOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnXmlOut.Image = CType(resources.GetObject("btnXmlOut.Image"), System.Drawing.Image)
        Me.btnXmlOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnXmlOut.Name = "btnXmlOut"
        Me.btnXmlOut.Size = New System.Drawing.Size(23, 22)
        Me.btnXmlOut.Text = "导出晨曦计价格式文件"
        '
        'OutShouGaoXML
        '
        Me.OutShouGaoXML.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OutShouGaoXML.Image = CType(resources.GetObject("OutShouGaoXML.Image"), System.Drawing.Image)
        Me.OutShouGaoXML.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OutShouGaoXML.Name = "OutShouGaoXML"
        Me.OutShouGaoXML.Size = New System.Drawing.Size(23, 22)
        Me.OutShouGaoXML.Text = "导出晨曦08手稿"
        Me.OutShouGaoXML.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.OutShouGaoXML.ToolTipText = "导出晨曦17手稿"
        '
        'BtnPreFloorVisible
        '
        Me.BtnPreFloorVisible.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPreFloorVisible.Image = CType(resources.GetObject("BtnPreFloorVisible.Image"), System.Drawing.Image)
        Me.BtnPreFloorVisible.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPreFloorVisible.Name = "BtnPreFloorVisible"
        Me.BtnPreFloorVisible.Size = New System.Drawing.Size(23, 22)
        Me.BtnPreFloorVisible.Text = "前一层显示控制"
        '
        'btnGJCalc
        '
        Me.btnGJCalc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnGJCalc.Image = CType(resources.GetObject("btnGJCalc.Image"), System.Drawing.Image)
        Me.btnGJCalc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGJCalc.Name = "btnGJCalc"
        Me.btnGJCalc.Size = New System.Drawing.Size(60, 22)
        Me.btnGJCalc.Text = "钢筋查量"
        Me.btnGJCalc.Visible = False
        '
        'Btnycxs
        '
        Me.Btnycxs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Btnycxs.Image = CType(resources.GetObject("Btnycxs.Image"), System.Drawing.Image)
        Me.Btnycxs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Btnycxs.Name = "Btnycxs"
        Me.Btnycxs.Size = New System.Drawing.Size(23, 22)
        Me.Btnycxs.Text = "隐藏显示"
        Me.Btnycxs.Visible = False
        '
        'SplBar
        '
        Me.SplBar.Location = New System.Drawing.Point(147, 0)
        Me.SplBar.MinSize = 10
        Me.SplBar.Name = "SplBar"
        Me.SplBar.Size = New System.Drawing.Size(5, 457)
        Me.SplBar.TabIndex = 12
        Me.SplBar.TabStop = False
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.imageList1.Images.SetKeyName(0, "")
        Me.imageList1.Images.SetKeyName(1, "")
        Me.imageList1.Images.SetKeyName(2, "")
        Me.imageList1.Images.SetKeyName(3, "")
        Me.imageList1.Images.SetKeyName(4, "")
        Me.imageList1.Images.SetKeyName(5, "")
        Me.imageList1.Images.SetKeyName(6, "")
        Me.imageList1.Images.SetKeyName(7, "")
        Me.imageList1.Images.SetKeyName(8, "")
        '
        'imageList2
        '
        Me.imageList2.ImageStream = CType(resources.GetObject("imageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList2.TransparentColor = System.Drawing.Color.Magenta
        Me.imageList2.Images.SetKeyName(0, "")
        Me.imageList2.Images.SetKeyName(1, "")
        Me.imageList2.Images.SetKeyName(2, "")
        Me.imageList2.Images.SetKeyName(3, "")
        Me.imageList2.Images.SetKeyName(4, "")
        Me.imageList2.Images.SetKeyName(5, "")
        Me.imageList2.Images.SetKeyName(6, "")
        Me.imageList2.Images.SetKeyName(7, "")
        Me.imageList2.Images.SetKeyName(8, "")
        '
        'ContextMenuDrawWall
        '
        Me.ContextMenuDrawWall.Name = "ContextMenuDrawWall"
        Me.ContextMenuDrawWall.Size = New System.Drawing.Size(61, 4)
        '
        'LineWall
        '
        Me.LineWall.Name = "LineWall"
        Me.LineWall.Size = New System.Drawing.Size(32, 19)
        '
        'ArcWall
        '
        Me.ArcWall.Name = "ArcWall"
        Me.ArcWall.Size = New System.Drawing.Size(32, 19)
        '
        'TimerSave
        '
        Me.TimerSave.Interval = 60000
        '
        'TimerBF
        '
        Me.TimerBF.Interval = 60000
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 4)
        '
        'SplBigContainer
        '
        Me.SplBigContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplBigContainer.Location = New System.Drawing.Point(0, 82)
        Me.SplBigContainer.Name = "SplBigContainer"
        '
        'SplBigContainer.Panel1
        '
        Me.SplBigContainer.Panel1.Controls.Add(Me.BtnGjControl)
        Me.SplBigContainer.Panel1.Controls.Add(Me.GjControl1)
        Me.SplBigContainer.Panel1MinSize = 0
        '
        'SplBigContainer.Panel2
        '
        Me.SplBigContainer.Panel2.Controls.Add(Me.SplMidContainer)
        Me.SplBigContainer.Panel2MinSize = 0
        Me.SplBigContainer.Size = New System.Drawing.Size(1708, 619)
        Me.SplBigContainer.SplitterDistance = 133
        Me.SplBigContainer.TabIndex = 4
        '
        'BtnGjControl
        '
        Me.BtnGjControl.BackColor = System.Drawing.SystemColors.Window
        Me.BtnGjControl.Cursor = System.Windows.Forms.Cursors.PanWest
        Me.BtnGjControl.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnGjControl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnGjControl.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnGjControl.Location = New System.Drawing.Point(128, 0)
        Me.BtnGjControl.Name = "BtnGjControl"
        Me.BtnGjControl.Size = New System.Drawing.Size(5, 619)
        Me.BtnGjControl.TabIndex = 20
        Me.BtnGjControl.Text = ">"
        Me.BtnGjControl.UseVisualStyleBackColor = False
        '
        'GjControl1
        '
        Me.GjControl1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GjControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GjControl1.Location = New System.Drawing.Point(0, 0)
        Me.GjControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.GjControl1.Name = "GjControl1"
        Me.GjControl1.Size = New System.Drawing.Size(133, 619)
        Me.GjControl1.TabIndex = 0
        '
        'SplMidContainer
        '
        Me.SplMidContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplMidContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplMidContainer.Name = "SplMidContainer"
        '
        'SplMidContainer.Panel1
        '
        Me.SplMidContainer.Panel1.Controls.Add(Me.BtnProper)
        Me.SplMidContainer.Panel1.Controls.Add(Me.CtlProper)
        Me.SplMidContainer.Panel1MinSize = 0
        '
        'SplMidContainer.Panel2
        '
        Me.SplMidContainer.Panel2.Controls.Add(Me.pnlAttribute)
        Me.SplMidContainer.Panel2MinSize = 0
        Me.SplMidContainer.Size = New System.Drawing.Size(1571, 619)
        Me.SplMidContainer.SplitterDistance = 170
        Me.SplMidContainer.TabIndex = 0
        '
        'BtnProper
        '
        Me.BtnProper.BackColor = System.Drawing.SystemColors.Window
        Me.BtnProper.Cursor = System.Windows.Forms.Cursors.PanWest
        Me.BtnProper.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnProper.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnProper.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnProper.Location = New System.Drawing.Point(165, 0)
        Me.BtnProper.Name = "BtnProper"
        Me.BtnProper.Size = New System.Drawing.Size(5, 619)
        Me.BtnProper.TabIndex = 21
        Me.BtnProper.Text = ">"
        Me.BtnProper.UseVisualStyleBackColor = False
        '
        'CtlProper
        '
        Me.CtlProper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlProper.Location = New System.Drawing.Point(0, 0)
        Me.CtlProper.Margin = New System.Windows.Forms.Padding(4)
        Me.CtlProper.Name = "CtlProper"
        Me.CtlProper.Size = New System.Drawing.Size(170, 619)
        Me.CtlProper.TabIndex = 0
        '
        'pnlAttribute
        '
        Me.pnlAttribute.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlAttribute.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAttribute.Location = New System.Drawing.Point(0, 0)
        Me.pnlAttribute.Name = "pnlAttribute"
        '
        'pnlAttribute.Panel1
        '
        Me.pnlAttribute.Panel1.Controls.Add(Me.pnlLayer)
        '
        'pnlAttribute.Panel2
        '
        Me.pnlAttribute.Panel2.Controls.Add(Me.pnlDraw)
        Me.pnlAttribute.Size = New System.Drawing.Size(1397, 619)
        Me.pnlAttribute.SplitterDistance = 207
        Me.pnlAttribute.TabIndex = 13
        '
        'pnlLayer
        '
        Me.pnlLayer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLayer.Controls.Add(Me.BtnView)
        Me.pnlLayer.Controls.Add(Me.BtnClose)
        Me.pnlLayer.Controls.Add(Me.Tablayer)
        Me.pnlLayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLayer.Location = New System.Drawing.Point(0, 0)
        Me.pnlLayer.MinimumSize = New System.Drawing.Size(125, 4)
        Me.pnlLayer.Name = "pnlLayer"
        Me.pnlLayer.Size = New System.Drawing.Size(203, 615)
        Me.pnlLayer.TabIndex = 0
        '
        'BtnView
        '
        Me.BtnView.BackColor = System.Drawing.SystemColors.Window
        Me.BtnView.Cursor = System.Windows.Forms.Cursors.PanWest
        Me.BtnView.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnView.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnView.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnView.Location = New System.Drawing.Point(194, 0)
        Me.BtnView.Name = "BtnView"
        Me.BtnView.Size = New System.Drawing.Size(5, 611)
        Me.BtnView.TabIndex = 21
        Me.BtnView.Text = ">"
        Me.BtnView.UseVisualStyleBackColor = False
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.Location = New System.Drawing.Point(181, 1)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(15, 17)
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "×"
        Me.BtnClose.UseVisualStyleBackColor = True
        Me.BtnClose.Visible = False
        '
        'Tablayer
        '
        Me.Tablayer.Controls.Add(Me.PagePM)
        Me.Tablayer.Controls.Add(Me.PageSW)
        Me.Tablayer.Controls.Add(Me.PageCAD)
        Me.Tablayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tablayer.Location = New System.Drawing.Point(0, 0)
        Me.Tablayer.Name = "Tablayer"
        Me.Tablayer.SelectedIndex = 0
        Me.Tablayer.Size = New System.Drawing.Size(199, 611)
        Me.Tablayer.TabIndex = 0
        '
        'PagePM
        '
        Me.PagePM.Controls.Add(Me.TreeLayer)
        Me.PagePM.Location = New System.Drawing.Point(4, 22)
        Me.PagePM.Name = "PagePM"
        Me.PagePM.Padding = New System.Windows.Forms.Padding(3)
        Me.PagePM.Size = New System.Drawing.Size(191, 585)
        Me.PagePM.TabIndex = 0
        Me.PagePM.Text = "平面"
        Me.PagePM.UseVisualStyleBackColor = True
        '
        'TreeLayer
        '
        Me.TreeLayer.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeLayer.CheckBoxes = True
        Me.TreeLayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeLayer.Location = New System.Drawing.Point(3, 3)
        Me.TreeLayer.Name = "TreeLayer"
        Me.TreeLayer.Size = New System.Drawing.Size(185, 579)
        Me.TreeLayer.TabIndex = 3
        '
        'PageSW
        '
        Me.PageSW.Controls.Add(Me.TreeLayer3D)
        Me.PageSW.Location = New System.Drawing.Point(4, 22)
        Me.PageSW.Name = "PageSW"
        Me.PageSW.Padding = New System.Windows.Forms.Padding(3)
        Me.PageSW.Size = New System.Drawing.Size(191, 585)
        Me.PageSW.TabIndex = 1
        Me.PageSW.Text = "三维"
        Me.PageSW.UseVisualStyleBackColor = True
        '
        'TreeLayer3D
        '
        Me.TreeLayer3D.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeLayer3D.CheckBoxes = True
        Me.TreeLayer3D.ContextMenuStrip = Me.ContextMenuCADLayer
        Me.TreeLayer3D.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeLayer3D.LabelEdit = True
        Me.TreeLayer3D.Location = New System.Drawing.Point(3, 3)
        Me.TreeLayer3D.Name = "TreeLayer3D"
        Me.TreeLayer3D.Size = New System.Drawing.Size(185, 579)
        Me.TreeLayer3D.TabIndex = 4
        '
        'PageCAD
        '
        Me.PageCAD.Controls.Add(Me.TreeCADLayer)
        Me.PageCAD.Location = New System.Drawing.Point(4, 22)
        Me.PageCAD.Name = "PageCAD"
        Me.PageCAD.Size = New System.Drawing.Size(191, 585)
        Me.PageCAD.TabIndex = 2
        Me.PageCAD.Text = "CAD"
        Me.PageCAD.UseVisualStyleBackColor = True
        '
        'TreeCADLayer
        '
        Me.TreeCADLayer.BackColor = System.Drawing.SystemColors.HighlightText
        Me.TreeCADLayer.CheckBoxes = True
        Me.TreeCADLayer.ContextMenuStrip = Me.ContextMenuCADLayer
        Me.TreeCADLayer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeCADLayer.LabelEdit = True
        Me.TreeCADLayer.Location = New System.Drawing.Point(0, 0)
        Me.TreeCADLayer.Name = "TreeCADLayer"
        Me.TreeCADLayer.ShowNodeToolTips = True
        Me.TreeCADLayer.Size = New System.Drawing.Size(191, 585)
        Me.TreeCADLayer.TabIndex = 5
        '
        'pnlDraw
        '
        Me.pnlDraw.BackColor = System.Drawing.SystemColors.WindowText
        Me.pnlDraw.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDraw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDraw.Location = New System.Drawing.Point(0, 0)
        Me.pnlDraw.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlDraw.Name = "pnlDraw"
        Me.pnlDraw.Size = New System.Drawing.Size(1182, 615)
        Me.pnlDraw.TabIndex = 9
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1708, 731)
        Me.Controls.Add(Me.SplBigContainer)
        Me.Controls.Add(Me.MainStatus)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.nbiTools3)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "MainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = " "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.MainStatus.ResumeLayout(False)
        Me.MainStatus.PerformLayout()
        Me.ContextMenuCADLayer.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.nbiTools2.ResumeLayout(False)
        Me.nbiTools2.PerformLayout()
        Me.nbiTools.ResumeLayout(False)
        Me.nbiTools.PerformLayout()
        Me.nbiTools3.ResumeLayout(False)
        Me.nbiTools3.PerformLayout()
        Me.SplBigContainer.Panel1.ResumeLayout(False)
        Me.SplBigContainer.Panel2.ResumeLayout(False)
        CType(Me.SplBigContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplBigContainer.ResumeLayout(False)
        Me.SplMidContainer.Panel1.ResumeLayout(False)
        Me.SplMidContainer.Panel2.ResumeLayout(False)
        CType(Me.SplMidContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplMidContainer.ResumeLayout(False)
        Me.pnlAttribute.Panel1.ResumeLayout(False)
        Me.pnlAttribute.Panel2.ResumeLayout(False)
        CType(Me.pnlAttribute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAttribute.ResumeLayout(False)
        Me.pnlLayer.ResumeLayout(False)
        Me.Tablayer.ResumeLayout(False)
        Me.PagePM.ResumeLayout(False)
        Me.PageSW.ResumeLayout(False)
        Me.PageCAD.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
