' Converts CAD column outlines and labels into Revit column instances, and keeps the settings for
' that conversion. Init supplies the layer-name collections, Load restores the saved settings and
' fills the level combos, and the buttons raise handler events. The BaseFormInterFace members
' ChangZD, PickBoxChange and PickPointChange do the work: ComPoleClass extracts pole data from the
' layers, then ComPoleChangeClass builds elements between the chosen levels inside Revit
' transactions. On closing, the settings are packed into strs; ChangeModel writes them when it
' receives 3, opens the column-table form on 4, and passes any other value to
' LayerVisibleAndTagCreate.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Imports RevitLibIxreVik
Imports FuncIxreVik
Imports CadLib
Imports AnalogButton
Imports RebarChange
Imports ComponentFunctionLib
Imports BaseControlLib
Imports LockClassGJ
Imports AzRevitBase

Public Class PoleForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Layer names shown in ListZF and handed to ComPoleClass; each item is read as a String, and
    ''' Nothing leaves the list empty.
    ''' </summary>
    Private ZFCol As Collection
    ''' <summary>
    ''' Layer names shown in ListZL; ChangZD, PickBoxChange and PickPointChange refuse to run while
    ''' this collection or ListZL is empty.
    ''' </summary>
    Private ZLCol As Collection
    ''' <summary>
    ''' 所有可见的CAD图层
    ''' </summary>
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Box stored by PickBoxChange and read by PoleChanelge when it is called with True, so it must
    ''' be set before Change(True).
    ''' </summary>
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    ''' <summary>
    ''' Failure records for the current run; PoleChanelge and PointChange replace it on every run,
    ''' and ChangZD opens InspectForm from it when it is not empty.
    ''' </summary>
    Private mReFailList As List(Of InspectClass) = New List(Of InspectClass)
    Public Const ClassName As String = "柱"
    ' The interface's name of the form: the constant above.
    Private ReadOnly Property FormClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return ClassName
        End Get
    End Property
    Private TagList As New List(Of IndependentTag)

    ''' <summary>
    ''' Numeric fields set here and not read anywhere else in this class.
    ''' </summary>
    Private KD As Double = 60
    Private JJ As Double = 300
    Private GD As Double = 300
    ''' <summary>
    ''' 保存设置
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage

    ''' <summary>
    ''' Levels filled from cbLevelTop on load; ChangePole and PointChange index it with the
    ''' SelectedIndex of both level combos.
    ''' </summary>
    Public LevelList As List(Of Level) = New List(Of Level)
    ''' <summary>
    ''' Settings packed by CacheUIDataToSql as ten "/"-separated fields, in the same order
    ''' InitializeData reads them back.
    ''' </summary>
    Public strs As String = ""
    ''' <summary>
    ''' Set True when the table button hides this form; FormReLoad then raises 4 instead of 2, and
    ''' OpenTable sets it back to False.
    ''' </summary>
    Private IsOpenTable As Boolean = False

    ''' <summary>
    ''' Last valid bottom and top level indices, used to undo a selection that would put the bottom
    ''' level above the top level.
    ''' </summary>
    Public cbLevelButtonIndex As Integer = 0
    Public cbLevelTopIndex As Integer = 0
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    ''' <summary>
    ''' Must run before the form loads, because Load_listzf and Load_listzl read these collections
    ''' through FormReLoad.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    Private Sub PoleForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' FormReLoad fills the layer lists and raises the display event; InitializeData then
        ' restores the text boxes before the level combos are filled.
        FormReLoad()
        InitializeData()
        LevelList = PublicMethod.SetLevelInComboBox(m_doc, cbLevelTop, True)
        PublicMethod.SetLevelInComboBox(m_doc, cbLevelButton, False)
        m_Handler.SetingClick(Me, spt1)

        ' Records the starting indices so that the first invalid combo change has a value to
        ' revert to.
        cbLevelButtonIndex = cbLevelButton.SelectedIndex
        cbLevelTopIndex = cbLevelTop.SelectedIndex
    End Sub
    ''' <summary>
    ''' 初始化数据
    ''' </summary>
    Private Sub InitializeData()
        ' An empty value means no settings are saved, so the defaults are used; otherwise fields 0
        ' to 9 are read by position.
        Dim count As String = DataSaveClass.GetProperValue("柱转化设置")

        If count = "" Then
            Me.TextNameBefore.Text = ""
            Me.BtnIsNeedChangle.Checked = True
            Me.tbName.Text = "KZ1"
            Me.cbShow.Checked = True
            Me.txtMinPeri.Text = 1200
            Me.txtMaxPeri.Text = 12000
            Me.txtMinArea.Text = 0.08
            Me.txtMaxArea.Text = 20
            Me.rbPeri.Checked = True
            Me.txtBSF.Text = "KZ,LZ,AZ,YAZ,YBZ,YDZ,YYZ,YJZ,GBZ,GDZ,GAZ,GJZ,GYZ,JZ,DZ,QZ,GZ"

        Else
            ' For example "/1/KZ1/1/1200/12000/0.08/20/1/KZ,LZ" gives an empty prefix, conversion
            ' on, name KZ1, tags shown, perimeter 1200–12000, area 0.08–20, perimeter mode, and
            ' marks KZ,LZ.
            Dim lists = count.Split("/").ToList
            Me.TextNameBefore.Text = lists(0)
            If CInt(lists(1)) = 0 Then
                Me.BtnIsNeedChangle.Checked = False
            Else
                Me.BtnIsNeedChangle.Checked = True
            End If
            Me.tbName.Text = lists(2)
            If CInt(lists(3)) = 0 Then
                Me.cbShow.Checked = False
            Else
                Me.cbShow.Checked = True
            End If
            Me.txtMinPeri.Text = lists(4)
            Me.txtMaxPeri.Text = lists(5)
            Me.txtMinArea.Text = lists(6)
            Me.txtMaxArea.Text = lists(7)
            ' Mode 1 selects perimeter; CacheUIDataToSql writes 2 for area, and any value other
            ' than 1 selects rbArea.
            If CInt(lists(8)) = 1 Then
                Me.rbPeri.Checked = True
            Else
                Me.rbArea.Checked = True
            End If
            Me.txtBSF.Text = lists(9)
        End If
    End Sub
    Private Sub Load_listzf()
        ' The list is cleared first, so a Nothing collection leaves it empty instead of showing
        ' stale layers.
        ListZF.Items.Clear()
        If ZFCol Is Nothing Then
            Exit Sub
        End If
        For Each item As String In ZFCol
            ListZF.Items.Add(item)
        Next
    End Sub
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If ZLCol Is Nothing Then
            Exit Sub
        End If
        For Each item As String In ZLCol
            ListZL.Items.Add(item)
        Next
    End Sub
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.按钮_提取柱标注图层)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.按钮_提取柱边线图层)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        ' SetOk runs before the selection check, so it runs even when nothing is selected.
        SetOk()
        If Me.ListZF.SelectedIndex < 0 Then Exit Sub
        ' Removes the selected entry from both the list box and the shared RevitDwgClass
        ' collection that the delete helper receives.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.按钮_删除提取图层)
    End Sub

    Private Sub BtnDelLine_Click(sender As Object, e As EventArgs) Handles BtnDelLine.Click
        SetOk()
        If Me.ListZL.SelectedIndex < 0 Then Exit Sub
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.按钮_删除提取图层)
    End Sub
    ''' <summary>
    ''' Unlike the single-delete buttons, the delete-all buttons need no selection and do not call
    ''' SetOk.
    ''' </summary>
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.按钮_删除所有提取图层)
    End Sub
    Private Sub BtnDelZlAll_Click(sender As Object, e As EventArgs) Handles BtnDelZlAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.按钮_删除所有提取图层)
    End Sub
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        ' Equal top and bottom levels stop all three conversion buttons before any event is
        ' raised.
        If IsErrLevel() Then Exit Sub
        m_Handler.EventRaise(EnumButtonType.按钮_一键转化柱)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        If IsErrLevel() Then Exit Sub
        m_Handler.EventRaise(EnumButtonType.按钮_框选转化柱)
    End Sub
    Private Sub BtnPointChangle_Click(sender As Object, e As EventArgs) Handles BtnPointChangle.Click
        If IsErrLevel() Then Exit Sub
        m_Handler.EventRaise(EnumButtonType.按钮_点选转化柱)
    End Sub
    ''' <summary>
    ''' Runs extraction only: False scans the whole drawing with ChangleZD, and True limits the scan
    ''' to PickedBox; element creation happens later in ChangePole.
    ''' </summary>
    Private Function PoleChanelge(bn As Boolean) As List(Of pole)
        Dim s As String = Me.txtBSF.Text
        Dim listZFSplit As String()
        ' Commas become "、" and a trailing separator is dropped, so "KZ,LZ," becomes "KZ、LZ" and
        ' splits into two marks; full-width commas are not replaced here.
        Dim str As String = s.Replace(",", "、")
        str = str.Trim.TrimEnd("、"c)
        listZFSplit = str.Split("、")
        ' A fresh list is made per run and handed to the component through SetCol, so the failures
        ' gathered belong to this run only.
        mReFailList = New List(Of InspectClass)
        Dim component As ComPoleClass = New ComPoleClass
        Dim data As List(Of pole) = New List(Of pole)
        component.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        component.SetCol(mReFailList, listZFSplit.ToList)
        Dim aa As String = ""
        ' The mode string passed to InitData is "area" when rbArea is checked and "peri"
        ' otherwise.
        If Me.rbArea.Checked Then
            aa = "area"
        Else
            aa = "peri"
        End If
        ' The argument order is max area, min area, min perimeter, max perimeter, so it differs
        ' between area and perimeter.
        component.InitData(CDbl(Me.txtMaxArea.Text), CDbl(txtMinArea.Text), CDbl(txtMinPeri.Text), CDbl(txtMaxPeri.Text), aa, Me.BtnIsNeedChangle.Checked, tbName.Text)
        If bn = False Then
            component.ChangleZD()
        Else
            component.PickBoxChange(PickedBox)
        End If

        data = component.GetPoleData()
        Return data
    End Function
    Private Function ChangePole(lastPolesCol As List(Of pole)) As Integer
        Dim lastSortInfo = GetPoleSortInfo()
        Dim componentChange As ComPoleChangeClass = New ComPoleChangeClass()
        ' Must run inside an open transaction, because Change starts t before calling this; the
        ' lower and upper levels come from the two combos' indices into LevelList.
        componentChange.InitData(mReFailList, LevelList(cbLevelButton.SelectedIndex), LevelList(cbLevelTop.SelectedIndex), Me.BtnIsNeedChangle.Checked, TextNameBefore.Text, "", "柱转化", 0, Nothing, Me.tbName.Text, True, False, 100, lastSortInfo)
        componentChange.ChanglePole(lastPolesCol)
        Return componentChange.GetComponentNum
    End Function
    ''' <summary>
    ''' Builds the classification that ComPoleChangeClass receives: key "框架柱" holds the txtBSF marks
    ''' split on ",", "，" and "、", and keys "墙柱" and "构造柱" each hold one empty string.
    ''' </summary>
    Private Function GetPoleSortInfo() As Dictionary(Of String, String())
        Dim result As Dictionary(Of String, String()) = New Dictionary(Of String, String())
        Dim Strs As String()
        Strs = Me.txtBSF.Text.Split(","c, "，"c, "、"c)
        If Strs IsNot Nothing Then
            result.Add("框架柱", Strs)
        End If
        Strs = {""}
        If Strs IsNot Nothing Then
            result.Add("墙柱", Strs)
        End If
        If Strs IsNot Nothing Then
            result.Add("构造柱", Strs)
        End If
        Return result
    End Function
    Private Sub PoleForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The settings string is rebuilt before the running-event check, so strs is current even
        ' when the close is cancelled.
        CacheUIDataToSql()
        ' The close is cancelled while a handler event is still running, so the form stays open.
        If m_Handler.IsEventRun Then
            e.Cancel = True
            Return
        End If
        ' Raising 3 with this form as mIObj matches ChangeModel's branch that writes strs into
        ' DataSaveClass.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
        m_Handler.EventRaise(EnumButtonType.按钮_关闭转化柱)
    End Sub
    ''' <summary>
    ''' Packs the settings in the order prefix, conversion flag (1/0), name, show-tag flag (1/0),
    ''' min and max perimeter, min and max area, mode (1 perimeter, 2 area), and marks.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        Me.strs = Me.TextNameBefore.Text
        If Me.BtnIsNeedChangle.Checked Then
            strs = strs & "/" & "1"
        Else
            strs = strs & "/" & "0"
        End If
        strs = strs & "/" & Me.tbName.Text
        If Me.cbShow.Checked Then
            strs = strs & "/" & "1"
        Else
            strs = strs & "/" & "0"
        End If
        strs = strs & "/" & Me.txtMinPeri.Text
        strs = strs & "/" & Me.txtMaxPeri.Text
        strs = strs & "/" & Me.txtMinArea.Text
        strs = strs & "/" & Me.txtMaxArea.Text
        If Me.rbPeri.Checked Then
            strs = strs & "/" & "1"
        Else
            strs = strs & "/" & "2"
        End If
        strs = strs & "/" & Me.txtBSF.Text
    End Sub
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Both the list box and ZLCol must contain outline layers; otherwise the user is prompted
        ' and the call reports False.
        If Me.ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation, "提示")
            Return False
        End If
        Change(False)
        ' With no failures the call returns True right away, and the inspection form is neither
        ' opened nor refreshed.
        If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
            Return True
        End If
        ' An existing, undisposed InspectForm is brought forward instead of a second one being
        ' created.
        Dim form As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms("InspectForm")
        If form Is Nothing OrElse form.IsDisposed Then
            Dim inspectForm As InspectForm = New InspectForm
            inspectForm.Init(mReFailList, PoleForm.ClassName)
            ' The new inspection form is shown, owned by the host's main window, only when its
            ' Init reports errors.
            If inspectForm.IsExistErr Then
                m_RevitHandler.mIObj = inspectForm
                Dim p4 As IntPtr = Process.GetCurrentProcess.MainWindowHandle
                inspectForm.Show(Control.FromHandle(p4))
            End If
        Else
            form.Activate()
            form.WindowState = FormWindowState.Normal
        End If
        SetOk()

        Return True
    End Function
    ''' <summary>
    ''' False shows the result in a dialog after a whole-drawing run; True writes it to
    ''' m_Handler.statusPrompt after a box run.
    ''' </summary>
    Public Sub Change(bn As Boolean)
        Dim startTime As DateTime = DateTime.Now
        Progress.MarqueeProgress.Start()
        Dim t As Transaction = New Transaction(m_doc, "Import CAD")
        Progress.MarqueeProgress.SetTipInfo("正在进行柱转化")
        Dim num As Integer = 0
        Dim lastPolesCol As New List(Of pole)
        ' Extraction runs outside the transaction; if it throws, the error is shown and
        ' lastPolesCol stays an empty list.
        Try
            lastPolesCol = PoleChanelge(bn)
        Catch ex As Exception
            Focus()
            TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        End Try
        Try
            ' Creation runs in its own transaction, and the Finally commits it even when
            ' ChangePole throws.
            t.Start()
            num = ChangePole(lastPolesCol)
        Catch ex As Exception
            Focus()
            TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        Finally
            t.Commit()
        End Try
        '重新设置显示
        Dim view3 As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        Try
            t.Start()
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            ' Runs on ComPoleChangeClass.succeedElemList with the given tolerance; errors in this
            ' block are swallowed, and the transaction is still committed.
            RevitCPUClass.DeleteInstanceByIntersects(m_doc, ComPoleChangeClass.succeedElemList, view3, 0.164042, False)
            RevitCPUClass.UnjoinAllGeometry(m_doc, ComPoleChangeClass.succeedElemList, view3)
        Catch ex As Exception

        Finally
            t.Commit()

        End Try
        ' Display code 3 is applied to the created elements, and the cbShow state controls the
        ' tags.
        PublicMethod.LayerVisibleAndTagCreate(3, cbShow.Checked, False, {PoleForm.ClassName}.ToList, ComPoleChangeClass.succeedElemList)
        Progress.MarqueeProgress.close()
        Dim endTime As DateTime = DateTime.Now
        ' Only the hours, minutes and seconds are reported; a 75-second run shows as 0时1分15秒.
        Dim timecha As TimeSpan = endTime.Subtract(startTime)
        If bn = False Then
            Focus()
            TaskDialog.Show("提示", "成功识别" + num.ToString + "个柱" & vbCrLf & "时间：" & timecha.Hours & "时" & timecha.Minutes & "分" & timecha.Seconds & "秒")
        Else
            m_Handler.statusPrompt = "成功识别" + num.ToString + "个柱，时间：" & timecha.Hours & "时" & timecha.Minutes & "分" & timecha.Seconds & "秒"
        End If

    End Sub
    Public Sub PickBoxChange(pickBox As Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose corners are less than 1 apart is treated as a click, not a drag, and is
        ' ignored.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Return
        End If
        ' The box is stored before the layer check, so it is kept even when the run is refused.
        PickedBox = pickBox
        If Me.ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation, "提示")
            Return
        End If
        Change(True)


    End Sub
    ''' <summary>
    ''' Differs from Change in three ways: extraction and creation share one transaction, no timing
    ''' message is shown, and LayerVisibleAndTagCreate is not called afterwards.
    ''' </summary>
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
        If Me.ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation, "提示")
            Return
        End If
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在进行柱转化")
        Dim t As Transaction = New Transaction(m_doc, "Import CAD")
        Dim num As Integer = 0
        Try
            t.Start()
            ' PointChange extracts and creates inside the open transaction, so an extraction error
            ' also ends the creation step.
            num = PointChange(pickPoint)
        Catch ex As Exception
            Focus()
            TaskDialog.Show("提示", ex.Message.ToString() + ex.StackTrace)
        Finally
            t.Commit()
        End Try
        Dim view3 As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
        Try
            t.Start()
            RevitCPUClass.SetModelAnalysis(ComPoleChangeClass.succeedElemList)
            RevitCPUClass.DeleteInstanceByIntersects(m_doc, ComPoleChangeClass.succeedElemList, view3, 0.164042, False)
            RevitCPUClass.UnjoinAllGeometry(m_doc, ComPoleChangeClass.succeedElemList, view3)
        Catch ex As Exception

        Finally
            t.Commit()

        End Try


        Progress.MarqueeProgress.close()
    End Sub
    Private Function PointChange(pickPoint As XYZ) As Integer
        Dim s As String = Me.txtBSF.Text
        Dim listZFSplit As String()
        ' Both ASCII and full-width commas are turned into "、", so "KZ，LZ" also splits into two
        ' marks.
        Dim str As String = s.Replace(",", "、").Replace("，", "、")
        str = str.Trim.TrimEnd("、"c)
        listZFSplit = str.Split("、")
        mReFailList = New List(Of InspectClass)
        Dim component As ComPoleClass = New ComPoleClass
        Dim data As List(Of pole) = New List(Of pole)
        component.Init(ZFCol, ZLCol, Nothing, AllLayerCol, Me)
        component.SetCol(mReFailList, listZFSplit.ToList)
        Dim aa As String = ""
        If Me.rbArea.Checked Then
            aa = "area"
        Else
            aa = "peri"
        End If
        component.InitData(CDbl(Me.txtMaxArea.Text), CDbl(txtMinArea.Text), CDbl(txtMinPeri.Text), CDbl(txtMaxPeri.Text), aa, Me.BtnIsNeedChangle.Checked, tbName.Text)
        component.PointChange(pickPoint)
        data = component.GetPoleData()

        '获取柱分类信息
        Dim lastSortInfo = GetPoleSortInfo()
        Dim componentChange As ComPoleChangeClass = New ComPoleChangeClass()
        componentChange.InitData(mReFailList, LevelList(cbLevelButton.SelectedIndex), LevelList(cbLevelTop.SelectedIndex), Me.BtnIsNeedChangle.Checked, TextNameBefore.Text, "", "柱转化", 0, Nothing, Me.tbName.Text, True, False, 100, lastSortInfo)
        componentChange.ChanglePole(data)
        Return componentChange.GetComponentNum
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click, Label1.Click
        m_Handler.SetingClick(Me, spt1)
    End Sub
    ''' <summary>
    ''' Each toggle raises event 2 with this form, which reaches ChangeModel's default branch and
    ''' reapplies display code 2.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub txtMinPeri_Leave(sender As Object, e As EventArgs) Handles txtMinPeri.Leave
        ' If the text fails validation it is reset to the default 1200 and the range check is
        ' skipped.
        If InputTextDecideClass.FloatNumberMatch(Me.txtMinPeri.Text, 999, False, True) = False Then
            Me.txtMinPeri.Text = 1200
            Return
        End If
        ' When min exceeds max, for example min 15000 and max 12000, the edited box is cleared and
        ' gets focus back, so the user must re-enter it.
        If CDbl(txtMinPeri.Text) > CDbl(Me.txtMaxPeri.Text) Then
            MsgBox("不可大于最大周长，请重新输入", vbInformation, "错误信息")

            Me.txtMinPeri.Text = Nothing
            Me.txtMinPeri.Focus()
        End If
    End Sub

    Private Sub txtmaxPeri_Leave(sender As Object, e As EventArgs) Handles txtMaxPeri.Leave
        If InputTextDecideClass.FloatNumberMatch(Me.txtMaxPeri.Text, 999, False, True) = False Then
            Me.txtMaxPeri.Text = 12000
            Return
        End If
        ' Same pair check as txtMinPeri, but run from the max box, so it is the max box that is
        ' cleared.
        If CDbl(txtMinPeri.Text) > CDbl(Me.txtMaxPeri.Text) Then
            MsgBox("不可小于最小周长，请重新输入", vbInformation, "错误信息")

            Me.txtMaxPeri.Text = Nothing
            Me.txtMaxPeri.Focus()
        End If
    End Sub

    Private Sub txtMaxArea_Leave(sender As Object, e As EventArgs) Handles txtMaxArea.Leave
        If InputTextDecideClass.FloatNumberMatch(Me.txtMaxArea.Text, 999, False, True) = False Then
            ' The area boxes reset to 20 and 0.08 on invalid input, and the same
            ' min-greater-than-max check then clears the edited box.
            Me.txtMaxArea.Text = 20
            Return
        End If
        If CDbl(txtMinArea.Text) > CDbl(Me.txtMaxArea.Text) Then
            MsgBox("不可小于最小面积，请重新输入", vbInformation, "错误信息")

            Me.txtMaxArea.Text = Nothing
            Me.txtMaxArea.Focus()
        End If
    End Sub

    Private Sub txtMinArea_Leave(sender As Object, e As EventArgs) Handles txtMinArea.Leave
        If InputTextDecideClass.FloatNumberMatch(Me.txtMinArea.Text, 999, False, True) = False Then
            Me.txtMinArea.Text = 0.08
            Return
        End If
        If CDbl(txtMinArea.Text) > CDbl(Me.txtMaxArea.Text) Then
            MsgBox("不可大于最大面积，请重新输入", vbInformation, "错误信息")

            Me.txtMinArea.Text = Nothing
            Me.txtMinArea.Focus()
        End If
    End Sub

    Private Sub txtMinPeri_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinPeri.KeyPress
        ' Keystrokes in the four range boxes are limited to unsigned numbers, while the name and
        ' mark boxes use the 横线隔开 input type.
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.数字无符号)
    End Sub

    Private Sub txtMaxPeri_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxPeri.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.数字无符号)
    End Sub

    Private Sub txtMinArea_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinArea.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.数字无符号)
    End Sub

    Private Sub txtMaxArea_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxArea.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.数字无符号)
    End Sub

    Private Sub TextNameBefore_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextNameBefore.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.横线隔开)
    End Sub

    Private Sub txtQZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBSF.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.横线隔开)
    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' 3 saves strs in its own transaction and rolls back if the write fails; 4 opens the table
        ' form; every other value is passed on as a display code.
        If CInt(obj) = 3 Then
            Dim t As Transaction = New Transaction(m_doc, "保存数据")

            Try
                t.Start()
                DataSaveClass.SetPropertyValue("柱转化设置", strs)
                t.Commit()
            Catch ex As Exception
                t.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        ElseIf CInt(obj) = 4 Then
            OpenTable()
        Else
            PublicMethod.LayerVisibleAndTagCreate(CInt(obj), cbShow.Checked, False, {PoleForm.ClassName}.ToList, ComPoleChangeClass.succeedElemList)
        End If
    End Sub

    Public Sub OpenTable()
        ' Clears the flag first, so a later FormReLoad goes back to raising 2.
        IsOpenTable = False

        Dim t As Transaction = New Transaction(m_doc, "visible")
        Try
            t.Start()
            ' Errors while showing the selected DWG are ignored, and the transaction is still
            ' committed.
            RevitDwgClass.SetSelectedDwgVisible(True)
        Catch ex As Exception

        Finally
            t.Commit()
        End Try

        LogTextClass.WriteLogText("柱表转化")
        RevitDwgClass.InitData(commandData)
        Dim tableForm As TableChangeForm = New TableChangeForm()
        ' Empties the shared layer collections that this form's lists were built from; SetCache
        ' restores them from the cache when this form returns.
        RevitDwgClass.ZFCol.Clear()
        RevitDwgClass.ZLCol.Clear()
        RevitDwgClass.AllLayerCol.Clear()
        ' The handler is detached while the items are rebuilt, so clearing and adding items does
        ' not fire it; reattaching before SelectedIndex = 0 makes it run once for the column
        ' table.
        RemoveHandler tableForm.ComboBoxLX.SelectedIndexChanged, AddressOf tableForm.ComboBoxLX_SelectedIndexChanged
        tableForm.ComboBoxLX.Items.Clear()
        tableForm.ComboBoxLX.Items.Add("柱表")
        tableForm.ComboBoxLX.Items.Add("门窗洞表")
        tableForm.ComboBoxLX.Items.Add("梁表")

        AddHandler tableForm.ComboBoxLX.SelectedIndexChanged, AddressOf tableForm.ComboBoxLX_SelectedIndexChanged
        tableForm.ComboBoxLX.SelectedIndex = 0
        tableForm.btnCopy.Visible = False
        tableForm.Text = "柱表转化"
        ' Gives the table form a reference back to this form.
        tableForm.PoleForm = Me

        Dim p7 As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        ' Registers the table form as the handler's current form; SetCache switches it back to
        ' this form.
        m_Handler.m_FormType = FormType.柱表
        m_Handler.m_Form = tableForm
        tableForm.Show(Control.FromHandle(p7))
    End Sub

    Private Sub BtnPoleTable_Click(sender As Object, e As EventArgs) Handles btnTable.Click
        SetActiveWindow(Process.GetCurrentProcess.MainWindowHandle)
        SetOk()
        ' Hides the form and caches the layer collections under ClassName before raising 4, which
        ' reaches OpenTable through ChangeModel.
        SetOk()
        Me.Visible = False
        Cache.SaveCacheData(ClassName, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        m_RevitHandler.mIObj = Me
        ' Set before raising 4, so a FormReLoad during the table session also raises 4.
        IsOpenTable = True
        m_RevitHandler.EventRaise(4)
    End Sub
    ''' <summary>
    ''' Reverses BtnPoleTable_Click: it restores the cached collections, re-runs Init and
    ''' FormReLoad, shows the form, applies display code 2, and makes this form the handler's
    ''' current form again.
    ''' </summary>
    Public Sub SetCache()
        LogTextClass.WriteLogText("柱转化")
        RevitDwgClass.InitData(commandData)
        Cache.SetCacheData(ClassName)
        ' Init must follow SetCacheData so that the form holds the restored collections and not
        ' the ones OpenTable cleared.
        Me.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.AllLayerCol)
        FormReLoad()
        Me.Visible = True
        PublicMethod.LayerVisibleAndTagCreate(2, cbShow.Checked, False, {PoleForm.ClassName}.ToList, ComPoleChangeClass.succeedElemList)
        m_Handler.m_FormType = FormType.空
        m_Handler.m_Form = Me

    End Sub
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        If IsOpenTable Then
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(4)
        Else
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(2)
        End If
    End Sub

    Private Sub cbLevelButton_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLevelButton.SelectedIndexChanged
        ' The bottom index may not pass the top index; an invalid pick is reverted to the last
        ' valid index, and a valid one is remembered.
        If cbLevelButton.SelectedIndex > cbLevelTop.SelectedIndex Then
            cbLevelButton.SelectedIndex = cbLevelButtonIndex
        Else
            cbLevelButtonIndex = cbLevelButton.SelectedIndex
        End If
    End Sub

    Private Sub txtBSF_LostFocus(sender As Object, e As EventArgs) Handles txtBSF.LostFocus
        ' Splits on ",", "，", "、", "/" and "\", drops blank pieces, and rejoins with ",", so
        ' "KZ，LZ、/GZ" becomes "KZ,LZ,GZ"; pieces keep their inner spaces.
        Dim lists = txtBSF.Text.Split(",", "，", "、", "/", "\")
        Dim AllShow As New List(Of String)
        For i = 0 To lists.Length - 1
            If lists(i).Trim(" ") = "" Then
                Continue For
            End If
            AllShow.Add(lists(i))
        Next
        ' If nothing usable is left, the full default mark list is restored, so the field is never
        ' left empty.
        If AllShow.Count > 0 Then
            txtBSF.Text = AllShow(0)
            For i = 1 To AllShow.Count - 1
                txtBSF.Text = txtBSF.Text & "," & AllShow(i)
            Next
        Else
            txtBSF.Text = "KZ,LZ,AZ,YAZ,YBZ,YDZ,YYZ,YJZ,GBZ,GDZ,GAZ,GJZ,GYZ,JZ,DZ,QZ,GZ"
        End If
    End Sub
    Private Sub cbLevelTop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLevelTop.SelectedIndexChanged
        ' Mirrors the bottom combo's rule from the other side: a top index below the bottom index
        ' is reverted.
        If cbLevelButton.SelectedIndex > cbLevelTop.SelectedIndex Then
            cbLevelTop.SelectedIndex = cbLevelTopIndex
        Else
            cbLevelTopIndex = cbLevelTop.SelectedIndex
        End If
    End Sub
    Private Function IsErrLevel() As Boolean
        ' The combo handlers already keep bottom at or below top, so equal indices are the only
        ' invalid case left to catch here.
        If cbLevelTop.SelectedIndex = cbLevelButton.SelectedIndex Then
            MsgBox("顶标高与底标高相同，请设置顶底标高！", vbInformation, "提示")
            Return True
        End If
        Return False
    End Function

    Private Sub tbName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbName.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.横线隔开)
    End Sub

    Private Sub tbName_LostFocus(sender As Object, e As EventArgs) Handles tbName.LostFocus
        ' An empty name falls back to KZ1, the same value InitializeData uses when nothing is
        ' saved.
        If String.IsNullOrEmpty(tbName.Text) Then
            tbName.Text = "KZ1"
        End If

    End Sub
End Class
