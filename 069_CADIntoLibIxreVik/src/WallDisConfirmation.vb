' Lists wall thicknesses in a DevExpress grid and lets the user add, delete, select and preview
' them, then hands the chosen thicknesses back to the WallSetForm held in changle. btnNext_Click
' merges the selected rows into changle.txtQH and raises the CRWS command. ChangZD runs the wall
' layout inside a transaction, cleans up intersecting elements through a temporary 3D view, then
' either returns to changle or opens an InspectForm with the failures. Double-clicking a row
' passes it to m_RevitHandler with this form as mIObj. ChangeModel draws a grouped preview of the
' two lines stored for that thickness. Each preview group's id is kept in DelList and deleted
' before the next preview, at layout time, and when the form closes.
Imports Autodesk.Revit.DB
Imports CaiJ
Imports DevExpress.XtraEditors.Repository
Imports AZFMRevit.FMPublicBLL
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RevitLibIxreVik

Public Class WallDisConfirmation
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Win32 keyboard injection; btnAdd_Click sends Enter down with flags 0, then up with flag
    ''' &amp;H2, the key-up flag.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="keybd_event", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Sub keybd_event(ByVal bVk As Keys, ByVal bScan As Byte, ByVal dwFlags As UInteger,
                                  ByVal dwExtraInfo As UInteger)
    End Sub

    ''' <summary>
    ''' 此窗体的自定义名称
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "墙"
        End Get
    End Property

    ''' <summary>
    ''' These interface members do no work for this form.
    ''' </summary>
    Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub

    Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub
    Public isPickBox As Boolean
    ''' <summary>
    ''' Must be assigned before ChangZD runs or the form closes, since both use it directly;
    ''' btnNext_Click does nothing while it is Nothing.
    ''' </summary>
    Public changle As WallSetForm = Nothing '建立Changle窗体变量
    ''' <summary>
    ''' Filled from changle.GetWallWideCol and passed to wallChangle.UpdateWidthcol before each
    ''' layout.
    ''' </summary>
    Public wallWideCol As New Collection '建立局部一维集合wallWideCol，用来消除多段线默认闭合不能检测去掉最后一根线段问题
    Public wallChangle As New wallChangleClass
    ''' <summary>
    ''' When True, NoShowErrorOrWarning is applied to the layout transaction before it starts.
    ''' </summary>
    Public cbLJ As Boolean = False '是否利用
    ''' <summary>
    ''' 0 selects the category 建筑墙 and 1 selects 结构墙 for the InspectForm; any other value passes
    ''' Nothing.
    ''' </summary>
    Public WallType As Integer
    ''' <summary>
    ''' When Nothing or empty after a successful layout, no inspection form is shown and this form
    ''' closes.
    ''' </summary>
    Public mReFailList As New List(Of InspectClass)
    ''' <summary>
    ''' Keyed by integer thickness; ChangeModel reads the first two lines of a list, so each list
    ''' used there needs at least two entries.
    ''' </summary>
    Public WallLineDict As New Dictionary(Of Integer, List(Of LineShape))
    ''' <summary>
    ''' Ids of preview groups; each deletion ignores its own failure, and the list is cleared
    ''' afterwards so ids are never deleted twice.
    ''' </summary>
    Public DelList As New List(Of ElementId)
    ''' <summary>
    ''' Reads the widths, deletes any preview, runs the layout, post-processes the created elements
    ''' on success, reports the count and elapsed time, then routes control back to changle or to an
    ''' InspectForm.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD

        Dim start As DateTime = Date.Now
        Dim num As Integer = 0


        ' The width collection must reach wallChangle before Wchangle runs, because the layout
        ' uses it.
        changle.GetWallWideCol(wallWideCol)
        wallChangle.UpdateWidthcol(wallWideCol) '执行配置文件键值对信息到LineWide局部字典wallWideColVar中


        '执行Sketch布局（由GraphicsBlockCol转换到RevitDocument）
        Dim trans As Transaction = New Transaction(m_doc, "Import CAD")
        If cbLJ = True Then
            Call NoShowErrorOrWarning(trans, m_doc)
        End If
        Dim isSucceed As Boolean = False '是否已经成功
        Dim t1 As DateTime = DateTime.Now


        Try
            ' Previews are deleted inside the same transaction as the layout, so the layout starts
            ' without them.
            trans.Start()
            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each delid As ElementId In DelList
                    Try
                        m_doc.Delete(delid)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If
            ' t1 is passed in and also marks the start of the time shown in the final message; num
            ' feeds the "成功识别" count.
            isSucceed = wallChangle.Wchangle(t1) '执行对角度曲线的开始结构布局,并进行寻偶
            num = wallChangle.GetComponentNum()
        Catch ex As Exception
            Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            ' The commit runs in Finally whether or not the layout threw, so elements created
            ' before an exception are kept.
            trans.Commit()
        End Try

        ' Intersection cleanup, layer handling and the report only run when Wchangle reports
        ' success.
        If isSucceed = True Then '如果布局成功
            ' The temporary 3D view exists only for the intersection checks and is deleted in the
            ' same transaction.
            Dim dv As View3D = RevitClass.Create3DView(m_doc, "临时三维视图") '创建一个三维视图
            Try
                trans.Start()
                RevitCPUClass.SetModelAnalysis(wallChangleClass.succeedElemList)
                ' 0.164042 is in Revit's internal feet, which equals 50 mm.
                RevitCPUClass.DeleteInstanceByIntersectsToCurve(m_doc, wallChangleClass.succeedElemList, dv, 0.164042,
                                                                isPickBox) '删除局部CAD布局中的所有临界碰撞构件
                changle.WallToColumn(dv, wallChangleClass.succeedElemList) '将列布局到三维视图中，用以删除与（剪切）构件临界的柱
                If dv IsNot Nothing Then m_doc.Delete(dv.Id)
            Catch ex As Exception
                ' On failure the work is rolled back, then a new transaction is started only to
                ' delete the temporary view; Finally commits it.
                If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                Focus()
                TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
                trans.Start()
                If dv IsNot Nothing Then m_doc.Delete(dv.Id)
            Finally
                trans.Commit()
            End Try


            Call LayerVisibleAndTagCreate(3, changle.cbShow.Checked, False, {"墙"}.ToList(),
                                          wallChangleClass.succeedElemList) '墙构件临时交互层


            Dim dt2 As DateTime = DateTime.Now
            Dim last As TimeSpan = t1.Subtract(start) '开始到t1的时间，即识别时间
            ' Measures from t1 to now, covering layout and cleanup; 75 seconds is shown as
            ' "0时1分15秒".
            Dim span As TimeSpan = dt2.Subtract(t1) '测试时间到结构建立完成的时间
            Focus()
            TaskDialog.Show("提示",
                            "成功识别" & num.ToString & "个墙" & vbCrLf & "生成时间：" & span.Hours & "时" & span.Minutes & "分" & span.Seconds &
                            "秒")

            '检查墙的布局
            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                ' With no failures, control returns to changle, and closing this form runs
                ' WallDisConfirmation_Closed, which clears the previews.
                Call AnalogButton.AnalogButton.SetOk()
                m_Handler.m_Form = changle
                changle.Visible = True
                Me.Close()
                Return True

            End If
            ' An already open InspectForm is reused and brought forward instead of opening a
            ' second one.
            Dim InspectForm As System.Windows.Forms.Form = Application.OpenForms("InspectForm")
            If InspectForm Is Nothing OrElse InspectForm.IsDisposed Then
                Dim strCategory As String = Nothing
                If WallType = 0 Then
                    strCategory = "建筑墙"
                ElseIf WallType = 1 Then
                    strCategory = "结构墙"
                End If
                Dim InspectForm1 As New InspectForm
                InspectForm1.Init(mReFailList, strCategory)
                ' The form only appears if Init found errors; it is owned by the current process's
                ' main window.
                If InspectForm1.IsExistErr Then
                    m_RevitHandler.mIObj = InspectForm1
                    Dim MainHwnd As IntPtr =
                            System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    InspectForm1.Show(Windows.Forms.Control.FromHandle(MainHwnd))
                End If

            Else
                InspectForm.Activate()
                InspectForm.WindowState = FormWindowState.Normal


            End If
        End If

        ' Reached when an inspection form was involved or layout failed; this form stays open.
        Call AnalogButton.AnalogButton.SetOk()
        m_Handler.m_Form = changle
        changle.Visible = True

        Return True
    End Function

    ''' <summary>
    ''' Handles two messages: a WallThickness draws its preview lines, and the integer 1 deletes all
    ''' previews.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If TypeOf obj Is WallThickness Then
            Dim thickness As WallThickness = CType(obj, WallThickness)
            Dim key As Integer
            Dim lines As List(Of LineShape) = Nothing
            ' Thick "200" parses to key 200; if that key has no entry in WallLineDict, nothing is
            ' drawn.
            If Integer.TryParse(thickness.Thick, key) AndAlso WallLineDict.TryGetValue(key, lines) Then
                Call DrawNonLine(lines(0).Pt1, lines(0).pt2, lines(1).Pt1, lines(1).pt2)
            End If
        ElseIf TypeOf obj Is Integer Then
            ' The integer 1 is raised by WallDisConfirmation_Closed, so closing removes every
            ' preview group.
            If CInt(obj) = 1 Then
                Dim trans1 As New Transaction(m_doc, "Create")
                Try
                    trans1.Start()
                    If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                        For Each delid As ElementId In DelList
                            Try
                                m_doc.Delete(delid)
                            Catch ex As Exception

                            End Try
                        Next
                        DelList.Clear()
                    End If
                Catch ex As Exception
                    trans1.RollBack()
                Finally
                    trans1.Commit()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges the selected grid thicknesses into the comma-separated text of changle.txtQH, then
    ''' hides this form and raises the wall creation command.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        If changle IsNot Nothing Then
            m_Handler.m_Form = Me
            ' Existing entries are kept; empty pieces from text such as "200,,300" are dropped.
            Dim array() As String = changle.txtQH.Text.Split({","c}, StringSplitOptions.RemoveEmptyEntries)

            Dim thickList As New List(Of String)
            For i = 0 To array.Length - 1
                thickList.Add(array(i))
            Next
            Dim rowArray As Integer() = GridView1.GetSelectedRows
            For Each row As Integer In rowArray
                Dim obj = GridView1.GetRow(row)
                ' Rows whose Thick is empty, non-numeric, signed or decimal are skipped, since
                ' rows added by btnAdd_Click can hold an empty value.
                If String.IsNullOrEmpty(CType(obj, WallThickness).Thick) OrElse Not IsNumeric(CType(obj, WallThickness).Thick) OrElse CType(obj, WallThickness).Thick.Contains("-") OrElse CType(obj, WallThickness).Thick.Contains("+") OrElse CType(obj, WallThickness).Thick.Contains(".") Then
                    Continue For
                End If
                Dim LastWallThick As Integer = CType(CType(obj, WallThickness).Thick, Integer)
                ' Duplicates are matched as exact strings, so "200" already in the text is not
                ' added again.
                If thickList.Contains(CType(obj, WallThickness).Thick) Then
                    Continue For
                End If
                thickList.Add(CType(obj, WallThickness).Thick)
            Next
            ' The sort compares strings, so "100", "200" and "1000" come out as 100, 1000, 200.
            thickList = thickList.OrderBy(Function(x) x).ToList()
            If thickList.Count > 0 Then
                changle.txtQH.Text = thickList(0)
                For i = 1 To thickList.Count - 1
                    changle.txtQH.Text = changle.txtQH.Text & "," & thickList(i)
                Next
            End If
            ' m_Handler.m_Form was set to this form above, so the raised CRWS command is tied to
            ' it.
            Me.Visible = False
            m_Handler.EventRaise(EnumButtonType.CRWS) '执行新建一个墙结构的命令
        End If
    End Sub
    Private Sub btnCheckAll_Click(sender As Object, e As EventArgs) Handles btnCheckAll.Click
        GridView1.SelectAll()
    End Sub
    Private Sub btnUncheckAll_Click(sender As Object, e As EventArgs) Handles btnUncheckAll.Click
        ' Row handles are assumed to match list indices, which holds because the grid is bound
        ' directly to WallWidthlist.
        For i = 0 To WallWidthlist.Count - 1
            GridView1.UnselectRow(i)
        Next
    End Sub

    ''' <summary>
    ''' Removes the focused row and keeps the other selections on the same items by shifting later
    ''' handles down one.
    ''' </summary>
    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        If WallWidthlist Is Nothing OrElse WallWidthlist.Count = 0 Then
            Return
        End If

        Dim row As Integer = GridView1.FocusedRowHandle
        Dim selectRowHandle = GridView1.GetSelectedRows
        WallWidthlist.RemoveAt(row)

        For i = 0 To WallWidthlist.Count - 1
            GridView1.UnselectRow(i)
        Next
        ' Example: selected {0,2,3} with row 2 deleted reselects 0 and, for old row 3, handle 2.
        For Each item As Integer In selectRowHandle
            If item < row Then
                GridView1.SelectRow(item)
            ElseIf item > row Then
                GridView1.SelectRow(item - 1)
            End If
        Next
        ' Ids are renumbered 1..n so they stay contiguous after the removal.
        Call OrderWallWidthlistId()
        GridControl1.DataSource = WallWidthlist
        GridView1.RefreshData()
    End Sub

    ''' <summary>
    ''' The constructor is given "100" so its setter accepts it, then _Thick is cleared directly so
    ''' the new cell starts empty.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim widthClass As New WallThickness(WallWidthlist.Count + 1, "100")
        widthClass._Thick = ""
        WallWidthlist.Add(widthClass)
        GridControl1.DataSource = WallWidthlist
        GridView1.SelectRow(WallWidthlist.Count - 1)
        GridView1.Focus()
        GridView1.FocusedRowHandle = WallWidthlist.Count - 1
        ' Column 1 is the thickness column; the simulated Enter below puts the focused cell into
        ' editing.
        GridView1.FocusedColumn = GridView1.Columns(1)
        GridView1.SelectCells(WallWidthlist.Count - 1, GridView1.Columns(1), WallWidthlist.Count - 1,
                              GridView1.Columns(1))
        GridView1.RefreshData()
        keybd_event(Keys.Enter, 0, 0, 0)

        '松开回车键 
        keybd_event(Keys.Enter, 0, &H2, 0)
    End Sub

    Public Sub OrderWallWidthlistId()
        For i = 0 To WallWidthlist.Count - 1
            WallWidthlist(i).Id = i + 1
        Next
    End Sub
    Public Sub OrderWallWidthlist()
        ' Sorts by Thick as strings and builds a new list, so the grid's DataSource must be
        ' reassigned to show it.
        WallWidthlist = WallWidthlist.OrderBy(Function(x) x.Thick).ToList()
    End Sub
    ''' <summary>
    ''' Bound as the grid's DataSource; list index i equals row handle i.
    ''' </summary>
    Public WallWidthlist As New List(Of WallThickness)

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
    End Sub
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim ee = TryCast(e, System.Windows.Forms.MouseEventArgs)
        If ee Is Nothing Then Return
        ' Only a real mouse double-click on a data row in the "序号" column sends that row to
        ' m_RevitHandler.
        Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GridView1.CalcHitInfo(New System.Drawing.Point(ee.X, ee.Y))
        If info.RowHandle >= 0 AndAlso info.Column IsNot Nothing Then
            Select Case info.Column.Caption
                Case "序号"
                    Dim obj = GridView1.GetRow(info.RowHandle)
                    m_RevitHandler.mIObj = Me
                    m_RevitHandler.EventRaise(obj)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Deletes the old preview, draws each point pair as a model line on the active view's level,
    ''' and groups both lines; if the second line fails, the first is deleted.
    ''' </summary>
    Private Sub DrawNonLine(pt1 As PointDouble, pt2 As PointDouble, pt3 As PointDouble, pt4 As PointDouble)
        Dim trans1 As New Transaction(m_doc, "Create")
        Dim sm As ModelCurveArray = Nothing
        Dim group As Group = Nothing
        Dim listId As New List(Of ElementId)
        Try
            trans1.Start()
            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each delid As ElementId In DelList
                    Try
                        m_doc.Delete(delid)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If

            Dim gb As GraphicsBlock

            gb = LayerObjectClass.ConstructGraphy(pt1, pt2)
            Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            sm = CreateModelLine(gb, level)
            If sm Is Nothing Then Return
            listId.Add(sm(0).Id)
            gb = LayerObjectClass.ConstructGraphy(pt3, pt4)
            sm = CreateModelLine(gb, level)
            If sm Is Nothing Then
                m_doc.Delete(listId(0))
                Return
            End If
            listId.Add(sm(0).Id)
            group = m_doc.Create.NewGroup(listId)

        Catch ex As Exception
            trans1.RollBack()
        Finally
            ' After RollBack the status is no longer Started, so this commits only a transaction
            ' that succeeded.
            If trans1.GetStatus() = TransactionStatus.Started Then trans1.Commit()
        End Try
        If group Is Nothing Then Return
        ' The group is recorded so the next preview, ChangZD or closing the form deletes it.
        DelList.Add(group.Id)
        ' The view is centered on the group, and both lines are selected so the user can see which
        ' CAD lines make up this thickness.
        RevitCPUClass.CenterInView(commandData.Application.ActiveUIDocument, group, 5)
        commandData.Application.ActiveUIDocument.Selection.SetElementIds(listId)
    End Sub

    Private Sub WallDisConfirmation_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
        changle.Visible = True
        changle.Focus()
    End Sub

    ''' <summary>
    ''' Row model for the grid; Id holds the 1-based position that OrderWallWidthlistId assigns.
    ''' </summary>
    Public Class WallThickness
        Sub New(idValue As String, len As String)
            Me.Id = idValue
            Me.Thick = len
        End Sub

        Public Property Id As String
        ''' <summary>
        ''' Public so btnAdd_Click can store an empty value without triggering the setter's message.
        ''' </summary>
        Public _Thick As String
        Property Thick As String
            Get
                Return _Thick
            End Get
            Set(value As String)
                ' Accepts only positive whole numbers without sign or decimal point: "250" is
                ' stored, while "0", "-5", "+5" and "12.0" show a message and leave the old value.
                If String.IsNullOrEmpty(value) OrElse (IsNumeric(value) AndAlso CDbl(value) <= 0) OrElse Not IsNumeric(value) OrElse value.Contains("-") OrElse value.Contains("+") OrElse value.Contains(".") Then
                    MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                Else
                    _Thick = value
                End If
            End Set
        End Property

    End Class
End Class
