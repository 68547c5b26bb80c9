Imports System.Data.SqlServerCe
Imports System.IO
Imports CadLib
Imports ComponentLib
Imports NUnit.Framework

Namespace ComponentLibTests

    ''' <summary>
    ''' What the program (081 MainForm.InitProject) sets up before its menus reach the component library: the project
    ''' database (Func.Init), the drawing bound to its panel and the component panel (ReckonFormClass.Init and Load),
    ''' held behind the licence check (CadCore.Lock), and the paper of floor 1 chosen in the component panel
    ''' (UserCtlProper.CalPaperId). The project has floor 1 (3000 high) with its four papers: 1 轴网, 2 柱网平面图,
    ''' 3 结构平面图, 4 建筑平面图; the library's classes 框架柱 (a 600 x 600 column KZ1, pub id 31) and 框架梁 (a 300 x 600
    ''' beam KL1, pub id 41); and the empty tables of the CAD import and conversion.
    ''' </summary>
    Friend NotInheritable Class ComponentProject
        Implements IDisposable

        Public ReadOnly Folder As String
        Public ReadOnly ProjectPath As String
        Public ReadOnly Db As New SqlDB.DbClass()
        Public ReadOnly Form As New Form With {.ClientSize = New Size(400, 300)}
        Public ReadOnly Panel As New CadLibTests.InputPanel With {.Dock = DockStyle.Fill}
        Public ReadOnly Cad As New CadCore
        Public ReadOnly Proper As New UserCtlProper With {.Dock = DockStyle.Left, .Width = 10}
        Public ReadOnly Reckon As New ReckonFormClass

        Private Shared ReadOnly Tables As String() = {
            "create table prj_project (cpt_fid int)",
            "create table prj_floor (floorNum nvarchar(20), floorheight int, ldm_height float)",
            "create table prj_paper_type (id int, name nvarchar(50))",
            "create table prj_paper (id int, pid int, layerfrom int, layerto int, name nvarchar(50))",
            "create table prj_layer_fno (id int, fno int, name nvarchar(50))",
            "create table prj_layer_style (fno int, selected int, usestyle int, penwidth int, pencolor int, brushpattern int, brushforecolor int, brushbackcolor int, GraphySize int, GraphyFontColor int, labelneed int, LabelColor int, LabelFont nvarchar(50), LabelSize int)",
            "create table prj_layer_pen (fno int, id int, pencolorr int, pencolorg int, pencolorb int, penwidth int)",
            "create table prj_layer_brush (fno int, id int, brushpattern int, brushforecolorr int, brushforecolorg int, brushforecolorb int, brushbackcolorr int, brushbackcolorg int, brushbackcolorb int)",
            "create table prj_layer_sub (id int, name nvarchar(50), pencode int, layername nvarchar(50))",
            "create table prj_layer_set (paperid int, layername nvarchar(50), layershow int, layerfilter nvarchar(50))",
            "create table prj_layer3D_set (paperid int, layername nvarchar(50), layershow int, layerfilter nvarchar(50))",
            "create table prj_axes (id int, pid int, axestype int, axeslabel nvarchar(20), axesorder nvarchar(20), angle float, eddy float, radius int, axessnap nvarchar(20), Pointtype int, Pointx int, Pointy int)",
            "create table prj_axes_line (pid int, id int, type nvarchar(20), startlabel nvarchar(20), endlabel nvarchar(20), distance float, crosscount int)",
            "create table pub_cpt_type (id int, cpttype nvarchar(50), offerstuff int)",
            "create table pub_cpt_class (pid int, id int, typename nvarchar(50), prename nvarchar(50), descript nvarchar(50))",
            "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), graphytype int, orderid int)",
            "create table pub_cpt_item_param (pid int, id int, value int)",
            "create table pub_cpt_property (pid int, id int, name nvarchar(50), value nvarchar(50), ispublic int)",
            "create table pub_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50), reid int)",
            "create table ins_cpt_item (id int, pid int, pub_id int, orderid int)",
            "create table ins_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50))",
            "create table lay_pole_Param (pid int, ptx float, pty float, rotate float, jxAng float)",
            "create table Lay_cpt_item (pid int, id1 int, id2 int, id3 int, id4 int)",
            "create table prj_layer_in_cad (id int, fileName nvarchar(255), layername nvarchar(50), fno int)",
            "create table prj_layerCAD_in_pen (fno int, id int, penwidth int, pencolorr int, pencolorg int, pencolorb int)",
            "create table prj_layer_cad (id int, fileName nvarchar(255), layername nvarchar(50), fno int)",
            "create table prj_layerCAD_set (fileName nvarchar(255), layername nvarchar(50), layershow int, orderid int)",
            "create table prj_layerCAD_pen2 (fno int, id int, penwidth int, pencolorr int, pencolorg int, pencolorb int)",
            "create table CAD_Save_fno (id int, gj_name nvarchar(50), fno int, name nvarchar(50), isbz int, isline int)",
            "create table lay_cpt_property (pid int, pt1x float, pt1y float, upheight1 nvarchar(20), pt2x float, pt2y float, upheight2 nvarchar(20), downheight nvarchar(20), zcdHeight nvarchar(20), isproper int)"}

        ''' <summary>The component-library layers that the tests draw on, per layer name (prj_layer_fno).</summary>
        Private Shared ReadOnly Layers As New Dictionary(Of String, Integer()) From {
            {"轴网", {1, 2, 3, 4, 5, 6, 7, 8, 9, 10}},
            {"柱", {101, 102}},
            {"梁", {301, 302, 303, 304}},
            {"辅助线", {97}},
            {"临时图层", {98, 99}}}

        Public Sub New(Optional paperType As String = "轴网")
            Folder = Path.Combine(Path.GetTempPath(), "complib-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
            ProjectPath = Folder & "proj" & Path.DirectorySeparatorChar
            Dim sysDefault As String = Folder & "data" & Path.DirectorySeparatorChar & "default" & Path.DirectorySeparatorChar
            Directory.CreateDirectory(ProjectPath)
            Directory.CreateDirectory(sysDefault)
            For Each ext As String In {".DAM", ".DAD", ".DAI", ".DAX"}
                File.WriteAllBytes(ProjectPath & "CadEmpty" & ext, New Byte() {})
                File.WriteAllBytes(sysDefault & "CadEmpty" & ext, New Byte() {})
            Next
            Dim dbFile As String = ProjectPath & "MainDB.sdf"
            Using engine As New SqlCeEngine("Data Source=" & dbFile)
                engine.CreateDatabase()
            End Using
            Db.DbLogin(dbFile, "")
            For Each statement As String In Tables
                Exec(statement)
            Next
            Exec("insert into prj_project values (100)")
            Exec("insert into prj_floor values ('1', 3000, 0)")
            Dim papers As String() = {"轴网", "柱网平面图", "结构平面图", "建筑平面图"}
            For i As Integer = 0 To 3
                Exec("insert into prj_paper_type values (" & i & ", '" & papers(i) & "')")
                Exec("insert into prj_paper values (" & (i + 1) & ", " & i & ", 1, 1, '" & papers(i) & "')")
            Next
            Dim id As Integer = 1
            For Each layer As KeyValuePair(Of String, Integer()) In Layers
                For Each fno As Integer In layer.Value
                    Exec("insert into prj_layer_fno values (" & id & ", " & fno & ", '" & layer.Key & "')")
                    Exec("insert into prj_layer_style values (" & fno & ", 1, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, '', 0)")
                    Exec("insert into prj_layer_pen values (" & fno & ", 1, 255, 255, 255, 1)")
                    id += 1
                Next
            Next
            ' the column class 框架柱 with KZ1 600 x 600 (shape 1), the beam class 框架梁 with KL1 300 x 600 (shape 16)
            Exec("insert into prj_layer_sub values (1, '框架柱', 1, '柱')")
            Exec("insert into prj_layer_sub values (2, '框架梁', 1, '梁')")
            Exec("insert into pub_cpt_type values (1, '柱', 0)")
            Exec("insert into pub_cpt_type values (3, '梁', 0)")
            Exec("insert into pub_cpt_class values (1, 2, '框架柱', 'KZ', '')")
            Exec("insert into pub_cpt_class values (3, 4, '框架梁', 'KL', '')")
            Exec("insert into pub_cpt_item values (2, 31, 'KZ1', '', 1, 1)")
            Exec("insert into pub_cpt_item values (4, 41, 'KL1', '', 16, 1)")
            Exec("insert into pub_cpt_item_param values (31, 1, 600)")
            Exec("insert into pub_cpt_item_param values (31, 2, 600)")
            Exec("insert into pub_cpt_item_param values (41, 1, 300)")
            Exec("insert into pub_cpt_item_param values (41, 2, 600)")
            Exec("insert into pub_cpt_property values (2, 1, '砼强度', 'C30', 0)")

            Call New Func.Init().Init(Db, Folder)
            Call New CADIntoLib.Init().Init(Db, Folder)
            Form.Controls.Add(Panel)
            Form.Controls.Add(Proper)
            Form.Show()
            ' the program's start (MainForm.InitProject): the library gets the drawing, the database and the panel,
            ' then binds the drawing to its panel with the background layer; the licence check's periodic repeat is
            ' held (CadCore.Lock, as the tests of the drawing do), so the tests run behind it
            Reckon.Init(Cad, Nothing, Folder, Db, Proper)
            Reckon.Load(Form, Panel)
            Cad.statusTip = New ToolStripStatusLabel
            Cad.statusNumTip = New ToolStripStatusLabel
            Cad.Lock()
            Reckon.ProjectPath = ProjectPath
            Proper.CadObj = Cad
            Proper.ProjectPath = ProjectPath
            Proper.CalPaperId(paperType, "1")
            Cad.SetCurView(1000, 2000, 1)
        End Sub

        Public Sub Exec(sql As String)
            Assert.That(Db.ExecSQLPara(sql, True, ""), [Is].True, sql)
        End Sub

        Public Function Rows(sql As String) As DataRowCollection
            Dim ds As DataSet = Nothing
            Db.SqlParameters.Clear()
            Assert.That(Db.QueryInterfacePara(sql, ds, ""), [Is].True, sql)
            Return ds.Tables(0).Rows
        End Function

        ''' <summary>The objects of layer fno with their records, by fid.</summary>
        Public Function Objects(fno As Integer) As Dictionary(Of Integer, KeyValuePair(Of GraphicsBlock, GraphyRec))
            Dim result As New Dictionary(Of Integer, KeyValuePair(Of GraphicsBlock, GraphyRec))
            Dim fids() As Integer = Nothing
            Cad.GetAllObjs(fno, fids)
            If fids Is Nothing Then Return result
            For Each fid As Integer In fids
                Dim rec As New GraphyRec
                Dim obj As GraphicsBlock = Cad.GetObjValue(fno, fid, rec)
                result(fid) = New KeyValuePair(Of GraphicsBlock, GraphyRec)(obj, rec)
            Next
            Return result
        End Function

        ''' <summary>Answers the next modal form of type T as the user does (reply), on the UI thread.</summary>
        Public Shared Function Answer(Of T As Form)(reply As Action(Of T)) As Timer
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim dlg As T = OpenFormsNow().OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    If dlg Is Nothing Then Return
                    timer.Stop()
                    reply(dlg)
                End Sub
            timer.Start()
            Return timer
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Reckon.SetComponentMode(ComponentType.None)
            Cad.ClosePanel()
            Form.Dispose()
            Db.Dispose()
            Directory.Delete(Folder, True)
        End Sub
    End Class
End Namespace
