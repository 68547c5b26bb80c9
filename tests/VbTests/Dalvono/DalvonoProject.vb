Imports System.IO
Imports System.Reflection
Imports CadLib
Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>
    ''' The program (081 DALVONO) started behind its licence check, on a project the test makes. The program folder is
    ''' a new folder holding the data\default files that the program ships (copied from the build output); the project
    ''' is the blank project database (data\default\MainDB.sdf) and empty drawing (CadEmpty.*) copied as 新建工程 does,
    ''' with floor 1 (3000 high) and its four papers. MainForm (the default instance that the program's classes name)
    ''' is shown without its Shown handler: that handler asks the dongle (CadCore.IsRunning, the gate, which refuses
    ''' here) and then runs InitProject, which the fixture runs itself; the drawing's periodic check is held
    ''' (CadCore.Lock). FormBegin is answered as a user who picks the project, or who makes it through 新建工程.
    ''' </summary>
    Friend NotInheritable Class DalvonoProject
        Implements IDisposable

        Public ReadOnly SysPath As String
        Public ReadOnly ProjectFile As String
        Public ReadOnly Main As DALVONO.MainForm
        Public ReadOnly Cad As CadCore
        Public ReadOnly Db As SqlDB.DbClass

        ''' <param name="prepare">runs on the project database before the program opens it (a project saved earlier)</param>
        ''' <param name="settings">the project is made through FormBegin's 新建工程 instead (named ProjectFile in the file dialog); it answers 工程设置, which then opens on it</param>
        Public Sub New(Optional prepare As Action(Of SqlDB.DbClass) = Nothing, Optional settings As Action(Of DALVONO.FormProj) = Nothing)
            SysPath = Path.Combine(Path.GetTempPath(), "dalvono-" & Guid.NewGuid().ToString("N"))
            ' the files as the program ships them (081's data\default): the test exe's own folder also serves the
            ' installation add-in, whose Data\Default holds other databases of the same names
            Dim shipped As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "081_DALVONO", "src", "data", "default"))
            Dim sysDefault As String = Path.Combine(SysPath, "data", "default")
            Directory.CreateDirectory(sysDefault)
            For Each f As String In Directory.GetFiles(shipped)
                File.Copy(f, Path.Combine(sysDefault, Path.GetFileName(f)))
            Next
            ' the project as 新建工程 lays it out (ProjClass.CopyProjInfo): <folder>\<name>\<name>.sdf beside the empty drawing
            Dim projectFolder As String = Path.Combine(SysPath, "Project", "楼1")
            ' as Mono's file dialogs give it (the program splits its paths at either separator)
            ProjectFile = Path.Combine(projectFolder, "楼1.sdf")
            If settings Is Nothing Then
                Directory.CreateDirectory(projectFolder)
                File.Copy(Path.Combine(sysDefault, "MainDB.sdf"), ProjectFile)
                For Each ext As String In {".DAM", ".DAD", ".DAI", ".DAX"}
                    File.Copy(Path.Combine(sysDefault, "CadEmpty" & ext), Path.Combine(projectFolder, "CadEmpty" & ext))
                Next
                Dim made As New SqlDB.DbClass()
                made.DbLogin(ProjectFile, "")
                Exec(made, "insert into prj_floor (floorNum, floorheight, ldm_height) values ('1', 3000, 0)")
                Dim papers As String() = {"轴网", "柱网平面图", "结构平面图", "建筑平面图"}
                For i As Integer = 0 To 3
                    Exec(made, "insert into prj_paper (id, pid, layerfrom, layerto, name, code, memo) values (" & (i + 1) & ", " & i & ", 1, 1, '" & papers(i) & "', '', '')")
                Next
                If prepare IsNot Nothing Then prepare(made)
                made.Dispose()
            End If

            DALVONO.PubProc.SysPath = SysPath
            ' the view a fresh start of the program has (Prjparam's shared defaults; an earlier test's project changed them)
            DALVONO.Prjparam.papertype = 0
            DALVONO.Prjparam.paperid = 1
            DALVONO.Prjparam.curViewx = 5000000
            DALVONO.Prjparam.curViewy = 5000000
            DALVONO.Prjparam.scale = 1 / 32
            Main = DALVONO.My.MyProject.Forms.MainForm
            Cad = CType(Field("CadObj"), CadCore)
            Db = CType(Field("dbData"), SqlDB.DbClass)
            Cad.Lock()
            Dim shown As EventHandler = CType([Delegate].CreateDelegate(GetType(EventHandler), Main, "MainForm_Shown"), EventHandler)
            RemoveHandler Main.Shown, shown
            Main.Show()
            Cad.SetSysPath(SysPath)
            SetField("IsFirst", True)
            If settings IsNot Nothing Then
                ' 新建工程 (the file named <folder>\楼1.sdf), then 工程设置; the welcome window shown again (the project
                ' not made) is cancelled
                Dim again As Timer = Nothing
                Using files As New FileDialogDriver(projectFolder & ".sdf"),
                      t1 = Answer(Of DALVONO.FormBegin)(Sub(f) f.BtnNew.PerformClick()),
                      t2 = Answer(Of DALVONO.FormProj)(Sub(f)
                                                           settings(f)
                                                           again = Answer(Of DALVONO.FormBegin)(Sub(b) b.DialogResult = DialogResult.Cancel)
                                                       End Sub)
                    Invoke("InitProject", False)
                End Using
                again?.Dispose()
                Return
            End If
            Using Answer(Of DALVONO.FormBegin)(Sub(f)
                                                    f.projpathName = ProjectFile
                                                    f.reValue = 1
                                                    f.DialogResult = DialogResult.OK
                                                End Sub)
                Invoke("InitProject", False)
            End Using
        End Sub

        ''' <summary>
        ''' On the paper 柱网平面图, 柱 → 点击布置柱 and a click place the blank project's 框架柱 KZ1 (600 x 600, item 1)
        ''' centred on (x, y). Gives its fid on layer 200101.
        ''' </summary>
        Public Function PlaceColumn(x As Double, y As Double) As Integer
            Main.ComboPaperType.SelectedIndex = 1
            Main.mnDrawPole.PerformClick()
            ComponentLibTests.ToolInput.Click(Cad, New PointDouble(x, y))
            Return Objects(ColumnLayer).Keys.Last()
        End Function

        ''' <summary>
        ''' 轴网 → 绘制轴网: the grid dialog answered with one span of 6000 down and one of 4500 left, then (its tool
        ''' entered) a click places the grid at (1000, 2000): axes 1 and 2 at x 1000 and 7000, A and B at y 2000 and 6500.
        ''' </summary>
        Public Sub DrawAxes()
            Using t = Answer(Of ComponentLib.CreateAxesForm)(
                Sub(f)
                    f.grdDown.Rows(0).Cells(1).Value = 6000
                    f.grdDown.Rows(0).Cells(2).Value = 1
                    f.grdLeft.Rows(0).Cells(1).Value = 4500
                    f.AxesOrder.UD_AxesOrder(f.grdDown, f.grdUp)
                    f.AxesOrder.LR_AxesOrder(f.grdLeft, f.grdRight)
                    f.CheckBoxUp.Checked = False
                    f.CheckBoxRight.Checked = False
                    f.BtnOk.PerformClick()
                End Sub)
                Main.mnAxesAdd.PerformClick()
            End Using
            Assert.That(ComponentLib.ReckonFormClass.CurComponentType, [Is].EqualTo(ComponentLib.ComponentType.AxesDraw))
            ComponentLibTests.ToolInput.Click(Cad, New PointDouble(1000, 2000))
        End Sub

        ''' <summary>The column layer of the paper 柱网平面图 (paper 2, layer 101).</summary>
        Public Const ColumnLayer As Integer = 200101

        ''' <summary>
        ''' 工程设置 as a user fills it on a project made through 新建工程: floor 1 (增加楼层), a paper on each of the four
        ''' tabs (增加图纸), the beam-end conditions (which the blank project leaves empty), then 保存.
        ''' </summary>
        Public Shared Sub FillNewProject(f As DALVONO.FormProj)
            f.TabControl1.SelectedTab = f.TabPage4
            f.BtnAddFloor.PerformClick()
            f.TabControl1.SelectedTab = f.TabPage2
            For Each page In {f.TabPage9, f.TabPage5, f.TabPage6, f.TabPage7}
                f.tabPaper.SelectedTab = page
                page.Controls.OfType(Of Button)().Single(Function(b) b.Text = "增加图纸").PerformClick()
            Next
            f.txthntqd.Text = "30"
            f.txtxs.Text = "1.5"
            f.txtpj.Text = "45"
            f.txtbjcs.Text = "500"
            f.btnSave.PerformClick()
            ' a check that refused leaves the dialog open
            If Not f.IsDisposed Then f.DialogResult = DialogResult.Cancel
        End Sub

        ''' <summary>Layer fno of the floor's paper of that type (prj_paper.pid: 0 轴网 … 3 建筑平面图), as the drawing numbers it.</summary>
        Public Function PaperLayer(paperType As Integer, fno As Integer) As Integer
            Return Cad.GetRealFno(CInt(Rows("select id from prj_paper where pid=" & paperType)(0)(0)), fno)
        End Function

        ''' <summary>打开工程 on this project, picked in the welcome window by its file.</summary>
        Public Sub OpenAgain()
            Using t = Answer(Of DALVONO.FormBegin)(Sub(f)
                                                       f.projpathName = ProjectFile
                                                       f.reValue = 1
                                                       f.DialogResult = DialogResult.OK
                                                   End Sub)
                Main.mniOpenProj.PerformClick()
            End Using
        End Sub

        Public Function Field(name As String) As Object
            Return GetType(DALVONO.MainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Main)
        End Function

        Public Sub SetField(name As String, value As Object)
            GetType(DALVONO.MainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(Main, value)
        End Sub

        Public Function Invoke(name As String, ParamArray args As Object()) As Object
            Return GetType(DALVONO.MainForm).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Main, args)
        End Function

        Public Shared Sub Exec(db As SqlDB.DbClass, sql As String)
            db.SqlParameters.Clear()
            Assert.That(db.ExecSQLPara(sql, True, ""), [Is].True, sql)
        End Sub

        Public Sub Exec(sql As String)
            Exec(Db, sql)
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
                    Dim dlg As T = OpenFormsNow().OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.IsHandleCreated)
                    If dlg Is Nothing Then Return
                    timer.Stop()
                    ' posted, so the reply runs inside the dialog's own modal loop (its Load may pump messages first)
                    dlg.BeginInvoke(reply, dlg)
                End Sub
            timer.Start()
            Return timer
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Main.TimerBF.Enabled = False
            Main.TimerSave.Enabled = False
            Main.ReckonObj.SetComponentMode(ComponentLib.ComponentType.None)
            ' closing asks whether to save the changes (MainForm's FormClosing): the test's project is dropped
            Using New MessageBoxWatcher(DialogResult.No)
                Main.Close()
            End Using
            Main.Dispose()
            Db.Dispose()
            DALVONO.PubProc.sysData.Dispose()
            Try
                Directory.Delete(SysPath, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class
End Namespace
