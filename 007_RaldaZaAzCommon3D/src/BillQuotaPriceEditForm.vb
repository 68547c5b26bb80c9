' Lets the user choose a material price package and a machinery price, returned as text through
' two read-only properties. On load, and when the year, month or city changes, GetInfoPrice starts
' a background task. That task marshals to the UI thread and fills the material list from the
' single project's and the document's stored prices. Only the load call also resets the machinery
' box. Each new lookup cancels the previous one through the shared keyTaskRecorder pair, and
' editing the material text selects the machinery entry for the matching year and quarter.
Imports System.Text.RegularExpressions

Public Class BillQuotaPriceEditForm

    Private ReadOnly JjCmdPath As String
    Private ReadOnly ProjectDocument As AzData.ProjectDocument
    Private ReadOnly ActiveSingleProject As AzData.SingleProject

    ''' <summary>
    ''' Holds the cancellation source and task of the latest lookup so the next one can cancel it;
    ''' as a default KeyValuePair its Value starts as Nothing, hence the null checks.
    ''' </summary>
    Private keyTaskRecorder As KeyValuePair(Of Threading.CancellationTokenSource, Threading.Tasks.Task)
    Public Sub New(cmdPath As String, projectDocument As AzData.ProjectDocument, activeSingleProject As AzData.SingleProject)

        ' All three arguments are checked before InitializeComponent runs, so a bad call fails
        ' before any control is built.
        If cmdPath Is Nothing Then Throw New Exception("构造函数参数cmdPath不能为Nothing！")
        If projectDocument Is Nothing Then Throw New Exception("构造函数参数projectDocument不能为Nothing！")
        If activeSingleProject Is Nothing Then Throw New Exception("构造函数参数activeSingleProject不能为nothing！")

        JjCmdPath = cmdPath
        Me.ProjectDocument = projectDocument
        Me.ActiveSingleProject = activeSingleProject

        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' The ShowDialog caller sees OK and can then read singleMaterialPrice and
        ' singleMachineryPrice.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub BillQuotaPriceEditForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Years run from the current year down to 2017 inclusive, newest first, so index 0 below
        ' selects the current year.
        For i As Integer = Convert.ToInt32(Now.Year.ToString) To 2017 Step -1
            dudYear.Items.Add(String.Format("{0}年", i))
        Next
        dudYear.SelectedIndex = 0
        cboMonth.SelectedIndex = 0
        cboCity.SelectedIndex = 0
        cboArea.SelectedIndex = 0
        lbcMaterialPrice.Items.Clear()

        ' 查询材料
        If keyTaskRecorder.Value IsNot Nothing AndAlso keyTaskRecorder.Value.Status = Threading.Tasks.TaskStatus.Running Then keyTaskRecorder.Key.Cancel()
        ' Only this initial lookup passes True, so the machinery box is reset only on load.
        GetInfoPrice(True)

    End Sub
    Private Sub GetInfoPrice(isMachinery As Boolean)
        If keyTaskRecorder.Value IsNot Nothing AndAlso keyTaskRecorder.Value.Status = Threading.Tasks.TaskStatus.Running Then keyTaskRecorder.Key.Cancel()
        Dim cts = New Threading.CancellationTokenSource
        ' The token goes only to the Task constructor, which skips the body if cancelled before it
        ' starts; the body itself never reads it.
        Dim tsk As Threading.Tasks.Task = New Threading.Tasks.Task(
            Sub()
                ' 显示材料价格
                If Me.IsHandleCreated Then
                    ' The task runs off the UI thread, so control updates go through Invoke, which
                    ' needs the window handle that IsHandleCreated checks.
                    Invoke(Sub()
                               lbcMaterialPrice.Items.Clear()
                               ' The values are compared as text, so the single entry is listed
                               ' when both properties hold equal strings. Different strings take
                               ' the next branch.
                               If Not String.IsNullOrEmpty(ActiveSingleProject.MaterialPrice) AndAlso ActiveSingleProject.MaterialPrice = ProjectDocument.MaterialPrice Then
                                   lbcMaterialPrice.Items.Add(ActiveSingleProject.MaterialPrice)
                                   lbcMaterialPrice.Items.Add("===以上为工程自带价格包===")
                               ElseIf Not String.IsNullOrEmpty(ActiveSingleProject.MaterialPrice) AndAlso Not String.IsNullOrEmpty(ProjectDocument.MaterialPrice) Then
                                   lbcMaterialPrice.Items.Add(ProjectDocument.MaterialPrice)
                                   lbcMaterialPrice.Items.Add(ActiveSingleProject.MaterialPrice)
                                   lbcMaterialPrice.Items.Add("===以上为工程自带价格包===")
                               ElseIf String.IsNullOrEmpty(ActiveSingleProject.MaterialPrice) AndAlso Not String.IsNullOrEmpty(ProjectDocument.MaterialPrice) Then
                                   lbcMaterialPrice.Items.Add(ProjectDocument.MaterialPrice)
                                   lbcMaterialPrice.Items.Add("===以上为工程自带价格包===")
                               End If

                               lbcMaterialPrice.SelectedIndex = 0
                               ' Editor text priority is the single project's price, then the
                               ' document's, then the selected list item.
                               If Not String.IsNullOrEmpty(ActiveSingleProject.MaterialPrice) Then
                                   pceMaterialPrice.Text = ActiveSingleProject.MaterialPrice
                               ElseIf Not String.IsNullOrEmpty(ProjectDocument.MaterialPrice) Then
                                   pceMaterialPrice.Text = ProjectDocument.MaterialPrice
                               ElseIf lbcMaterialPrice.Items.Count > 0 Then
                                   pceMaterialPrice.Text = lbcMaterialPrice.SelectedItem.ToString
                               End If
                           End Sub)
                End If

                If isMachinery Then
                    ' 显示机械台班
                    If Me.IsHandleCreated Then
                        Invoke(Sub()
                                   If cboMachineryPrice.Properties.Items.Count <> 0 Then
                                       cboMachineryPrice.Properties.Items.Clear()
                                   End If
                                   ' Machinery text follows the same priority: single project
                                   ' first, then document.
                                   If Not String.IsNullOrEmpty(ActiveSingleProject.MachineryPrice) Then
                                       cboMachineryPrice.Text = ActiveSingleProject.MachineryPrice
                                   ElseIf Not String.IsNullOrEmpty(ProjectDocument.MachineryPrice) Then
                                       cboMachineryPrice.Text = ProjectDocument.MachineryPrice
                                   ElseIf cboMachineryPrice.Properties.Items.Count > 0 Then
                                       cboMachineryPrice.SelectedIndex = 0
                                   End If
                               End Sub)
                    End If
                End If

            End Sub, cts.Token)

        ' The pair is recorded before Start so a later call finds this task once it is running.
        keyTaskRecorder = New KeyValuePair(Of Threading.CancellationTokenSource, Threading.Tasks.Task)(cts, tsk)
        tsk.Start()
    End Sub

    Private Sub lbcMaterialPrice_DoubleClick(sender As Object, e As EventArgs) Handles lbcMaterialPrice.DoubleClick
        ' IsNot compares references; it matches the separator because identical string literals
        ' are interned, making this the same object added in GetInfoPrice.
        If lbcMaterialPrice.SelectedItem IsNot "===以上为工程自带价格包===" Then
            pceMaterialPrice.Text = lbcMaterialPrice.SelectedItem.ToString
            pceMaterialPrice.ClosePopup()
        End If
    End Sub

    Private Sub pceMaterialPrice_Closed(sender As Object, e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles pceMaterialPrice.Closed
        ' Equals here compares text; with no selection it returns False, so EditValue becomes
        ' Nothing.
        If e.CloseMode <> DevExpress.XtraEditors.PopupCloseMode.Cancel AndAlso Not "===以上为工程自带价格包===".Equals(lbcMaterialPrice.SelectedItem) Then
            ' Any close other than Cancel commits the highlighted list item, other than the
            ' separator, even without a double-click.
            pceMaterialPrice.EditValue = lbcMaterialPrice.SelectedItem
        End If
    End Sub

    Private Sub pceMaterialPrice_TextChanged(sender As Object, e As EventArgs) Handles pceMaterialPrice.TextChanged
        If cboMachineryPrice.Properties.Items.Count <> 0 Then
            ' Digits are the four-digit year then the month; for month 5, Substring(4) is 5,
            ' (5+2)/3 = 2.33, Fix gives quarter 2; month 12 gives 14/3, quarter 4. Fewer than five
            ' digits makes the conversion throw.
            Dim singleMaterialPriceDigital As String = Regex.Replace(pceMaterialPrice.Text, "\D", "")
            Dim singleMachineryPriceSeason As Integer = CInt(Fix((CInt(singleMaterialPriceDigital.Substring(4)) + 2) / 3))
            ' The pattern is a regular expression; the first matching item is selected, and with
            ' no match the selection stays.
            For Each singleMachineryPriceItem As String In cboMachineryPrice.Properties.Items
                If Regex.IsMatch(singleMachineryPriceItem, String.Format("{0}年{1}季度", singleMaterialPriceDigital.Substring(0, 4), singleMachineryPriceSeason)) Then
                    cboMachineryPrice.SelectedItem = singleMachineryPriceItem
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Year, month and city changes rerun the lookup with False, refreshing only the material list.
    ''' </summary>
    Private Sub SelectedItemChanged(sender As Object, e As EventArgs) Handles cboCity.SelectedValueChanged, dudYear.SelectedItemChanged, cboMonth.SelectedValueChanged
        GetInfoPrice(False)
    End Sub

    Public ReadOnly Property singleMaterialPrice As String
        Get
            Return pceMaterialPrice.Text
        End Get

    End Property

    ''' <summary>
    ''' May reflect the quarter chosen by pceMaterialPrice_TextChanged rather than the text set on
    ''' load.
    ''' </summary>
    Public ReadOnly Property singleMachineryPrice As String
        Get
            Return cboMachineryPrice.Text
        End Get

    End Property

End Class
