' Collects the CAD layer names for vertical-pipe labels (ZF) and pipes (ZL), lets the user
' box-select drawing regions once or repeatedly, and passes them to a VerticalPipePreviewFrm that
' analyses and converts the pipes. Work inside Revit is requested through
' m_RevitHandler.EventRaise with codes 1, 2 or 3, and each request returns to this form's
' ChangeModel. Settings move from the controls into VerticalPipeSetting in CacheUIData.
' CacheUIDataInDataStorage then writes them as one comma-separated string under a fixed key, which
' InitializeData reads back. CreatDatabase must run before InitializeData, because InitializeData
' reads DataSaveClass.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RebarChange
Imports RevitLibIxreVik

Public Class VerticaPipeChangeFrm
    Implements BaseFormInterFace, IModelChangeUpdata

    '立管图层集合
    Private mZFCol, mZLCol As Collection
    '图纸所有图层
    Private mAllLayerCol As Collection
    '编组集合
    Private mCADGroupCol As Collection
    ''' <summary>
    ''' Regions used by the next Change(True). PickBoxChange replaces the list with a single box,
    ''' while ContinuousPickBox clears it and then fills it.
    ''' </summary>
    Private PickedBoxs As New List(Of PickedBox)

    ''' <summary>
    ''' 数据缓存类
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' 管线设置
    ''' </summary>
    Public VerticalPipeSettingClass As VerticalPipeSetting
    ''' <summary>
    ''' Settings kept in DataStorage, serialised in field order IsUnabled, IsUnnumbered, Diameter,
    ''' Size. The defaults apply when no stored string exists.
    ''' </summary>
    Public Class VerticalPipeSetting
        ''' <summary>
        ''' 是否识别未标注的立管
        ''' </summary>
        Public IsUnabled As Boolean = True
        ''' <summary>
        ''' 是否合并未编号立管
        ''' </summary>
        Public IsUnnumbered As Boolean = False
        ''' <summary>
        ''' 直径
        ''' </summary>
        Public Diameter As Double = 100
        ''' <summary>
        ''' 最大匹配长度
        ''' </summary>
        Public Size As Double = 300
    End Class

    ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "立管"
        End Get
    End Property

    ''' <summary>
    ''' Only stores the references. The lists are not filled until FormReLoad.
    ''' </summary>
    Public Sub Init(zFCol As Collection, zLCol As Collection, allLayerCol As Collection, cADGroupCol As Collection)
        mZFCol = zFCol
        mZLCol = zLCol
        mAllLayerCol = allLayerCol
        mCADGroupCol = cADGroupCol
    End Sub

    ''' <summary>
    ''' 重新加载窗体内容
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        ' Refills both lists from the stored collections, then raises code 2 with this form as
        ' target so ChangeModel reapplies the layer display.
        Load_listzf()
        Load_listzl()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        If mZFCol Is Nothing = False Then
            For Each zfstr As String In mZFCol
                ListZF.Items.Add(zfstr)
            Next
        End If
    End Sub
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        If mZLCol Is Nothing = False Then
            For Each zfstr As String In mZLCol
                ListZL.Items.Add(zfstr)
            Next
        End If
    End Sub
    ''' <summary>
    '''修改外部事件后 外部事件修改后调用此方法 执行完毕
    ''' </summary>
    ''' <param name="obj">修改事件类型</param>
    ''' <remarks></remarks>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' Codes 1, 2 and 3 come from BtnSelect, FormReLoad or cbShow, and FormClosing
        ' respectively. Any other value does nothing.
        If CInt(obj) = 1 Then
            '连续框选事件
            ContinuousPickBox()
        ElseIf CInt(obj) = 2 Then
            LayerVisibleAndTagCreate(2, cbShow.Checked, False, Nothing, Nothing)
        ElseIf CInt(obj) = 3 Then
            ' Code 3 is raised from FormClosing right after CacheUIData, so the saved string holds
            ' the last control values.
            Dim myTransaction As New Transaction(m_doc, "保存数据")
            Try
                myTransaction.Start()
                CacheUIDataInDataStorage()
                myTransaction.Commit()
            Catch ex As Exception
                myTransaction.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' 连续框选提取
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ContinuousPickBox()
        ' Boxes are picked repeatedly. The only way out of this loop is an exception from PickBox,
        ' and whatever was collected until then is converted.
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Return
        If ListZL.Items.Count = 0 Then MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示") : Return
        PickedBoxs.Clear()
        Do
            Try
                Dim pb As PickedBox = RevitDwgClass.PickBox("")
                If pb Is Nothing = False Then
                    ' Boxes whose corners are less than 1 apart, such as a click with no drag, are
                    ' skipped and picking continues.
                    If CalcDistance(pb.Max, pb.Min) < 1 Then Continue Do
                    PickedBoxs.Add(pb)
                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        If PickedBoxs.Count = 0 Then Return
        Change(True)
    End Sub
    ''' <summary>
    ''' 选择一个点的时候执行
    ''' </summary>
    ''' <param name="pickPoint">选择的点</param>
    ''' <remarks></remarks>
    Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub
    ''' <summary>
    ''' 框选矩形范围的时候执行
    ''' </summary>
    ''' <param name="pickBox">选择的矩形图纸</param>
    ''' <remarks></remarks>
    Public Sub PickBoxChange(ByVal pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Same guard against degenerate boxes as in continuous picking. A single pick discards any
        ' earlier regions.
        If CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Return
        PickedBoxs.Clear()
        PickedBoxs.Add(pickBox)
        Change(True)
    End Sub

    ''' <summary>
    ''' 一键翻译过程中如果需要执行转化需要调用该方法
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Change(False) analyses through AnalyseZD instead of the picked boxes.
        Change(False)
        Focus()
        Return True
    End Function

    ''' <summary>
    ''' 转化、
    ''' </summary>
    ''' <param name="bn">是否根据pickpoint值转化</param>
    ''' <remarks></remarks>
    Private Sub Change(ByVal bn As Boolean)
        If m_Handler.IsViewChange(m_doc.ActiveView) = False Then Return
        If ListZL.Items.Count = 0 Then MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示") : Return
        ' The form is hidden while recognition runs. In this method it is made visible again only
        ' when recognition throws.
        Me.Visible = False
        Try
            ComRecognition(bn)
        Catch ex As Exception
            Me.Visible = True
            Reminder(ex.Message.ToString & ex.StackTrace)
        End Try
        ' Settings are cached and saved whether recognition succeeded or failed.
        CacheUIData()
        Dim myTransaction As New Transaction(m_doc, "保存数据")
        Try
            myTransaction.Start()
            CacheUIDataInDataStorage()
            myTransaction.Commit()
        Catch ex As Exception
            myTransaction.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
        Focus()
    End Sub
    ''' <summary>
    ''' 用户选择一个区域进行翻译
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ComRecognition(ByVal bn As Boolean)
        ' A new preview form is created on each run. It receives the layer collections, this form,
        ' and the unlabeled/unnumbered checkbox states.
        Dim vp As New VerticalPipePreviewFrm
        vp.Init(mZFCol, mZLCol, mAllLayerCol, Me, cbUnlabeled.Checked, cbUnnumbered.Checked)
        '解析
        If bn = True Then
            For Each pb As PickedBox In PickedBoxs
                ' The box's Min-to-Max diagonal is turned into a Line for GetGraphyByGJElem.
                ' PickedBox is set before each AnalysePickBox, so every analysis is tied to its
                ' own box.
                Dim l As Line = Line.CreateBound(pb.Min, pb.Max)
                vp.PickedBox = pb
                vp.AnalysePickBox(CADConvertClass.GetGraphyByGJElem(l).DblMbr)
            Next
        Else
            vp.AnalyseZD()
        End If
        ' Conversion runs once, after all boxes have been analysed. The preview form is then shown
        ' modelessly with a window handler as owner.
        vp.ChangePipe()
        vp.Show(New PeltaTia.WindowsHandler)
        AnalogButton.AnalogButton.SetOk()
    End Sub


    ''' <summary>
    ''' cbUnlabeled is checked first so that a missing stored setting leaves the default on. The
    ''' data store is created before InitializeData reads it.
    ''' </summary>
    Private Sub VerticaPipeChangeFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cbUnlabeled.Checked = True
        CreatDatabase()
        FormReLoad()
        InitializeData()
        m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        m_Handler.EventRaise(EnumButtonType.提取标注)
    End Sub

    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        m_Handler.EventRaise(EnumButtonType.提取管线)
    End Sub

    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        ' Deleting a single entry needs a selection, whereas the clear-all buttons below act
        ' without one.
        If ListZF.SelectedIndex < 0 Then Return
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.删除)
    End Sub

    Private Sub BtnDelZL_Click(sender As Object, e As EventArgs) Handles BtnDelZL.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then Return
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.删除)
    End Sub

    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.清空)
    End Sub

    Private Sub BtnDelZLAll_Click(sender As Object, e As EventArgs) Handles BtnDelZLAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.清空)
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.EventRaise(EnumButtonType.转化)
    End Sub

    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        AnalogButton.AnalogButton.SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub PipeChangeFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        AnalogButton.AnalogButton.SetOk()
        ' Closing is cancelled while a handler event is still running. Otherwise the controls are
        ' cached, the save (code 3) is raised, and then the return event.
        If m_Handler.IsEventRun = True Then e.Cancel = True : Return
        CacheUIData()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
        m_Handler.EventRaise(EnumButtonType.返回)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        AnalogButton.AnalogButton.SetOk()
        m_Handler.SetingClick(Me, SplitZong)
    End Sub

    Private Sub txtMaxLen_Leave(sender As Object, e As EventArgs) Handles txtSize.Leave
        ' An entry that fails NumberMatch is reset to the default size 300 and focus goes back to
        ' the box.
        If InputTextDecideClass.NumberMatch(txtSize.Text, 4, False, False) = False Then txtSize.Text = 300 : txtSize.Focus()
    End Sub

    Private Sub txtGJ_Leave(sender As Object, e As EventArgs) Handles txtDiameter.Leave
        ' An invalid diameter is reset to the default 100 and focus is returned, so CacheUIData
        ' later reads numeric text.
        If InputTextDecideClass.NumberMatch(txtDiameter.Text, 4, False, False) = False Then txtDiameter.Text = 100 : txtDiameter.Focus()
    End Sub

    Private Sub txtSize_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSize.KeyPress, txtDiameter.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Number)
    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        ' Draws a gray border inset 2 pixels from each edge of the panel.
        e.Graphics.DrawRectangle(Pens.Gray, New Rectangle(2, 2, Panel2.Width - 4, Panel2.Height - 4))
    End Sub

    Private Sub Panel2_MouseClick(sender As Object, e As MouseEventArgs) Handles Panel2.MouseClick
        BtnChange.Select()
    End Sub

    Private Sub TabControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseClick
        BtnChange.Select()
    End Sub
    ''' <summary>
    ''' 当外部发生数据变化的时候进行数据更新
    ''' </summary>
    ''' <param name="send"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DocumentChanged(ByVal send As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        ' Runs only while an imported CAD element is tracked. If its path is empty or the file no
        ' longer exists, the import is dropped and both layer lists are cleared.
        If RevitDwgClass.ImportElem Is Nothing = True Then Return
        Try
            Dim path As String = RevitDwgClass.GetImportCadPath(m_doc, RevitDwgClass.ImportElem)
            If path Is Nothing = True OrElse path = "" Then
                RevitDwgClass.ImportElem = Nothing
                m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.选择关联文件)
            End If
            If IO.File.Exists(path) = False Then
                RevitDwgClass.ImportElem = Nothing
                m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.选择关联文件)
            End If
        Catch ex As Exception
            ' Any failure while resolving the path is treated like a missing file.
            RevitDwgClass.ImportElem = Nothing
            m_Handler.deleteAllListBox(ListZL, RevitDwgClass.ZLCol, ListZF, RevitDwgClass.ZFCol, EnumButtonType.选择关联文件)
        End Try
    End Sub


    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        ' Toggling the show option raises code 2 again, so the layer display follows the checkbox.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub
    ''' <summary>
    ''' 将当前UI数据缓存至DataStorage
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CacheUIDataInDataStorage()
        ' Produces text such as "True,False,100,300", because VB renders Booleans as True/False
        ' when concatenating.
        Dim data As String = VerticalPipeSettingClass.IsUnabled & "," & VerticalPipeSettingClass.IsUnnumbered &
            "," & VerticalPipeSettingClass.Diameter & "," & VerticalPipeSettingClass.Size
        Me.DataSaveClass.SetPropertyValue("立管转化设置", data)
    End Sub
    ''' <summary>
    ''' 将当前UI数据转移至缓存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CacheUIData()
        VerticalPipeSettingClass.IsUnabled = cbUnlabeled.Checked
        VerticalPipeSettingClass.IsUnnumbered = cbUnnumbered.Checked
        ' Text is converted implicitly to Double. The Leave handlers above reset non-numeric
        ' entries before this runs.
        VerticalPipeSettingClass.Diameter = txtDiameter.Text
        VerticalPipeSettingClass.Size = txtSize.Text
    End Sub
    ''' <summary>
    ''' 创建当前窗体的缓存数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreatDatabase()
        Dim myTransaction As New Transaction(m_doc, "生成数据集")
        Try
            myTransaction.Start()
            DataSaveClass = New DataSaveInDataStorage(m_doc)
            myTransaction.Commit()
        Catch ex As Exception
            myTransaction.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 初始化数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeData()
        ' An empty string means nothing is stored yet, so defaults are used and the controls keep
        ' their designer/Load values.
        Dim data As String = DataSaveClass.GetProperValue("立管转化设置")
        If data = "" Then
            Me.VerticalPipeSettingClass = New VerticalPipeSetting
        Else
            ' Splitting "True,False,100,300" gives the four fields in the same order they were
            ' written, converted implicitly to Boolean and Double.
            Dim datalst As List(Of String) = data.Split(",").ToList
            VerticalPipeSettingClass = New VerticalPipeSetting With {
                .IsUnabled = datalst(0), .IsUnnumbered = datalst(1),
                .Diameter = datalst(2), .Size = datalst(3)
            }
            If VerticalPipeSettingClass.IsUnabled = True Then cbUnlabeled.Checked = True Else cbUnlabeled.Checked = False
            ' The unnumbered box is checked only when the unlabeled box is checked too, which
            ' keeps the same rule as cbUnlabeled_CheckedChanged.
            If cbUnlabeled.Checked = True AndAlso VerticalPipeSettingClass.IsUnnumbered = True Then cbUnnumbered.Checked = True Else cbUnnumbered.Checked = False
            txtDiameter.Text = VerticalPipeSettingClass.Diameter
            txtSize.Text = VerticalPipeSettingClass.Size
        End If
    End Sub

    Private Sub cbUnlabeled_CheckedChanged(sender As Object, e As EventArgs) Handles cbUnlabeled.CheckedChanged
        ' Merging unnumbered pipes depends on recognising unlabeled ones. Unchecking unlabeled
        ' therefore clears and disables the unnumbered option.
        If cbUnlabeled.Checked = True Then
            cbUnnumbered.Enabled = True

        Else
            cbUnnumbered.Checked = False
            cbUnnumbered.Enabled = False
        End If
    End Sub
End Class
