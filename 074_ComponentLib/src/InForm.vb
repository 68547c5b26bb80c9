' Imports a CAD drawing into the project. A preview CadCore (srcCad), drawn in pnlshow, shows the
' source layers listed in prj_layer_in_cad and prj_layerCAD_in_pen, and the chosen objects are
' moved and appended to new layers of the main CadCore (cadobj). init and BtnOpen_Click both run
' DeleteCol, GetsrcFno, Tree_init_lode and SrcCadAddLayer in that order, because each step reads
' the collections the one before fills. A copy is a small state machine shared by the click
' handlers of both canvases: a button sets allOrpart and selectPt, a left click on the preview
' records the base point, and a left click on the main drawing records the target point, whose
' distance and angle from the base drive the copy. Each copy makes destination layers through
' InitLayer, which writes prj_layer_cad, prj_layerCAD_set and prj_layerCAD_pen2 rows, then saves
' the drawing and reloads the layer tree.
Imports CadLib
Imports CADImport
Imports CADIntoLib
Imports Func
Imports SqlDB
Imports SolvoTixLib
Public Class InForm
    Private laynameCol As New Collection '图层名称
    ''' <summary>
    ''' Supplies ProjectPath and the CadObj that InitLayer adds destination layers to.
    ''' </summary>
    Public ReckonObj As ReckonFormClass
    ''' <summary>
    ''' Main drawing that receives the copied objects; its left-click and key events are routed to
    ''' this form, and InForm_FormClosing detaches them.
    ''' </summary>
    Public cadobj As CadCore
    Public dbdata As DbClass
    Public tree As TreeView ' 树
    ''' <summary>
    ''' Preview canvas bound to pnlshow in init; it holds one layer per fno listed in
    ''' prj_layer_in_cad whose layer file exists.
    ''' </summary>
    Public srcCad As New CadCore ' 定义cad控件用类
    ''' <summary>
    ''' Project CAD folder, ReckonObj.ProjectPath followed by "CAD\"; the CadEmpty template and the
    ''' source layer files &lt;fno&gt;.DAM are read from here.
    ''' </summary>
    Private path As String
    ''' <summary>
    ''' Tested first in TreeCADLayer_AfterCheck; while it is True that handler does nothing.
    ''' </summary>
    Private IsLoad As Boolean = False
    Private IsLeveTow As Boolean = False
    ''' <summary>
    ''' True while a root check is being copied to the child nodes, so the nested child events skip
    ''' their repaint and a single repaint follows the loop.
    ''' </summary>
    Private IsLeveOne As Boolean = False
    ''' <summary>
    ''' Point-pick step: 1 waits for the base point on the preview, 2 waits for the target point on
    ''' the main drawing, 3 marks a finished copy, 0 is idle or the area-selection phase.
    ''' </summary>
    Private selectPt As Integer = 0
    ''' <summary>
    ''' Copy kind armed by the buttons: 1 all checked layers (BtnInto), 2 selected objects
    ''' (BtnQYinto and the right click), 3 objects captured from the preview view (BtnLookIn); 0
    ''' means nothing is armed.
    ''' </summary>
    Private allOrpart As Integer = 0

    ''' <summary>
    ''' Base point on the preview and target point on the main drawing, both in real coordinates
    ''' taken from TraceReal(0).
    ''' </summary>
    Private srcPt As PointDouble
    Private destpt As PointDouble
    ''' <summary>
    ''' Caches the orderid per file name, so every layer of one import shares the same
    ''' prj_layerCAD_set orderid.
    ''' </summary>
    Private OrderIdCol As New Collection
    ''' <summary>
    ''' Source layers keyed by layer name with the fno as value; enumerating it yields the fnos in
    ''' table row order.
    ''' </summary>
    Private srcfnos As New Collection
    Private srcpencodes As New Collection

    ''' <summary>
    ''' Per fno (as string key), a Collection of CadPen values keyed by pencode.
    ''' </summary>
    Private srcpens As New Collection
    ''' <summary>
    ''' Reverse map of srcfnos: the layer name keyed by fno.
    ''' </summary>
    Private srclayers As New Collection
    ''' <summary>
    ''' Filled by GetSeeObj: lookFnoCol lists, without keys, each source fno that had objects in
    ''' view, and lookFidCol holds a Collection of those object ids under the fno as key.
    ''' </summary>
    Private lookFnoCol As New Collection
    Private lookFidCol As New Collection
    ''' <summary>
    ''' While Style is 2, preview left clicks read a text caption into TextName instead of picking a
    ''' point; each copy button sets it back to 1.
    ''' </summary>
    Private Style As Integer = 1 '等于1表示 2表示名称提取
    ''' <summary>
    ''' Must run before the form is used: it wires the event handlers, prepares the project CAD
    ''' folder and loads the source layers. CadEmpty.DAM is added to the preview first; if that
    ''' fails nothing else is loaded, and the handlers stay attached.
    ''' </summary>
    Public Sub init(ByVal rc As ReckonFormClass, ByVal cd As CadCore, ByVal db As DbClass, ByVal te As TreeView)
        ReckonObj = rc
        cadobj = cd
        dbdata = db
        tree = te
        ' These two handlers on the shared cadobj are the ones removed in InForm_FormClosing.
        AddHandler cadobj.ComponentLeftClick, AddressOf DestComponentLeftClick
        AddHandler cadobj.ComponentKeyPress, AddressOf destKeyPress
        AddHandler srcCad.ComponentLeftClick, AddressOf SrcComponentLeftClick
        AddHandler srcCad.ComponentRightClick, AddressOf ComponentSelectRightClick
        AddHandler srcCad.ComponentKeyPress, AddressOf SrcKeyPress '事件键盘取消绘制，重新绘制
        Me.path = Me.ReckonObj.ProjectPath & "CAD\"
        ' Binds the preview to pnlshow; later SrcToReal calls map pnlshow's corners to real
        ' coordinates through it.
        srcCad.SetImpGraphyObj(Me, Me.pnlshow)
        Me.srcCad.SetSysPath(path)
        '将标准模板拷贝到工程目录下
        CopyProjInfo(sysPath & "\data\default\", path)
        '载入图层数据
        If Not srcCad.AddLayer(path & "CadEmpty.DAM", "back", 1, -1) Then
            MsgBox("载入图层数据不成功")
            Exit Sub
        End If
        ' Clear, read from the database, rebuild the tree, then load the layer files: the tree and
        ' the layer load both read srcfnos and srclayers, which GetsrcFno fills.
        Call DeleteCol()
        Call GetsrcFno()
        Call Tree_init_lode()
        SrcCadAddLayer()
    End Sub
    ''' <summary>
    ''' Reads the source layer list and its pens from the database. The first row's fileName becomes
    ''' DXFFile and the text box value. Both maps are keyed, so a duplicate layer name or fno in
    ''' prj_layer_in_cad makes Collection.Add throw. An empty table exits before the pen query and
    ''' leaves srcpens empty.
    ''' </summary>
    Private Sub GetsrcFno()
        Dim sql As String = "select * from prj_layer_in_cad"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询构件CAD出错") Then Exit Sub
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count = 0 Then Exit Sub
            DXFFile = ds.Tables(0).Rows(0).Item("fileName")
            Me.TextFileName.Text = DXFFile
            For i = 0 To ds.Tables(0).Rows.Count - 1
                srcfnos.Add(ds.Tables(0).Rows(i).Item("fno"), ds.Tables(0).Rows(i).Item("layername"))
                srclayers.Add(ds.Tables(0).Rows(i).Item("layername"), ds.Tables(0).Rows(i).Item("fno"))
            Next
            ' ds is reused for the second query; pens are grouped under their fno so
            ' SrcCadAddLayer and InitLayer can fetch all pens of one layer at once.
            sql = "select * from prj_layerCAD_in_pen"
            g_db.SqlParameters.Clear()
            If Not g_db.QueryInterfacePara(sql, ds, "查询导入CAD笔形出错") Then Exit Sub
            Dim pencols As Collection
            Dim cadPen As CADIntoLib.CadPen
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' Reset before each row so that no field carries over from the previous pen.
                cadPen = Nothing
                cadPen.pencode = ds.Tables(0).Rows(i).Item("id")
                cadPen.fno = ds.Tables(0).Rows(i).Item("fno")
                cadPen.r = ds.Tables(0).Rows(i).Item("pencolorr")
                cadPen.g = ds.Tables(0).Rows(i).Item("pencolorg")
                cadPen.b = ds.Tables(0).Rows(i).Item("pencolorb")
                cadPen.penwidth = ds.Tables(0).Rows(i).Item("penwidth")
                ' Collection keys are strings, so the fno is matched by its text. The first pen of
                ' a layer creates that layer's group: rows (fno 5, pen 1), (fno 5, pen 2), (fno 8,
                ' pen 1) give a group "5" with two pens and a group "8" with one.
                If srcpens.Contains(ds.Tables(0).Rows(i).Item("fno")) Then
                    pencols = srcpens.Item(CStr(ds.Tables(0).Rows(i).Item("fno")))
                    pencols.Add(cadPen, cadPen.pencode)
                Else
                    pencols = New Collection
                    pencols.Add(cadPen, cadPen.pencode)
                    srcpens.Add(pencols, cadPen.fno)
                End If
            Next
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds TreeCADLayer as one checked root with a checked child per source layer. Each
    ''' child's Name holds the fno as text, which AfterCheck and CopyGraphy turn back into the layer
    ''' number. With no source layers the tree stays empty, and CopyGraphy then stops at once.
    ''' </summary>
    Private Sub Tree_init_lode()
        Me.TreeCADLayer.Nodes.Clear()
        Dim src As Integer = 0
        If Not Me.srcfnos Is Nothing Then

            If Me.srcfnos.Count = 0 Then Exit Sub
            Dim layname As String
            Dim node As Windows.Forms.TreeNode
            Dim root As Windows.Forms.TreeNode = Me.TreeCADLayer.Nodes.Add("所有CAD图层")
            root.Checked = True
            For i = 1 To Me.srcfnos.Count
                ' srcfnos is read by position from 1; the fno then looks up the layer name in
                ' srclayers.
                src = Me.srcfnos.Item(i)
                layname = Me.srclayers.Item(CStr(src))
                node = root.Nodes.Add(layname)
                node.Name = src
                node.Checked = True
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds each source layer whose layer file exists to the preview, gives it its pens as line
    ''' colors and fill brushes, and makes it visible and selected. It then fits the view to the
    ''' layers that loaded. A failed AddLayer ends the sub before ViewAll; a missing file is just
    ''' skipped.
    ''' </summary>
    Private Sub SrcCadAddLayer()
        Dim pencols As Collection
        Dim fno As Integer
        Dim fnos() As Integer = Nothing
        For Each fno In srcfnos
            ' The layer files are <fno>.DAM as CadCore.CreateLayerFile names them (the name was written ".dam",
            ' the same file on Windows but not on a case-sensitive file system)
            If IO.File.Exists(path & fno & ".DAM") Then
                If Not srcCad.AddLayer(path & fno & ".DAM", fno, fno, -1) Then
                    MsgBox("载入图层数据" & fno & "不成功")
                    Exit Sub
                End If
                Dim layer As New GLayer
                layer.Visiable = True
                layer.UseLayerStyle = False
                layer.NeedLabel = False
                layer.Selected = True
                If srcpens.Contains(fno) Then
                    pencols = srcpens.Item(CStr(fno))
                    For Each cadpen As CADIntoLib.CadPen In pencols
                        srcCad.AddLayerColor(fno, cadpen.pencode, cadpen.r, cadpen.g, cadpen.b, 1)
                        srcCad.AddLayerBrush(fno, cadpen.pencode, 2, cadpen.r, cadpen.g, cadpen.b, cadpen.r, cadpen.g, cadpen.b)
                    Next
                End If
                srcCad.SetLayerInfo(fno, layer)
                ' fnos grows by one per loaded layer: Nothing becomes a one-element array, length
                ' n becomes n+1, and the new last slot gets the fno. If no layer file exists, fnos
                ' is still Nothing when it reaches ViewAll.
                If fnos Is Nothing Then
                    ReDim Preserve fnos(0)
                Else
                    ReDim Preserve fnos(fnos.Length)
                End If
                fnos(fnos.Length - 1) = fno
            End If


        Next
        srcCad.ViewAll(fnos)
    End Sub

    ''' <summary>
    ''' Lets the user pick a DXF or DWG file, converts a DWG to a DXF beside it, and loads the
    ''' result into the preview through LoadCADClass. It then drops the preview layers and rebuilds
    ''' the collections, tree and layers in the same order as init.
    ''' </summary>
    Private Sub BtnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpen.Click
        Dim fd As New OpenFileDialog
        Dim doc As String
        ' The dialog opens in the folder of the file already named in TextFileName when that
        ' folder exists, and otherwise in Project under the startup folder.
        If Me.TextFileName.Text = "" Then
            fd.InitialDirectory = Application.StartupPath & "\Project"
        Else
            doc = Me.TextFileName.Text
            If doc.Contains("\") Then
                doc = doc.Substring(0, doc.LastIndexOf("\"))
                If IO.Directory.Exists(doc) Then
                    fd.InitialDirectory = doc
                Else

                    fd.InitialDirectory = Application.StartupPath & "\Project"
                End If
            Else
                fd.InitialDirectory = Application.StartupPath & "\Project"
            End If
        End If


        fd.Filter = "CAD文件(*.dxf;*dwg)|*.dxf;*.dwg"
        fd.Title = "导入Cad"
        If fd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        PubModule.DXFFile = fd.FileName
        Me.TextFileName.Text = PubModule.DXFFile
        '如果是dwg转换
        If PubModule.DXFFile.Substring(PubModule.DXFFile.LastIndexOf("."c) + 1, 3) = "dwg" OrElse _
         PubModule.DXFFile.Substring(PubModule.DXFFile.LastIndexOf("."c) + 1, 3) = "DWG" Then
            ' The extension test takes the three characters after the last dot and accepts only an
            ' all-lower or all-upper dwg. The converted file keeps the path and base name, so
            ' D:\a\plan.dwg becomes D:\a\plan.dxf. A failed conversion ends the import.
            Dim DwgDxf As New DwgToDXFClass
            Dim dxfFileName As String = PubModule.DXFFile.Substring(0, PubModule.DXFFile.LastIndexOf("."c)) & ".dxf"
            If Not DwgDxf.DWGFileTODXFFile(PubModule.DXFFile, dxfFileName) Then
                Exit Sub
            End If
            PubModule.DXFFile = dxfFileName
        End If
        Dim LoadCAD As New LoadCADClass
        LoadCAD.LoadCAD(srcCad, path, PubModule.DXFFile, TreeCADLayer, True)
        srcCad.DelLayer(-1, False)
        ' This is the same four-step rebuild as in init, run after the load and DelLayer, so the
        ' caches and tree are refilled from scratch.
        Call DeleteCol()
        Call GetsrcFno()
        Call Tree_init_lode()
        SrcCadAddLayer()
    End Sub
    ''' <summary>
    ''' 复制工程信息
    ''' </summary>
    ''' <param name="SysPath"></param>
    ''' <param name="ProjectPath"></param>
    ''' <remarks></remarks>
    Private Sub CopyProjInfo(ByVal SysPath As String, ByVal ProjectPath As String)
        ' The four CadEmpty files (.DAD, .DAI, .DAX, .DAM) are copied when the folder is new, or
        ' when it exists but lacks CadEmpty.DAD. Only that one file decides the copy, and
        ' File.Copy is called without overwrite, so it throws if one of the other three is already
        ' present.
        If Not IO.Directory.Exists(ProjectPath) Then
            IO.Directory.CreateDirectory(ProjectPath)
            IO.File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
            IO.File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
            IO.File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
            IO.File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
        Else
            If Not IO.File.Exists(ProjectPath & "\CadEmpty.DAD") Then
                IO.File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
                IO.File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
                IO.File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
                IO.File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
            End If
        End If
    End Sub
#Region "拿取工程图信息"

    ''' <summary>
    ''' Checking the root sets every child to the root's state, and each child change re-enters this
    ''' handler to update that layer's Visiable flag in the preview. IsLeveOne holds off the
    ''' repaints of those nested calls, so a root toggle repaints once after the loop, and a single
    ''' child toggle repaints right away.
    ''' </summary>
    Private Sub TreeCADLayer_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeCADLayer.AfterCheck
        If IsLoad Then Exit Sub
        If e.Node.Level = 0 Then
            IsLeveOne = True
            Dim treenode As TreeNode = Nothing
            For Each treenode In e.Node.Nodes
                treenode.Checked = e.Node.Checked
            Next
            IsLeveOne = False

        Else
            Dim layerinfo As New GLayer
            ' Node.Name carries the fno as text. The layer info is read, its visibility changed
            ' and written back, so the layer's other settings keep their values.
            srcCad.GetLayerInfo(e.Node.Name, layerinfo)
            layerinfo.Visiable = e.Node.Checked
            srcCad.SetLayerInfo(e.Node.Name, layerinfo)

            IsLeveTow = False
        End If
        If IsLeveOne Or IsLeveTow Then Exit Sub

        srcCad.Repaint(1)
    End Sub

    ''' <summary>
    ''' Arms a whole-layer copy: the next preview left click is the base point, and after the target
    ''' click DestComponentLeftClick copies every checked layer.
    ''' </summary>
    Private Sub BtnInto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInto.Click
        If Me.srcCad Is Nothing Then Exit Sub
        Me.Style = 1
        allOrpart = 1
        selectPt = 1 '选择基准点
        srcCad.SetTool(ToolInfo.StartComponent, Nothing, True)
        srcCad.SetCursor(CursorType.Copy)
        srcCad.SetTipInfo(TipType.NormalMessage, "请选择基准确点", "")
    End Sub

#End Region
#Region "复制图段"

    ''' <summary>
    ''' This is the second click of a copy, and it only acts when selectPt is 2. The offset is the
    ''' distance between the two points, so base (0,0) and target (3,4) give 5; the angle comes from
    ''' GetLineAngle(destpt, srcPt). Both go to GetMoveObj in the copy routine picked by allOrpart.
    ''' Afterwards selectPt 3 makes further clicks do nothing until a button arms a new copy.
    ''' </summary>
    Private Sub DestComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not (selectPt = 1 OrElse selectPt = 2) Then Exit Sub
        If selectPt = 2 Then
            destpt.EqualTo(cadobj.TraceReal(0))
            Call cadobj.SetTool(ToolInfo.None, Nothing, True)
            Call cadobj.SetCursor(CursorType.Normal)
            Call cadobj.SetTipInfo(TipType.None, "", "")
            Dim Tong_Offlen As Double = ComponentMath.CalcDistance(srcPt, destpt)
            Dim Tong_angle As Double = ComponentMath.GetLineAngle(destpt, srcPt)
            If allOrpart = 1 Then
                CopyGraphy(Tong_Offlen, Tong_angle)
            ElseIf allOrpart = 2 Then
                CopyPartGraphy(Tong_Offlen, Tong_angle)
            ElseIf allOrpart = 3 Then
                LookCopy(Tong_Offlen, Tong_angle)
            End If
            ' Resetting allOrpart makes a later preview right click fall through
            ' ComponentSelectRightClick's first check.
            allOrpart = 0
            selectPt = 3
            Me.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Style 2 takes precedence: the click reads the caption of the first text object in the
    ''' selection into TextName and re-arms name picking. Otherwise, when selectPt is 1, the click
    ''' records the base point, arms the main drawing for the target point, and hides this form
    ''' until the copy ends or Escape is pressed.
    ''' </summary>
    Private Sub SrcComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Me.Style = 2 Then
            srcCad.GetSelectedObj()

            If Not srcCad.SelectFno Is Nothing Then
                Dim selectObj As GraphicsBlock
                Dim gr As New GraphyRec
                ' SelectFno and SelectFid are parallel arrays: entry i gives the layer and object
                ' of the i-th selected object.
                For i = 0 To srcCad.SelectFno.Length - 1
                    gr = New GraphyRec
                    selectObj = srcCad.GetObjValue(srcCad.SelectFno(i), srcCad.SelectFid(i), gr)
                    If TypeOf selectObj Is TextObjectBlock Then
                        Me.TextName.Text = gr.caption
                        Exit For
                    End If

                Next
            End If
            Call srcCad.SetTool(ToolInfo.None, Nothing, True)
            Call srcCad.SetCursor(CursorType.NameGet)
            Call srcCad.SetTipInfo(TipType.NormalMessage, "请选择构件", "")
            Call srcCad.Repaint(1)
            Call srcCad.ResetTracePS()
            Call srcCad.ClearSelected(True)
            Exit Sub
        End If
        If Not (selectPt = 1 OrElse selectPt = 2) Then Exit Sub
        If selectPt = 1 Then '选择目标点
            srcPt.EqualTo(srcCad.TraceReal(0))
            Call srcCad.SetTool(ToolInfo.None, Nothing, True)
            Call srcCad.SetCursor(CursorType.Normal)
            Call srcCad.SetTipInfo(TipType.None, "", "")
            Call cadobj.SetTool(ToolInfo.StartComponent, Nothing, True)
            Call cadobj.SetCursor(CursorType.Copy)
            Call cadobj.SetTipInfo(TipType.NormalMessage, "请选择目标点", "")
            Me.Visible = False
            selectPt = 2
        End If
    End Sub


    ''' <summary>
    ''' Key code 27 is Escape. It cancels any armed copy and returns the preview to normal. The main
    ''' drawing's tool is left as it is, but with selectPt at 0 its clicks are ignored.
    ''' </summary>
    Private Sub SrcKeyPress(ByVal key As Integer)
        If key = 27 Then
            selectPt = 0
            allOrpart = 0
            Call srcCad.SetTool(ToolInfo.None, Nothing, True)
            Call srcCad.SetCursor(CursorType.Normal)
            Call srcCad.SetTipInfo(TipType.None, "", "")
            Me.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Escape on the main drawing resets both canvases and shows the form again, so it also cancels
    ''' a copy that is waiting for its target point.
    ''' </summary>
    Private Sub destKeyPress(ByVal key As Integer)
        If key = 27 Then
            selectPt = 0
            allOrpart = 0
            Call srcCad.SetTool(ToolInfo.None, Nothing, True)
            Call srcCad.SetCursor(CursorType.Normal)
            Call srcCad.SetTipInfo(TipType.None, "", "")
            Call cadobj.SetTool(ToolInfo.None, Nothing, True)
            Call cadobj.SetCursor(CursorType.Normal)
            Call cadobj.SetTipInfo(TipType.None, "", "")
            Me.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' 复制原图的图段
    ''' </summary>
    ''' <param name="Offlen"></param>
    ''' <param name="Angle"></param>
    ''' <remarks></remarks>
    Private Sub CopyGraphy(ByVal Offlen As Double, ByVal Angle As Double)
        ' Copies every object of every checked preview layer to new layers of the main drawing,
        ' each moved by Offlen along Angle and given a new fid from ProjFid. The import name is
        ' GetNextName of TextName, or of DXFFile when TextName is empty. InitLayer runs for each
        ' checked layer before its objects are fetched, so a checked layer with no objects still
        ' gets an empty destination layer and its database rows.
        Dim ProgressObj As New MarqueeProgressClass
        Dim destFno As Integer
        Try
            ProgressObj.StartProgress("正在导入")

            Dim name As String
            If Me.TextName.Text = "" Then
                name = GetNextName(PubModule.DXFFile)
            Else
                name = GetNextName(Me.TextName.Text)
            End If

            If Me.TreeCADLayer.Nodes.Count = 0 Then
                ' Exit Sub inside Try still runs Finally, which ends the progress bar, but it
                ' skips the focus call and the completion message.
                Exit Sub
            End If
            Dim root As TreeNode = Me.TreeCADLayer.Nodes(0)
            Dim treenode As TreeNode
            Dim lname As String
            Dim src As Integer
            Dim objectList() As Integer
            Dim object_obj As GraphicsBlock
            Dim rcrd As New GraphyRec
            For i = 0 To root.Nodes.Count - 1
                treenode = root.Nodes(i)
                If treenode.Checked Then
                    lname = treenode.Text
                    src = CInt(treenode.Name)
                    Call InitLayer(lname, name, src, destFno)
                    objectList = Nothing

                    Call srcCad.GetAllObjs(src, objectList)
                    If objectList Is Nothing Then Continue For
                    For j = 0 To objectList.Length - 1
                        object_obj = srcCad.GetObjValue(src, objectList(j))
                        If object_obj Is Nothing Then Continue For
                        ' rcrd is shared across iterations and overwritten by each GetRecByfid
                        ' call; only its fid is replaced before the append.
                        srcCad.GetRecByfid(src, objectList(j), rcrd)
                        ' GetMoveObj writes the moved object back through its last argument; if
                        ' that comes back as Nothing, the object is skipped.
                        Call LayerObjectClass.GetMoveObj(object_obj, Offlen, Angle, object_obj)
                        If object_obj Is Nothing Then Continue For

                        rcrd.fid = ProjFid.NextVal
                        cadobj.AppendObject(destFno, object_obj, rcrd)
                    Next
                End If
            Next
            cadobj.Repaint(1)
            ' After saving, LayerCADClass reloads the caller's tree from cadobj and g_db so that
            ' the tree can list the layers just added.
            cadobj.Save()
            Dim layerClass As New LayerCADClass
            layerClass.CadObj = cadobj
            layerClass.dbData = g_db
            layerClass.LayerLoad(Me.tree)

        Finally
            ProgressObj.EndProgress()
        End Try
        cadobj.PanelDraw.Focus()

        MsgBox("导入完成")
    End Sub
    ''' <summary>
    ''' Creates one destination layer for a copy and returns its number in destfno. The number is
    ''' the next fno from prj_layer_cad plus CADpaperID * 100000; for example, max(fno) 41 and
    ''' CADpaperID 3 give 42 + 300000 = 300042. The layer is loaded from &lt;destfno&gt;.DAM, or
    ''' from &lt;destfno&gt;.MAP when no .DAM exists. The source layer's pens are then copied to
    ''' prj_layerCAD_pen2 and to the layer's colors and brushes.
    ''' </summary>
    Public Sub InitLayer(ByVal LayerName As String, ByVal filename As String, ByVal srcfno As Integer, ByRef destfno As Integer)
        Dim id As Integer
        ' id receives the fno written to prj_layer_cad (the ByRef fno of AddPrj_layer_CAD), not
        ' that row's id; the pen rows below are stored under this value rather than under destfno.
        AddPrj_layer_CAD(filename, LayerName, id)
        destfno = id + CADpaperID * 100000

        ' The layer file goes into ProjectPath itself, not into the CAD folder that holds the
        ' preview's source layers.
        ReckonObj.CadObj.CreateLayerFile(ReckonObj.ProjectPath, destfno)
        If IO.File.Exists(ReckonObj.ProjectPath & destfno & ".DAM") Then
            If Not ReckonObj.CadObj.AddLayer(ReckonObj.ProjectPath & destfno & ".DAM", destfno, destfno, -1) Then

                ' When this happens, the prj_layer_cad row has already been written, and the layer
                ' settings, the prj_layerCAD_set row and the pens are not added.
                MsgBox("增加CAD图层不成功!", MsgBoxStyle.Information)
                Exit Sub
            End If
        Else
            If Not ReckonObj.CadObj.AddLayer(ReckonObj.ProjectPath & destfno & ".MAP", destfno, destfno, -1) Then

                MsgBox("增加CAD图层不成功!", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If
        Dim layer As New GLayer
        layer.Selected = True
        layer.UseLayerStyle = False
        layer.NeedLabel = False
        ReckonObj.CadObj.SetLayerInfo(destfno, layer)
        ' The layer is recorded as shown (layershow 1), with the orderid shared by this import's
        ' file name.
        Insert_prj_layerCAD_set(filename, LayerName, 1)
        Dim pencols As Collection
        Dim cadPen As CADIntoLib.CadPen
        If srcpens.Contains(srcfno) Then
            pencols = srcpens.Item(CStr(srcfno))
            For Each cadPen In pencols
                Insert_prj_layerCAD_pen2(id, cadPen.pencode, cadPen.penwidth, cadPen.r, cadPen.g, cadPen.b)
                ' Colors and brushes are added to cadobj using the pen's own width, whereas the
                ' preview used width 1 for the same pens.
                cadobj.AddLayerColor(CInt(destfno), cadPen.pencode, cadPen.r, cadPen.g, cadPen.b, cadPen.penwidth)
                cadobj.AddLayerBrush(CInt(destfno), cadPen.pencode, 2, cadPen.r, cadPen.g, cadPen.b, cadPen.r, cadPen.g, cadPen.b)
            Next

        End If
    End Sub


    ''' <summary>
    ''' Inserts (id, filename, layername, fno) using the next id and fno from GetNextPrj_layer_cad,
    ''' and hands the fno back to the caller. If that lookup's query fails, id stays 1 and fno keeps
    ''' the value it came in with.
    ''' </summary>
    Private Sub AddPrj_layer_CAD(ByVal filename As String, ByVal layername As String, ByRef fno As Integer)
        Dim id As Integer = 1
        GetNextPrj_layer_cad(id, fno)
        Dim sql As String = "insert into Prj_layer_cad values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(filename)
        ' Layer names are cut to their first 50 characters, so a 60-character name keeps
        ' characters 0 to 49.
        If layername.Length > 50 Then
            layername = layername.Substring(0, 50)
        End If
        g_db.SqlParameters.Add(layername)
        g_db.SqlParameters.Add(fno)
        g_db.ExecSQLPara(sql, True, "插入CAD图层表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes (filename, layername, layershow, orderid). The orderid is fixed on the first call for
    ''' a file name, as max(orderid)+1 from prj_layerCAD_set or 1 when the table is empty. Later
    ''' layers of that name reuse it from OrderIdCol, so with max 4 every layer of plan.dxf2 gets 5.
    ''' </summary>
    Private Sub Insert_prj_layerCAD_set(ByVal filename As String, ByVal layername As String, ByVal layershow As Integer)
        Dim sql As String = ""
        Dim ds As DataSet = Nothing
        Dim maxorderid As Integer = 0
        If Me.OrderIdCol.Contains(filename) Then
            maxorderid = Me.OrderIdCol.Item(filename)
        Else
            sql = "select max(orderid) from prj_layerCAD_set "
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, ds, "")
            If ds.Tables(0).Rows.Count = 0 Then
                maxorderid = 1
            Else

                ' MAX over an empty table yields one row holding NULL, so this branch covers the
                ' empty case; the Rows.Count test covers a result with no rows at all.
                If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
                    maxorderid = 1
                Else
                    maxorderid = CInt(ds.Tables(0).Rows(0)(0)) + 1
                End If

            End If
            OrderIdCol.Add(maxorderid, filename)
        End If


        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(filename)
        If layername.Length > 50 Then
            layername = layername.Substring(0, 50)
        End If
        g_db.SqlParameters.Add(layername)
        g_db.SqlParameters.Add(layershow)
        g_db.SqlParameters.Add(maxorderid)
        If Not g_db.ExecSQLPara("insert into prj_layerCAD_set values(?, ?, ?,?)", True, "新建图层", CommandType.Text) Then Exit Sub
    End Sub
    ''' <summary>
    ''' Returns the next id and fno as max+1 of each column. Only the id column is tested for NULL,
    ''' and an empty table gives id 1 and fno BaseComponet.CADFNO. It returns False only when the
    ''' query fails, and then both ByRef values are left untouched.
    ''' </summary>
    Private Function GetNextPrj_layer_cad(ByRef id As Integer, ByRef fno As Integer) As Boolean
        Dim ds As DataSet = Nothing

        Dim sql As String = "select max(id),max(fno) from Prj_layer_cad "
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "CAD图层表出错!") Then
            Return False
        End If
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            id = 1
            fno = BaseComponet.CADFNO
        Else
            id = CInt(ds.Tables(0).Rows(0)(0)) + 1
            fno = CInt(ds.Tables(0).Rows(0)(1)) + 1
        End If
        ds.Dispose()
        ds = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Column order is destfno, pencode, penwidth, r, g, b; InitLayer passes the prj_layer_cad fno
    ''' as the first value.
    ''' </summary>
    Private Sub Insert_prj_layerCAD_pen2(ByVal destfno As Integer, ByVal pencode As Integer, ByVal penwidth As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        Dim sql As String
        sql = "insert into prj_layerCAD_pen2 values(?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(destfno)
        g_db.SqlParameters.Add(pencode)
        g_db.SqlParameters.Add(penwidth)
        g_db.SqlParameters.Add(r)
        g_db.SqlParameters.Add(g)
        g_db.SqlParameters.Add(b)
        g_db.ExecSQLPara(sql, False, "插入构建公共实例属性出错", CommandType.Text)
    End Sub


    ''' <summary>
    ''' Arms an area copy in two phases. With selectPt 0, preview left clicks pick no point while
    ''' the preview is reset to plain selection with the name-get cursor. The right click, handled
    ''' by ComponentSelectRightClick, then takes the selection and asks for the base point.
    ''' </summary>
    Private Sub BtnQYinto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnQYinto.Click
        If Me.srcCad Is Nothing Then Exit Sub
        Me.Style = 1
        allOrpart = 2
        selectPt = 0 '区域选择标志不选择点
        srcCad.SetTool(ToolInfo.None, Nothing, True)

        srcCad.SetCursor(CursorType.NameGet)
        srcCad.SetTipInfo(TipType.NormalMessage, "请选择构件", "")
        srcCad.Repaint(1)
        Call srcCad.ResetTracePS()
        Call srcCad.ClearSelected(True)
    End Sub
    ''' <summary>
    ''' Ignored until a copy button has set allOrpart. It refreshes the selection that
    ''' CopyPartGraphy later reads from SelectFno and SelectFid, and it always switches to a partial
    ''' copy (allOrpart 2), so a right click after BtnInto or BtnLookIn also turns that copy into a
    ''' copy of the selected objects.
    ''' </summary>
    Private Sub ComponentSelectRightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If allOrpart = 0 Then Exit Sub
        srcCad.GetSelectedObj()
        allOrpart = 2
        selectPt = 1 '选择基准点
        srcCad.SetTool(ToolInfo.StartComponent, Nothing, True)
        srcCad.SetCursor(CursorType.Copy)
        srcCad.SetTipInfo(TipType.NormalMessage, "请选择基准确点", "")
    End Sub
    ''' <summary>
    ''' 局部复制图段
    ''' </summary>
    ''' <param name="offlen"></param>
    ''' <param name="angle"></param>
    ''' <remarks></remarks>
    Private Sub CopyPartGraphy(ByVal offlen As Double, ByVal angle As Double)
        ' Copies only the selected preview objects, and does nothing if the selection is empty.
        ' destfnos maps each source fno (as a string key) to the destination layer made for it, so
        ' InitLayer runs once per source layer. For example, selected objects on layers 5, 5, 8
        ' create two layers, and the second object of layer 5 reuses the first one's destination.
        If srcCad.SelectFno Is Nothing Then Exit Sub
        If srcCad.SelectFno.Length = 0 Then Exit Sub
        Dim destfnos As New Collection
        Dim ProgressObj As New MarqueeProgressClass
        Dim destFno As Integer
        Try
            ProgressObj.StartProgress("正在导入")
            Dim name As String
            If Me.TextName.Text = "" Then
                name = GetNextName(PubModule.DXFFile)
            Else
                name = GetNextName(Me.TextName.Text)
            End If
            Dim src As Integer
            Dim lname As String
            Dim object_obj As GraphicsBlock
            Dim rcrd As New GraphyRec
            For i = 0 To srcCad.SelectFno.Length - 1
                src = srcCad.SelectFno(i)
                ' Selected objects on layers not listed in prj_layer_in_cad are not copied.
                If Me.srclayers.Contains(src) = False Then
                    Continue For
                End If
                lname = Me.srclayers.Item(CStr(src))
                If destfnos.Contains(srcCad.SelectFno(i)) = False Then
                    InitLayer(lname, name, src, destFno)
                    destfnos.Add(destFno, src)
                Else
                    destFno = destfnos.Item(CStr(src))
                End If

                object_obj = srcCad.GetObjValue(srcCad.SelectFno(i), srcCad.SelectFid(i))
                srcCad.GetRecByfid(srcCad.SelectFno(i), srcCad.SelectFid(i), rcrd)
                If object_obj Is Nothing Then Continue For
                Call LayerObjectClass.GetMoveObj(object_obj, offlen, angle, object_obj)
                If object_obj Is Nothing Then Continue For
                rcrd.fid = ProjFid.NextVal
                cadobj.AppendObject(destFno, object_obj, rcrd)
            Next
            cadobj.Repaint(1)
            cadobj.Save()
            Dim layerClass As New LayerCADClass
            layerClass.CadObj = cadobj
            layerClass.dbData = g_db
            layerClass.LayerLoad(Me.tree)
        Finally
            ProgressObj.EndProgress()


        End Try
        cadobj.PanelDraw.Focus()

        MsgBox("导入完成")
    End Sub
    ''' <summary>
    ''' Finds a file name not yet used in prj_layer_cad by appending a number. Any ".dxf" is dropped
    ''' only to build the LIKE pattern; the name returned is built from srcName unchanged. For each
    ''' stored name, srcName is removed, and a numeric remainder pushes num past it: stored plan,
    ''' plan1, plan2 give remainders "", "1", "2" and the result plan3. With no match srcName comes
    ''' back unchanged, and a failed query gives srcName &amp; "1".
    ''' </summary>
    Private Function GetNextName(ByVal srcName As String) As String
        Dim realName As String = ""
        ' A name ending in .dxf loses its last four characters; a .dxf elsewhere in the name is
        ' removed wherever it occurs, so a.dxf.bak becomes a.bak.
        If srcName.Contains(".dxf") Then
            If srcName.Length >= 4 Then
                Dim doc As String = srcName.Substring(srcName.Length - 4)
                If doc = ".dxf" Then
                    realName = srcName.Substring(0, srcName.Length - 4)
                Else
                    realName = srcName.Replace(".dxf", "")
                End If
            Else
                realName = srcName.Replace(".dxf", "")
            End If

        Else
            realName = srcName
        End If
        Dim ds As DataSet = Nothing
        Dim sql As String = "select fileName from prj_layer_cad where fileName like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(realName & "%")
        If Not g_db.QueryInterfacePara(sql, ds, "") Then
            Return srcName & "1"
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return srcName
        End If
        Dim str As String = ""
        Dim num As Integer = 1
        For i = 0 To ds.Tables(0).Rows.Count - 1
            str = CStr(ds.Tables(0).Rows(i).Item("filename")).Replace(srcName, "")
            If Not IsNumeric(str) Then Continue For
            ' num never decreases: a remainder equal to num raises it by one, a larger one sets it
            ' to remainder+1, and a smaller one leaves it. Rows plan2 then plan1 therefore give 3
            ' and then still 3.
            If num <> CInt(str) Then
                If num <= CInt(str) Then
                    num = CInt(str) + 1
                End If
            Else
                num = num + 1
            End If
        Next
        Return srcName & num
    End Function

#End Region

    ''' <summary>
    ''' Detaches this form's handlers from the main drawing, drops the preview and the look-in
    ''' caches, and sets the caller's component mode back to none.
    ''' </summary>
    Private Sub InForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler cadobj.ComponentLeftClick, AddressOf DestComponentLeftClick
        RemoveHandler cadobj.ComponentKeyPress, AddressOf destKeyPress
        Me.srcCad = Nothing
        Me.lookFnoCol.Clear()
        Me.lookFidCol.Clear()
        Me.lookFnoCol = Nothing
        Me.lookFidCol = Nothing
        ReckonObj.SetComponentMode(ComponentType.None)

    End Sub
    '删除搜索的CAD图层
    Private Sub DeleteCol()
        ' Must run before GetsrcFno, whose keyed Adds would throw on keys left over from the
        ' previous load; the look-in caches and OrderIdCol are kept.
        srcpencodes.Clear()
        srcpens.Clear()
        srcfnos.Clear()
        srclayers.Clear()
    End Sub
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any text that is not numeric, including an empty box, is replaced with 1; that assignment
    ''' raises TextChanged again, which then finds a number and stops.
    ''' </summary>
    Private Sub TextBoxScaling_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxScaling.TextChanged
        If Not IsNumeric(TextBoxScaling.Text) Then
            TextBoxScaling.Text = 1
        End If
    End Sub

    ''' <summary>
    ''' Captures the objects inside the preview's current view through GetSeeObj at the moment of
    ''' this click, then arms the base point. LookCopy copies exactly that capture, so panning
    ''' between the button and the target click does not change what is copied.
    ''' </summary>
    Private Sub BtnLookIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLookIn.Click
        Me.Style = 1
        allOrpart = 3
        selectPt = 1 '选择基准点
        GetSeeObj()
        srcCad.SetTool(ToolInfo.StartComponent, Nothing, True)
        srcCad.SetCursor(CursorType.Copy)
        srcCad.SetTipInfo(TipType.NormalMessage, "请选择基准确点", "")


    End Sub
    '显示复制
    Private Sub SeeCopy(ByVal offlen As Double, ByVal angle As Double)
        ' Works like LookCopy but searches the view rectangle at copy time instead of using a
        ' capture. InitLayer runs for every source layer, including one with nothing in view. The
        ' moved objects are appended just as in the other copy routines.
        If Not Me.srcfnos Is Nothing Then
            If Me.srcfnos.Count = 0 Then Exit Sub
            Dim destfnos As New Collection
            Dim ProgressObj As New MarqueeProgressClass
            Dim destFno As Integer
            Try
                ProgressObj.StartProgress("正在导入")
                Dim name As String
                If Me.TextName.Text = "" Then
                    name = GetNextName(PubModule.DXFFile)
                Else
                    name = GetNextName(Me.TextName.Text)
                End If
                Dim srcfno As Integer
                Dim lname As String

                Dim object_obj As GraphicsBlock
                Dim gr As New GraphyRec
                Dim pt1 As PointDouble
                Dim pt2 As PointDouble
                ' The pnlshow corners (0,0) and (Width,Height) are converted to real coordinates
                ' to bound the search.
                pt1 = srcCad.SrcToReal(New Point(0, 0))
                pt2 = srcCad.SrcToReal(New Point(Me.pnlshow.Width, Me.pnlshow.Height))
                For i = 1 To Me.srcfnos.Count
                    srcfno = Me.srcfnos.Item(i)
                    lname = Me.srclayers.Item(CStr(srcfno))
                    If destfnos.Contains(srcfno) = False Then
                        InitLayer(lname, name, srcfno, destFno)
                        destfnos.Add(destFno, srcfno)
                    Else
                        destFno = destfnos.Item(CStr(srcfno))
                    End If
                    Dim objectList() As Integer = Nothing
                    srcCad.GetLayerObj(srcfno, CInt(pt1.X), CInt(pt1.Y), CInt(pt2.X), CInt(pt2.Y), objectList, True)
                    If objectList Is Nothing Then Continue For
                    If objectList.Length = 0 Then Continue For
                    For j = 0 To objectList.Length - 1
                        object_obj = srcCad.GetObjValue(srcfno, objectList(j))
                        srcCad.GetRecByfid(srcfno, objectList(j), gr)
                        If object_obj Is Nothing Then Continue For
                        If Not TypeOf (object_obj) Is UnionBlock Then

                            Call LayerObjectClass.GetMoveObj(object_obj, offlen, angle, object_obj)
                            gr.fid = ProjFid.NextVal
                            cadobj.AppendObject(destFno, object_obj, gr)
                        Else
                            ' A UnionBlock with no entries in data is not copied.
                            If CType(object_obj, UnionBlock).data.Count = 0 Then Continue For
                            Call LayerObjectClass.GetMoveObj(object_obj, offlen, angle, object_obj)
                            gr.fid = ProjFid.NextVal
                            cadobj.AppendObject(destFno, object_obj, gr)
                        End If
                    Next
                Next
                cadobj.Repaint(1)
                cadobj.Save()
                Dim layerClass As New LayerCADClass
                layerClass.CadObj = cadobj
                layerClass.dbData = g_db
                layerClass.LayerLoad(Me.tree)
            Finally
                ProgressObj.EndProgress()
            End Try

            MsgBox("导入完成")
        End If
    End Sub
    '显示导入
    Private Sub LookCopy(ByVal offlen As Double, ByVal angle As Double)
        ' Copies the objects that GetSeeObj captured, layer by layer, reusing one destination
        ' layer per source fno through destfnos as CopyPartGraphy does. lookFnoCol is cleared in
        ' Finally, so copying the same view again needs BtnLookIn again; lookFidCol stays until
        ' the next GetSeeObj.
        If Not Me.lookFnoCol Is Nothing Then
            If Me.lookFnoCol.Count = 0 Then Exit Sub
            Dim destfnos As New Collection
            Dim ProgressObj As New MarqueeProgressClass
            Dim destFno As Integer
            Try
                ProgressObj.StartProgress("正在导入")
                Dim name As String
                If Me.TextName.Text = "" Then
                    name = GetNextName(PubModule.DXFFile)
                Else
                    name = GetNextName(Me.TextName.Text)
                End If
                Dim srcfno As Integer
                Dim lname As String

                Dim object_obj As GraphicsBlock
                Dim gr As New GraphyRec
                Dim FindObjList As Collection
                Dim pt1 As PointDouble
                Dim pt2 As PointDouble
                pt1 = srcCad.SrcToReal(New Point(0, 0))
                pt2 = srcCad.SrcToReal(New Point(Me.pnlshow.Width, Me.pnlshow.Height))
                For i = 1 To Me.lookFnoCol.Count
                    srcfno = Me.lookFnoCol.Item(i)
                    lname = Me.srclayers.Item(CStr(srcfno))
                    If destfnos.Contains(srcfno) = False Then
                        InitLayer(lname, name, srcfno, destFno)
                        destfnos.Add(destFno, srcfno)
                    Else
                        destFno = destfnos.Item(CStr(srcfno))
                    End If
                    ' lookFidCol is keyed by the fno text and holds the captured object ids for
                    ' that layer, which are read here starting from index 1.
                    FindObjList = Me.lookFidCol.Item(CStr(srcfno))
                    For j = 1 To FindObjList.Count
                        object_obj = srcCad.GetObjValue(srcfno, FindObjList.Item(j))
                        srcCad.GetRecByfid(srcfno, FindObjList.Item(j), gr)
                        If object_obj Is Nothing Then Continue For
                        If Not TypeOf (object_obj) Is UnionBlock Then

                            Call LayerObjectClass.GetMoveObj(object_obj, offlen, angle, object_obj)
                            gr.fid = ProjFid.NextVal
                            cadobj.AppendObject(destFno, object_obj, gr)
                        Else
                            If CType(object_obj, UnionBlock).data.Count = 0 Then Continue For
                            Call LayerObjectClass.GetMoveObj(object_obj, offlen, angle, object_obj)
                            gr.fid = ProjFid.NextVal
                            cadobj.AppendObject(destFno, object_obj, gr)
                        End If
                    Next

                Next
                cadobj.Repaint(1)
                cadobj.Save()
                Dim layerClass As New LayerCADClass
                layerClass.CadObj = cadobj
                layerClass.dbData = g_db
                layerClass.LayerLoad(Me.tree)
            Finally
                ProgressObj.EndProgress()
                Me.lookFnoCol.Clear()
            End Try
            cadobj.PanelDraw.Focus()

            MsgBox("导入完成")
        End If
    End Sub

    ''' <summary>
    ''' Clears the capture, then asks the preview, for each source layer, for the objects inside the
    ''' rectangle spanned by the pnlshow corners in real coordinates. Only layers with at least one
    ''' hit are recorded: the fno is appended to lookFnoCol, and its id list is stored in lookFidCol
    ''' under the fno as key.
    ''' </summary>
    Private Sub GetSeeObj()
        Me.lookFnoCol.Clear()
        Me.lookFidCol.Clear()
        If Not Me.srcfnos Is Nothing Then
            If Me.srcfnos.Count = 0 Then Exit Sub
            Dim srcfno As Integer
            Dim pt1 As PointDouble
            Dim pt2 As PointDouble
            Dim FindedObjs() As Integer
            Dim FindObjList As Collection
            With srcCad
                pt1 = .SrcToReal(New Point(0, 0))
                pt2 = .SrcToReal(New Point(Me.pnlshow.Width, Me.pnlshow.Height))
                For i = 1 To Me.srcfnos.Count
                    srcfno = Me.srcfnos.Item(i)
                    FindedObjs = Nothing
                    srcCad.GetLayerObj(srcfno, CInt(pt1.X), CInt(pt2.Y), CInt(pt2.X), CInt(pt1.Y), FindedObjs, False)
                    If FindedObjs Is Nothing Then Continue For
                    If FindedObjs.Length = 0 Then Continue For
                    Me.lookFnoCol.Add(srcfno)
                    FindObjList = New Collection
                    For j = 0 To FindedObjs.Length - 1
                        FindObjList.Add(FindedObjs(j))
                    Next
                    Me.lookFidCol.Add(FindObjList, srcfno)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Switches the preview to name extraction (Style 2): the next left click puts the first
    ''' selected text's caption into TextName, which then names the import through GetNextName.
    ''' Style stays 2 until a copy button resets it, so until then preview clicks never pick a base
    ''' point.
    ''' </summary>
    Private Sub BtnNameTQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNameTQ.Click
        If Me.srcCad Is Nothing Then Exit Sub
        Me.Style = 2
        Call srcCad.SetTool(ToolInfo.None, Nothing, True)
        Call srcCad.SetCursor(CursorType.NameGet)
        Call srcCad.SetTipInfo(TipType.NormalMessage, "请选择构件", "")
        Call srcCad.Repaint(1)
        Call srcCad.ResetTracePS()
        Call srcCad.ClearSelected(True)
    End Sub

    Private Sub InForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
