' Imports a DXF drawing, converting DWG input first, into a CadCore view and records its layers
' and pens in the project database. LoadCAD clears the shared collections and has DxfInto parse
' the file. Then, under the CadCore thread lock, it removes existing layers, empties both import
' tables, copies template files into the project folder and numbers the kept layers in fnos and
' layers. srcInitLayer then opens one CadCore layer per number. draw renders the entities on their
' numbered layers, writes rows for each layer that has pens, zooms and saves. The shared
' collections keep their contents between instances until the next load clears them.
Imports CadLib
Imports CADImport
Imports Func
Imports System.Windows.Forms
Imports System.IO
Public Class LoadCADClass
    Private sr As StreamReader
    Private codes As String() = Nothing
    Private srcCad As CadCore

    Private path As String
    Public pencodes As New Collection
    ''' <summary>
    ''' Maps the decimal string of a layer number to the CAD layer name, the inverse of fnos.
    ''' </summary>
    Public layers As New Collection

    Public Shared cadfid As Integer = 0


    'CAD文件图层号到数据库编号的映射关系
    Public Shared fnos As New Collection
    'CAD文件编号到图层原始对象和原始笔型的映射关系
    Public Shared srcpencodes As New Collection 'key为CADL文件图层号(图层对象);值为数据库prj_layerCAD_in_pen表中的编号
    ''' <summary>
    ''' draw looks this up with the decimal string of the layer number and expects every value to
    ''' hold only CadPen items.
    ''' </summary>
    Public Shared srcpens As New Collection '线型集合 key为CADL文件图层号 值为笔型集合collection  
    ''' <summary>
    ''' Offset computed in draw that moves the drawing's centre to (5000000, 5000000); these class
    ''' fields shadow PubModule's dx and dy.
    ''' </summary>
    Dim dx, dy As Double

    ''' <summary>
    ''' Passes isBlock to every drawn entity and clears the label tip when done.
    ''' </summary>
    Public Sub LoadCAD(ByRef SrcCad As CadCore, ByVal path As String, ByVal dxffile As String, ByRef treeCADLay As TreeView, ByVal isBlock As Boolean)
        Me.path = path
        Me.srcCad = SrcCad
        PubModule.DXFFile = dxffile
        ' Only an all-lowercase or all-uppercase dwg extension is converted. The three characters
        ' after the last dot are compared, so a name with fewer than three characters there makes
        ' Substring throw, and a name without a dot compares its first three characters.
        If dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "dwg" OrElse dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "DWG" Then '如果是天正dwg，需要转换为dxf文件
            Dim d2d = New DwgToDXFClass
            Dim dxf As String = ""
            If dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "dwg" Then
                ' Replace acts on the whole path, so every ".dwg" in folder names is changed too.
                dxf = dxffile.Replace(".dwg", ".dxf")
            Else
                dxf = dxffile.Replace(".DWG", ".dxf")
            End If
            ' A failed conversion ends the load before any progress display, with DXFFile still
            ' naming the dwg.
            If Not d2d.DWGFileTODXFFile(dxffile, dxf) Then
                Return
            End If
            dxffile = dxf
            ' draw writes this name into prj_layer_in_cad, so it must name the converted dxf.
            PubModule.DXFFile = dxffile
        End If

        Dim prg As MarqueeProgressClass = New MarqueeProgressClass()
        Try
            prg.StartProgress("正在加载数据")
            Dim di As New DxfInto
            ' Clearing before parsing keeps numbers from an earlier load out of fnos and layers,
            ' where reused names would collide as duplicate keys.
            DeleteCol()
            di.ReadDXF(prg)
            ' Other code taking SrcCad.threadLock waits until layers are removed and re-added. Any
            ' exception here stops the progress bar, shows the message and returns, and the
            ' Finally block still runs.
            SyncLock SrcCad.threadLock
                Try
                    SrcCad.DelLayer(-1, True)
                    Delete_prj_layer_in_cad()
                    Delete_prj_layerCAD_in_pen()
                    ' The template files must be in place before srcInitLayer opens path &
                    ' "CadEmpty.DAM".
                    CopyProjInfo(sysPath & "\data\default\", path)
                    srcInitLayer()
                    ' Getfnos runs after the first srcInitLayer, so that call sees fnos as
                    ' DeleteCol left it and adds only the back layer; the second call below opens
                    ' one layer per number.
                    Getfnos()
                Catch ex As Exception
                    prg.StopProgress()
                    MsgBox(ex.Message)
                    Return
                End Try
            End SyncLock
            '初始化          
            cadfid = 0
            ' A failed layer open has already shown its message, so the load just ends, and the
            ' Finally block still clears the progress and tip.
            If Not srcInitLayer() Then Return

            draw(isBlock)
        Finally
            prg.EndProgress()
            SrcCad.SetTipInfo(TipType.LabelTip, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as the overload above, except that entities are always drawn as blocks, and
    ''' afterwards the selection tool is restored and the tip hidden.
    ''' </summary>
    Public Sub LoadCAD(ByRef SrcCad As CadCore, ByVal path As String, ByVal dxffile As String)
        Me.path = path
        Me.srcCad = SrcCad
        PubModule.DXFFile = dxffile
        If dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "dwg" OrElse dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "DWG" Then '如果是天正dwg，需要转换为dxf文件
            Dim d2d = New DwgToDXFClass
            Dim dxf As String = ""
            If dxffile.Substring(dxffile.LastIndexOf("."c) + 1, 3) = "dwg" Then
                dxf = dxffile.Replace(".dwg", ".dxf")
            Else
                dxf = dxffile.Replace(".DWG", ".dxf")
            End If
            If Not d2d.DWGFileTODXFFile(dxffile, dxf) Then
                Return
            End If
            dxffile = dxf
            PubModule.DXFFile = dxffile
        End If


        Dim prg As MarqueeProgressClass = New MarqueeProgressClass()
        Try
            prg.StartProgress("正在加载数据")
            Dim di As New DxfInto
            DeleteCol()
            di.ReadDXF(prg)
            SyncLock SrcCad.threadLock
                Try
                    SrcCad.DelLayer(-1, True)
                    Delete_prj_layer_in_cad()
                    Delete_prj_layerCAD_in_pen()
                    CopyProjInfo(sysPath & "\data\default\", path)
                    srcInitLayer()
                    Getfnos()
                Catch ex As Exception
                    prg.StopProgress()
                    MsgBox(ex.Message)
                    Return
                End Try
            End SyncLock
            '初始化          
            cadfid = 0
            If Not srcInitLayer() Then Return

            draw(True)
        Finally
            prg.EndProgress()
            SrcCad.SetTool(ToolInfo.SelectedTool, Nothing, True)
            SrcCad.SetTipInfo(TipType.NoneTip, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Numbers the parsed layers from 1 in LayCol order, skipping any whose color is negative or
    ''' whose flag is odd, so the numbers stay consecutive over the kept layers. Example: A (color
    ''' 7), B (color -7), C (flag 1), D (color 3) give A=1 and D=2. A repeated layer name makes
    ''' fnos.Add throw, which LoadCAD's Catch reports.
    ''' </summary>
    Private Sub Getfnos()
        Dim layerfno As Integer = 0
        If DxfInto.LayCol Is Nothing OrElse DxfInto.LayCol.Count = 0 Then
            Return
        End If
        Dim file As String = DXFFile
        For i As Integer = 1 To DxfInto.LayCol.Count
            If CDbl(CType(DxfInto.LayCol.Item(i), LayerClass).color) < 0 Then Continue For
            If CType(DxfInto.LayCol.Item(i), LayerClass).flag Mod 2 = 1 Then Continue For
            layerfno += 1
            fnos.Add(layerfno, CType(DxfInto.LayCol.Item(i), LayerClass).layerName)
            layers.Add(CType(DxfInto.LayCol.Item(i), LayerClass).layerName, CStr(layerfno))
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds the tree with a checked root and one checked child per parsed layer, each named by
    ''' its number. Unlike Getfnos it keeps every layer. It also adds to fnos and layers, so running
    ''' it after Getfnos on the same parse raises a duplicate-key error.
    ''' </summary>
    Private Sub TreeCADLayer_load(ByRef treeCADLayer As TreeView)
        treeCADLayer.Nodes.Clear()
        Dim layercount As Integer = 0
        If DxfInto.LayCol Is Nothing OrElse DxfInto.LayCol.Count = 0 Then
            Return
        End If
        Dim rootNode As TreeNode = treeCADLayer.Nodes.Add("所有CAD图层")
        rootNode.Checked = True
        Dim node As TreeNode
        Dim file As String = DXFFile
        For i As Integer = 1 To DxfInto.LayCol.Count
            node = rootNode.Nodes.Add(CType(DxfInto.LayCol.Item(i), LayerClass).layerName)
            layercount += 1
            node.Name = CStr(layercount)
            fnos.Add(layercount, CType(DxfInto.LayCol.Item(i), LayerClass).layerName)
            layers.Add(CType(DxfInto.LayCol.Item(i), LayerClass).layerName, CStr(layercount))
            node.Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Draws each entity whose layer has a number, records each numbered layer that has pens in
    ''' srcpens, zooms to the drawn layers, repaints and saves. Nothing happens at all when
    ''' DxfInto.BlocksCol is empty, even if entities exist.
    ''' </summary>
    Private Sub draw(ByVal isBlock As Boolean)
        If DxfInto.BlocksCol.Count = 0 Then Return
        ' Example: Minx 0 and Maxx 1000 give a centre of 500, so dx is 4999500 and the centre
        ' lands at x 5000000.
        dx = 5000000 - (DxfInto.Minx + DxfInto.Maxx) * 0.5
        dy = 5000000 - (DxfInto.miny + DxfInto.maxy) * 0.5

        ' Grows by one element per drawn entity through ReDim Preserve, so layer numbers repeat,
        ' and ViewAll receives them all.
        Dim fnoArr() As Integer = Nothing
        For Each obj As DXFEntity In DxfInto.Entitys
            ' Entities on layers skipped by Getfnos are neither drawn nor counted.
            If fnos.Contains(obj.layerName) Then
                Dim ff As Integer = CInt(fnos.Item(obj.layerName))
                If fnoArr Is Nothing Then
                    ReDim fnoArr(0)
                Else
                    ReDim Preserve fnoArr(fnoArr.Length)
                End If
                fnoArr(fnoArr.Length - 1) = ff
            Else
                Continue For
            End If
            obj.isBlock = isBlock
            obj.draw(srcCad, dx, dy, 1)
        Next
        Dim pencol As Collection
        Dim Pencode As String
        Dim pen As CadPen

        Dim pencolor As Integer
        Dim penwidth As Integer
        Dim b As Integer

        pencolor = 192
        penwidth = 192
        b = 192
        ' Ids start at the table's next id and rise by one only for layers actually inserted.
        Dim id As Integer = Func.DBOperationClass.GetTableNextID("prj_layer_in_cad")
        For i As Integer = 1 To fnos.Count
            ' Pencode receives the layer name, not a pen code, and is written to the layer name
            ' column.
            If Me.layers.Contains(CStr(fnos.Item(i))) Then
                Pencode = CStr(Me.layers.Item(CStr(fnos.Item(i))))
            Else
                Continue For
            End If
            ' A layer with no pen collection gets no rows in either table.
            If srcpens.Contains(CStr(fnos.Item(i))) Then
                '导入CAD图层
                Insert_prj_layer_in_cad(id, DXFFile, Pencode, CInt(fnos.Item(i)))

                pencol = CType(srcpens.Item(CStr(fnos.Item(i))), Collection)
                For Each p As CadPen In pencol
                    pen = p
                    Insert_prj_layerCAD_in_pen(CInt(fnos.Item(i)), pen.pencode, pen.penwidth, pen.r, pen.g, pen.b)
                    ' Each source pen also yields a second row with pencode+1, the same width, and
                    ' colour 192,192,192 from the three locals set above.
                    Insert_prj_layerCAD_in_pen(CInt(fnos.Item(i)), pen.pencode + 1, pen.penwidth, pencolor, penwidth, b)
                Next
                id += 1
            End If
        Next

        ' ViewAll runs only when at least one entity was drawn.
        If Not fnoArr Is Nothing AndAlso fnoArr.Length > 0 Then
            srcCad.ViewAll(fnoArr)
        End If

        srcCad.Repaint(1)
        srcCad.Save()
    End Sub
    ''' <summary>
    ''' Opens the back layer from path &amp; "CadEmpty.DAM". For each number in fnos it then creates
    ''' the layer file, opens the .DAM (or the .MAP when no .DAM exists) and marks the layer
    ''' selected, visible and unlabelled. Returns False after a message on the first failed open,
    ''' leaving earlier layers added. path is concatenated without a separator, so it must end with
    ''' one.
    ''' </summary>
    Private Function srcInitLayer() As Boolean
        Dim fno As Integer
        Dim LayerInfo As GLayer
        If Not srcCad.AddLayer(path & "CadEmpty.DAM", "back", 1, -1) Then
            MsgBox("载入图层数据不成功")
            Return False
        End If
        For i As Integer = 1 To fnos.Count
            LayerInfo = New GLayer
            fno = CInt(fnos.Item(i))
            srcCad.CreateLayerFile(path, CStr(fno))
            If File.Exists(path & CStr(fno) & ".DAM") Then
                If Not srcCad.AddLayer(path & CStr(fno) & ".DAM", CStr(fno), fno, -1) Then
                    MsgBox("增加CAD图层不成功!", MsgBoxStyle.Information)
                    Return False
                End If
            Else
                If Not srcCad.AddLayer(path & CStr(fno) & ".MAP", CStr(fno), fno, -1) Then
                    MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                    Return False
                End If
            End If
            LayerInfo.Selected = True
            LayerInfo.UseLayerStyle = False
            LayerInfo.NeedLabel = False
            LayerInfo.Visiable = True
            srcCad.SetLayerInfo(fno, LayerInfo)
        Next
        ' NewStep runs only once every layer has opened.
        srcCad.NewStep()
        Return True
    End Function
    ''' <summary>
    ''' Removes the folder and all its contents, and ignores a folder that does not exist.
    ''' </summary>
    Private Sub DeleteFile(ByVal projectpath As String)
        If Directory.Exists(projectpath) Then
            Directory.Delete(projectpath, True)
        End If
    End Sub
    ''' <summary>
    ''' Empties the whole table, so rows from earlier imports are lost, not just those from the
    ''' current file.
    ''' </summary>
    Private Sub Delete_prj_layer_in_cad()
        Dim sql As String = "delete from prj_layer_in_cad"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "删除导入CAD图层出错", CommandType.Text)
    End Sub
    Private Sub Delete_prj_layerCAD_in_pen()
        Dim sql As String = "delete from prj_layerCAD_in_pen"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "删除导入CAD图层出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Parameters are positional ? markers, so the Add order must match the table's columns: id,
    ''' file name, layer name, layer number. Names over 50 characters are cut to their first 50.
    ''' </summary>
    Private Sub Insert_prj_layer_in_cad(ByVal id As Integer, ByVal filename As String, ByVal layername As String, ByVal fno As Integer)
        Dim sql As String = "insert into prj_layer_in_cad values(?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(filename, Nothing, Nothing, Nothing)
        If layername.Length > 50 Then '图层名长度不超过50个字符
            layername = layername.Substring(0, 50)
        End If
        g_db.SqlParameters.Add(layername, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "插入导入CAD图层出错", CommandType.Text)

    End Sub
    ''' <summary>
    ''' Column order is layer number, pen code, width, then red, green, blue.
    ''' </summary>
    Private Sub Insert_prj_layerCAD_in_pen(ByVal fno As Integer, ByVal pencode As Integer, ByVal penwidth As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        Dim sql As String = "insert into prj_layerCAD_in_pen values(?,?,?,?,?,?) "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(pencode, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(penwidth, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(r, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(g, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(b, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "插入导入CAD图层出错", CommandType.Text)

    End Sub


    ''' <summary>
    ''' Copies the four CadEmpty template files only when the folder is new or lacks CadEmpty.DAD,
    ''' so that one file stands for all four. File.Copy does not overwrite, so if DAD is missing but
    ''' another copy exists, the call throws and LoadCAD's Catch reports it.
    ''' </summary>
    Private Sub CopyProjInfo(ByVal SysPath As String, ByVal ProjectPath As String)
        If Not Directory.Exists(ProjectPath) Then
            Directory.CreateDirectory(ProjectPath)
            File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
            File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
            File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
            File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
        Else
            If Not File.Exists(ProjectPath & "\CadEmpty.DAD") Then
                File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
                File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
                File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
                File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also clears the shared collections, which affects every instance of this class.
    ''' </summary>
    Private Sub DeleteCol()
        srcpencodes.Clear()
        srcpens.Clear()
        pencodes.Clear()
        fnos.Clear()
        layers.Clear()
    End Sub
End Class
''' <summary>
''' Pen read from srcpens. draw uses pencode, penwidth and r, g, b, and takes the layer number from
''' fnos rather than this fno field.
''' </summary>
Public Structure CadPen
    Dim pencode As Integer
    Dim fno As Integer
    Dim penwidth As Integer
    Dim r, g, b As Integer
End Structure
