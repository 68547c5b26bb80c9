Imports System.Data.SqlServerCe
Imports System.IO
Imports CadLib
Imports NUnit.Framework

Namespace CPT3DTests

    ''' <summary>
    ''' S1 (DALVONO) 3D views: 三维显示 (MainForm.Btn3DView_Click: CPT3DClass.Init3D, then CPT3DView, which asks for
    ''' the floors and component kinds in ViewComponent), the 3D layer tree beside it (Layer3DClass1) and 区域三维
    ''' (074's area tool hands the chosen components to CPT3DClass.CPT3DAreaView). The project the test makes has one
    ''' floor, 3000 high, whose column plan (paper 1) holds two columns 600 x 600: 5, a 框架柱, and 6, a 构造柱.
    ''' </summary>
    <TestFixture>
    Public Class View3DTests
        Private Const Paper As Integer = 1
        Private Const ColumnFno As Integer = Paper * 100000 + 101
        Private _folder As String
        Private _db As SqlDB.DbClass
        Private _drawing As CadLibTests.Drawing

        Private Shared ReadOnly Tables As String() = {
            "create table pub_cpt_type (id int, cpttype nvarchar(50), offerstuff int)",
            "create table pub_cpt_class (pid int, id int, typename nvarchar(50), prename nvarchar(50), descript nvarchar(50))",
            "create table pub_cpt_item (pid int, id int, name nvarchar(50), descript nvarchar(50), graphytype int, orderid int)",
            "create table pub_cpt_graphy (pid int, id int, name nvarchar(50))",
            "create table pub_cpt_item_param (pid int, id int, value int)",
            "create table ins_cpt_item (pid int, id int, pub_id int)",
            "create table ins_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50))",
            "create table lay_param (pid int, isproper int, name nvarchar(50), value nvarchar(50))",
            "create table pub_cpt_item_property (pid int, id int, name nvarchar(50), value nvarchar(50), reid int)",
            "create table Lay_cpt_item (pid int, id1 int, id2 int, id3 int, id4 int)",
            "create table lay_pole_Param (pid int, ptx float, pty float, rotate float, jxAng float)",
            "create table lay_cpt_property (pid int, pt1x float, pt1y float, upheight1 nvarchar(20), upheight2 nvarchar(20), pt2x float, pt2y float, downheight nvarchar(20), isproper int, zcdHeight nvarchar(20))",
            "create table lay_tipBoard_param (pid int, x1 float, y1 float, x2 float, y2 float, angle float, height float)",
            "create table prj_layer_sub (id int, name nvarchar(50), pencode int, layername nvarchar(50))",
            "create table prj_floor (floorNum nvarchar(20), floorheight int, ldm_height float)",
            "create table prj_paper (id int, pid int, layerfrom int, layerto int)",
            "create table prj_papertype_classname (pid int, Classtypename nvarchar(50))",
            "create table prj_layer (id int, name nvarchar(50), layername nvarchar(50), parentname nvarchar(50))",
            "create table prj_layer3D (id int, name nvarchar(50), layername nvarchar(50), parentname nvarchar(50))",
            "create table prj_layer_set (paperid int, layername nvarchar(50))",
            "create table prj_layer_fno (fno int, name nvarchar(50))",
            "create table prj_layer_pen (fno int, id int, pencolorr int, pencolorg int, pencolorb int)"}

        <SetUp>
        Public Sub CreateProject()
            _folder = Path.Combine(Path.GetTempPath(), "cpt3d-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
            Directory.CreateDirectory(_folder)
            Dim file As String = _folder & "MainDB.sdf"
            Using engine As New SqlCeEngine("Data Source=" & file)
                engine.CreateDatabase()
            End Using
            _db = New SqlDB.DbClass()
            _db.DbLogin(file, "")
            For Each statement As String In Tables
                Exec(statement)
            Next
            Exec("insert into prj_floor values ('1', 3000, 0)")
            Exec("insert into prj_paper values (1, 1, 1, 1)")
            Exec("insert into prj_papertype_classname values (1, '柱')")
            Exec("insert into prj_layer values (1, '柱', '柱', null)")
            Exec("insert into prj_layer values (2, '框架柱', '柱', '柱')")
            Exec("insert into prj_layer values (3, '构造柱', '柱', '柱')")
            Exec("insert into prj_layer3D select * from prj_layer")
            Exec("insert into prj_layer_set values (1, '柱')")
            Exec("insert into prj_layer_fno values (101, '柱')")
            Exec("insert into prj_layer_sub values (1, '框架柱', 1, '柱')")
            Exec("insert into prj_layer_sub values (2, '构造柱', 2, '柱')")
            ' the column kinds: a rectangular 600 x 600 section (graphy 1), an instance of each on paper 1 (types 8, 9)
            Exec("insert into pub_cpt_type values (1, '柱', 0)")
            Exec("insert into pub_cpt_class values (1, 2, '框架柱', 'KZ', '')")
            Exec("insert into pub_cpt_class values (1, 3, '构造柱', 'GZ', '')")
            Exec("insert into pub_cpt_item values (2, 31, 'KZ1', '', 1, 1)")
            Exec("insert into pub_cpt_item values (3, 32, 'GZ1', '', 1, 2)")
            For Each pubId As Integer In {31, 32}
                Exec("insert into pub_cpt_item_param values (" & pubId & ", 1, 600)")
                Exec("insert into pub_cpt_item_param values (" & pubId & ", 2, 600)")
            Next
            Exec("insert into ins_cpt_item values (1, 8, 31)")
            Exec("insert into ins_cpt_item values (1, 9, 32)")
            ' placed from the floor (0) up to its top (3000)
            Exec("insert into Lay_cpt_item values (20, 40, 0, 0, 0)")
            Exec("insert into lay_cpt_property values (40, 0, 0, '3000', '3000', 0, 0, '0', 0, '')")
            Call New Func.Init().Init(_db, _folder)

            _drawing = New CadLibTests.Drawing()
            Dim cad As CadCore = _drawing.Cad
            cad.CreateLayerFile(_drawing.Folder, CStr(ColumnFno))
            Assert.That(cad.AddLayer(_drawing.Folder & ColumnFno & ".DAM", CStr(ColumnFno), ColumnFno), [Is].True)
            AddColumn(5, 8, 1, 10000, 20000)
            AddColumn(6, 9, 2, 30000, 20000)
        End Sub

        Private Sub AddColumn(fid As Integer, type As Integer, pen As Integer, x As Double, y As Double)
            Dim outline As New PolyLineBlock With {.PenCode = pen, .ps = {New PointDouble(x, y), New PointDouble(x + 600, y),
                New PointDouble(x + 600, y + 600), New PointDouble(x, y + 600), New PointDouble(x, y)}}
            _drawing.Cad.AppendObject(ColumnFno, outline, New GraphyRec With {.fid = fid, .type = type, .status = 20})
        End Sub

        <TearDown>
        Public Sub RemoveProject()
            _drawing.Dispose()
            _db.Dispose()
            Directory.Delete(_folder, True)
        End Sub

        Private Sub Exec(sql As String)
            Assert.That(_db.ExecSQLPara(sql, True, ""), [Is].True, sql)
        End Sub

        ''' <summary>Answers the component dialog as the user does: leaves 构造柱 out, then OK.</summary>
        Private Shared Function AnswerViewComponent() As Timer
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick,
                Sub()
                    Dim dlg As Form = OpenFormsNow().OfType(Of CPT3D.ViewComponent)().FirstOrDefault(Function(f) f.Visible)
                    If dlg Is Nothing Then Return
                    t.Stop()
                    Dim tree As TreeView = CType(dlg.Controls.Find("TreeViewCom", True).Single(), TreeView)
                    Dim kind As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "柱")
                    kind.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "构造柱").Checked = False
                    CType(dlg.Controls.Find("OK_Button", True).Single(), Button).PerformClick()
                End Sub
            t.Start()
            Return t
        End Function

        ''' <summary>The 3D view's centre on the drawing panel (200 x 200).</summary>
        Private Const Centre As Integer = 100

        ''' <summary>What the 3D cache knows a component of floor 1 by (BaseGraphy.SetCptColor).</summary>
        Private Shared Function Drawn(core As Cad3DLib.Core3D, fid As Integer) As Boolean
            Return core.IsCache(ColumnFno, fid * 1000 + 1)
        End Function

        <Test>
        Public Sub The3DViewShowsTheFloorsComponentsOfTheKindsChosen()
            Dim view As New CPT3D.CPT3DClass With {.floornum = 1}
            view.Init3D(_drawing.Cad, _db)
            Using t As Timer = AnswerViewComponent(), watcher As New MessageBoxWatcher()
                Assert.That(view.CPT3DView(), [Is].True)
                Assert.That(watcher.Texts, [Is].Empty)
            End Using
            Assert.That(view.in3D, [Is].True)
            Dim core As Cad3DLib.Core3D = view.GetCad3D()

            ' the view is centred on what it shows: the 框架柱, a body there under the centre of the panel
            core.SetPickRestrict(ColumnFno)
            Assert.That(core.Pick(Centre, Centre), [Is].EqualTo(5))
            Assert.That(Drawn(core, 5), [Is].True)
            ' the 构造柱 was left out
            Assert.That(Drawn(core, 6), [Is].False)
            ' 轴线显示 turns the axes of the view off and on
            Dim axes As Boolean = core.axesShow
            view.SetAxes()
            Assert.That(core.axesShow, [Is].EqualTo(Not axes))

            view.Exit3D()
            Assert.That(view.in3D, [Is].False)
        End Sub

        <Test>
        Public Sub TheViewByPaperShowsTheFloorWithTheKindsLeftChecked()
            ' 按图纸显示: the kinds are asked for in PaperViewComponent (all checked), then the floor is shown
            Dim view As New CPT3D.CPT3DClass
            view.Init3D(_drawing.Cad, _db)
            Dim paper As New CPT3D.PaperViewComponent With {.floornum = 1}
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   If Not paper.Visible Then Return
                                   t.Stop()
                                   CType(paper.Controls.Find("Button1", True).Single(), Button).PerformClick()
                               End Sub
            t.Start()
            Assert.That(paper.ShowDialog(), [Is].EqualTo(DialogResult.OK))
            t.Dispose()
            view.ProcFloorData(paper)

            Dim core As Cad3DLib.Core3D = view.GetCad3D()
            Assert.That({Drawn(core, 5), Drawn(core, 6)}, [Is].EqualTo({True, True}))
            view.Exit3D()
        End Sub

        <Test>
        Public Sub AComponentMovedIn2DIsDrawnAgainWhereItIsNow()
            Dim view As New CPT3D.CPT3DClass With {.floornum = 1}
            view.Init3D(_drawing.Cad, _db)
            Using t As Timer = AnswerViewComponent()
                view.CPT3DView()
            End Using
            Dim core As Cad3DLib.Core3D = view.GetCad3D()
            core.SetPickRestrict(ColumnFno)
            Assert.That(core.Pick(Centre, Centre), [Is].EqualTo(5))

            ' the column is moved 5 m aside in the drawing; the drawing reports the change (MainForm.ComponentGJChange,
            ' ComponentReShow3D), and the 3D view draws it again from the drawing
            Dim rec As New GraphyRec
            Dim column As PolyLineBlock = CType(_drawing.Cad.GetObjValue(ColumnFno, 5, rec), PolyLineBlock)
            column.ps = column.ps.Select(Function(p) New PointDouble(p.X + 5000, p.Y)).ToArray()
            _drawing.Cad.EditObject(ColumnFno, 5, column, rec)
            view.setReShowData(ColumnFno, 5)
            view.ReShow3D()

            Assert.That(core.Pick(Centre, Centre), [Is].EqualTo(0), "nothing is left where it stood")
            view.Exit3D()
        End Sub

        <Test>
        Public Sub UncheckingAKindInThe3DLayerTreeHidesItsComponents()
            Dim view As New CPT3D.CPT3DClass With {.floornum = 1}
            view.Init3D(_drawing.Cad, _db)
            Using t As Timer = AnswerViewComponent()
                view.CPT3DView()
            End Using
            Dim core As Cad3DLib.Core3D = view.GetCad3D()
            core.SetPickRestrict(ColumnFno)

            ' the tree shows the kinds chosen for the view as checked
            Dim tree As New TreeView With {.CheckBoxes = True}
            Dim layers As New CPT3D.Layer3DClass1 With {.CadObj = _drawing.Cad, .dbData = _db}
            AddHandler tree.AfterCheck, Sub(s As Object, e As TreeViewEventArgs) layers.TreeLayer3D_AfterCheck(e.Node)
            layers.LayerLoad(tree)
            Dim kz As TreeNode = tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "框架柱")
            Dim gz As TreeNode = tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "构造柱")
            Assert.That({kz.Checked, gz.Checked}, [Is].EqualTo({True, False}))

            kz.Checked = False
            Assert.That(core.Pick(Centre, Centre), [Is].EqualTo(0))
            kz.Checked = True
            Assert.That(core.Pick(Centre, Centre), [Is].EqualTo(5))
            view.Exit3D()
        End Sub

        <Test>
        Public Sub TheArea3DViewShowsTheChosenComponentsOnly()
            Dim view As New CPT3D.CPT3DClass With {.floornum = 1}
            view.Init3D(_drawing.Cad, _db)
            view.CPT3DAreaView({ColumnFno}, {6})

            Dim core As Cad3DLib.Core3D = view.GetCad3D()
            Assert.That(view.in3D, [Is].True)
            Assert.That(Drawn(core, 6), [Is].True)
            Assert.That(Drawn(core, 5), [Is].False)
            view.Exit3D()
        End Sub
    End Class

End Namespace
