' Drives a Revit form that converts imported CAD pipe layers into pipes, working either on boxes
' the user picks or, without picks, through AnalyseZD. Layer-name collections handed to Init fill
' the two list boxes, and no conversion starts until the pipe-line list has items. Document work
' is sent through m_RevitHandler.EventRaise with codes 1, 2 and 3, which match the branches of
' ChangeModel, while the analysis itself is done by a PipePreviewFrm. The diameter, maximum
' length, subsection and red settings are read from and written back to document data storage as
' one comma-separated string.
Imports System.ComponentModel
Imports CadLib
Imports RevitLibIxreVik.DataSaveInDataStorage
Imports RevitLibIxreVik.PublicMethod
Imports FuncIxreVik.PubModule
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports AnalogButton
Imports RevitGeometryLib
Imports Autodesk.Revit.DB
Imports FuncIxreVik.CADConvertClass
Imports RebarChange.InputTextDecideClass

Public Class PipeChangeFrm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Layer-name collections come from Init and are only read here to fill the lists and to hand
    ''' on to PipePreviewFrm; the delete buttons work on FuncIxreVik.RevitDwgClass's collections
    ''' instead.
    ''' </summary>
    Private ZFCol As Microsoft.VisualBasic.Collection
    Private ZLCol As Microsoft.VisualBasic.Collection
    Private AllLayerCol As Microsoft.VisualBasic.Collection
    Private CADGroupCol As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Holds one box after PickBoxChange, or a whole series after ContinuousPickBox; both clear it
    ''' before filling it.
    ''' </summary>
    Private PickedBoxs As New List(Of Autodesk.Revit.UI.Selection.PickedBox)
    Public DataSaveClass As DataSaveInDataStorage
    Public PipeRuleSettingClass As PipeRuleSetting

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "水平管"
        End Get
    End Property
    Public Sub Init(ZFCol As Microsoft.VisualBasic.Collection, ZLCol As Microsoft.VisualBasic.Collection,
             AllLayerCol As Microsoft.VisualBasic.Collection, CADGroupCol As Microsoft.VisualBasic.Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
        Me.CADGroupCol = CADGroupCol
    End Sub

    ''' <summary>
    ''' cbRed is set before InitializeData, so a stored setting overrides this default.
    ''' </summary>
    Private Sub PipeChangeFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.cbRed.Checked = True
        CreatDatabase()
        FormReLoad()
        InitializeData()
        m_Handler.SetingClick(Me, SplitZong)
    End Sub
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub Load_listzf()
        ListZF.Items.Clear()
        If ZFCol IsNot Nothing Then
            For Each Gname As String In ZFCol
                ListZF.Items.Add(Gname)
            Next
        End If
    End Sub
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If ZLCol IsNot Nothing Then
            For Each Gname As String In ZLCol
                ListZL.Items.Add(Gname)
            Next
        End If
    End Sub


    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Boxes whose corners are less than 1 apart are treated as stray clicks and ignored; this
        ' also keeps near-zero-length input away from Line.CreateBound in ComRecognition.
        If CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Exit Sub
        PickedBoxs.Clear()
        PickedBoxs.Add(pickBox)
        Change(True)
    End Sub

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Change(False)
    End Function

    Private Sub Change(bn As Boolean)
        ' Both guards return before the form is hidden, so a refused run leaves the form as it
        ' was.
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Exit Sub
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The form stays hidden after a successful run, with the preview form shown in its place;
        ' it only reappears here when recognition throws.
        Me.Visible = False
        Try
            ComRecognition(bn)
        Catch ex As Exception
            Me.Visible = True
            Reminder(ex.Message.ToString & ex.StackTrace)
        End Try

        ' Text is copied into the settings and saved even when recognition failed, so the stored
        ' values always follow the text boxes.
        CacheUIData()

        ' Writing to data storage changes the document, so it needs its own open transaction; a
        ' failure rolls back only the save.
        Dim tr As New Transaction(m_doc, "保存数据")
        Try
            tr.Start()
            CacheUIDataInDataStorage()
            tr.Commit()
        Catch ex As Exception
            tr.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        Me.Focus()
    End Sub

    Private Sub ComRecognition(bn As Boolean)
        Dim frm As New PipePreviewFrm
        frm.Init(ZFCol, ZLCol, AllLayerCol, Me)
        If bn Then
            For Each pickBox In PickedBoxs
                ' The diagonal from Min to Max is turned into a line so that GetGraphyByGJElem can
                ' give the box's bounding rectangle to the preview form.
                Dim boundLine = Line.CreateBound(pickBox.Min, pickBox.Max)
                frm.PickedBox = pickBox
                Dim mbr As MBRDoubleVar = GetGraphyByGJElem(boundLine).DblMbr

                frm.AnalysePickBox(mbr)
            Next
        Else
            frm.AnalyseZD()
        End If

        ' ChangePipe runs once, after every box has been analysed, not once per box.
        frm.ChangePipe()
        Dim winHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle ''获得主窗口句柄
        ' The preview is owned by the host application's main window, so it stays above it without
        ' being modal.
        frm.Show(Control.FromHandle(winHandle))
        AnalogButton.AnalogButton.SetOk()
    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' Code 1 starts repeated box picking, code 2 refreshes layer visibility using cbShow, and
        ' code 3 saves the settings; the callers in this form pass exactly these three codes.
        If CInt(obj) = 1 Then
            Me.ContinuousPickBox()
        ElseIf CInt(obj) = 2 Then
            LayerVisibleAndTagCreate(2, cbShow.Checked, False, Nothing, Nothing)
        ElseIf CInt(obj) = 3 Then
            Dim tr As New Transaction(m_doc, "保存数据")
            Try
                tr.Start()
                ' Code 3 does not read the text boxes itself; FormClosing calls CacheUIData before
                ' raising it.
                CacheUIDataInDataStorage()
                tr.Commit()
            Catch ex As Exception
                tr.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
        End If
    End Sub

    Private Sub ContinuousPickBox()
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Exit Sub
        If ListZL.Items.Count = 0 Then
            MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        PickedBoxs.Clear()
        ' The loop never ends on its own: the only way out is an exception from the pick call, so
        ' ending the picking session has to show up as an exception.
        Do Until 1 = 0
            Try
                Dim pickBox As Autodesk.Revit.UI.Selection.PickedBox =
                    FuncIxreVik.RevitDwgClass.PickBox("")

                If pickBox IsNot Nothing Then
                    ' Too-small boxes are skipped as in PickBoxChange, but picking goes on instead
                    ' of stopping.
                    If CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
                        Continue Do
                    Else
                        PickedBoxs.Add(pickBox)
                    End If

                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        ' Leaving the pick session without any usable box does nothing at all, so no conversion
        ' and no save take place.
        If PickedBoxs.Count = 0 Then Exit Sub
        Change(True)
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        m_Handler.EventRaise(EnumButtonType.管线管件转化)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs)
        m_Handler.EventRaise(EnumButtonType.关闭)
    End Sub

    Private Sub PipeChangeFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        AnalogButton.AnalogButton.SetOk()
        ' Closing is refused while a handler event is still running, so the save and close events
        ' are never queued over it.
        If m_Handler.IsEventRun() Then
            e.Cancel = True
            Exit Sub
        End If
        CacheUIData()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
        m_Handler.EventRaise(EnumButtonType.关闭)
    End Sub

    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.提取水平管标注图层)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex >= 0 Then
            m_Handler.deleteListBox(ListZF, FuncIxreVik.RevitDwgClass.ZFCol, EnumButtonType.删除水平管标注图层)
        End If
    End Sub

    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, FuncIxreVik.RevitDwgClass.ZFCol, EnumButtonType.清空水平管标注图层)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.提取水平管线图层)
    End Sub

    Private Sub BtnDelZL_Click(sender As Object, e As EventArgs) Handles BtnDelZL.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex >= 0 Then
            m_Handler.deleteListBox(ListZL, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.删除水平管标注图层)
        End If
    End Sub

    Private Sub BtnDelZLAll_Click(sender As Object, e As EventArgs) Handles BtnDelZLAll.Click
        m_Handler.deleteListBox(ListZL, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.清空水平管标注图层)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_Handler.SetingClick(Me, SplitZong)
    End Sub


    Private Sub txtMaxLen_Leave(sender As Object, e As EventArgs) Handles txtMaxLen.Leave
        ' Each validator puts back a fallback and refocuses the box when the text fails
        ' NumberMatch; the fallbacks 100, 1000 and 4000 match the PipeRuleSetting defaults.
        If NumberMatch(txtMaxLen.Text, 4, False, False) = False Then
            txtMaxLen.Text = 1000
            txtMaxLen.Focus()
        End If
    End Sub

    Private Sub txtMaxFDLen_Leave(sender As Object, e As EventArgs) Handles txtSubsection.Leave
        If NumberMatch(txtSubsection.Text, 5, False, False) = False Then
            txtSubsection.Text = 4000
            txtSubsection.Focus()
        End If
    End Sub

    Private Sub txtJJ_Leave(sender As Object, e As EventArgs) Handles txtInterval.Leave
        ' The interval is checked here but is not part of PipeRuleSetting, so it is never stored.
        If NumberMatch(txtInterval.Text, 3, False, False) = False Then
            txtInterval.Text = 100
            txtInterval.Focus()
        End If
    End Sub

    Private Sub txtDiameter_Leave(sender As Object, e As EventArgs) Handles txtDiameter.Leave
        If NumberMatch(txtDiameter.Text, 4, False, False) = False Then
            txtDiameter.Text = 100
            txtDiameter.Focus()
        End If
    End Sub

    Private Sub txtInterval_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtInterval.KeyPress, txtMaxLen.KeyPress, txtSubsection.KeyPress, txtDiameter.KeyPress
        ' Keystrokes in all four numeric boxes are limited by the same two-decimal input rule.
        InputTextlimited(e, InputType.两位小数)
    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        ' Draws a gray frame inset by 2 pixels on each side of the panel.
        e.Graphics.DrawRectangle(Pens.Gray, New Rectangle(2, 2,
    Panel2.Width - 4, Panel2.Height - 4))
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    Private Sub CacheUIDataInDataStorage()
        ' With the defaults this gives "100,1000,4000,True"; InitializeData reads the four parts
        ' back by position, so their order must not change.
        Dim content As String = PipeRuleSettingClass.diameter & "," &
            PipeRuleSettingClass.maxLength & "," &
            PipeRuleSettingClass.subsection & "," &
            PipeRuleSettingClass.isRed
        DataSaveClass.SetPropertyValue("水平管转化设置", content)
    End Sub

    Private Sub CacheUIData()
        ' Text is converted implicitly into Double fields, so text that cannot be converted throws
        ' here; the Leave validators and key filter are what keep it numeric.
        PipeRuleSettingClass.diameter = txtDiameter.Text
        PipeRuleSettingClass.maxLength = txtMaxLen.Text
        PipeRuleSettingClass.subsection = txtSubsection.Text
        PipeRuleSettingClass.isRed = cbRed.Checked
    End Sub


    Public Sub CreatDatabase()
        Dim tr As New Transaction(m_doc, "生成数据集")
        Try
            tr.Start()
            ' DataSaveClass stays Nothing if this fails, and InitializeData then falls back to the
            ' defaults.
            DataSaveClass = New DataSaveInDataStorage(m_doc)
            tr.Commit()

        Catch ex As Exception
            tr.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    Private Sub InitializeData()
        Dim cacheStr As String = If(DataSaveClass Is Nothing, "", DataSaveClass.GetProperValue("水平管转化设置"))
        ' With no stored string a default settings object is made and the text boxes keep the
        ' values they already have.
        If cacheStr = "" Then
            PipeRuleSettingClass = New PipeRuleSetting
        Else
            Dim result = cacheStr.Split(",").ToList
            ' GetRange needs at least four parts; a stored string with fewer parts makes it throw.
            Dim otherParameters = result.GetRange(4, result.Count - 4)
            ' Parts map to fields by position and are converted implicitly, so
            ' "100,1000,4000,True" gives diameter 100, maxLength 1000, subsection 4000 and isRed
            ' True.
            PipeRuleSettingClass = New PipeRuleSetting With {
                .diameter = result(0),
                .maxLength = result(1),
                .subsection = result(2),
                .isRed = result(3)
           }

            If PipeRuleSettingClass.isRed Then
                cbRed.Checked = True
            Else
                cbRed.Checked = False
            End If
            txtDiameter.Text = PipeRuleSettingClass.diameter.ToString
            txtMaxLen.Text = PipeRuleSettingClass.maxLength.ToString
            txtSubsection.Text = PipeRuleSettingClass.subsection.ToString
        End If
    End Sub
    ''' <summary>
    ''' Settings saved per document; these defaults are used whenever nothing has been stored yet.
    ''' </summary>
    Public Class PipeRuleSetting
        Public diameter As Double = 100.0
        Public maxLength As Double = 1000.0
        Public subsection As Double = 4000.0
        Public isRed As Boolean = True
    End Class
End Class
