' A user control for editing two electrical calculation tables, pipe diameters and MFT length
' ranges, each in its own grid tab. The tables come from a CalculateParameter (DataSource) or an
' ElectricKindProject (KindProject); the two private lookup properties prefer the data source and
' fall back to the kind project. Setter changes and the data source's Initialized event all lead
' to LoadCalcParam, which shows or hides each tab and rebinds its grid. The add and delete buttons
' act on the selected tab, found by its caption text.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzCommon3D.AzData.CalcParameter

Namespace AzControl
Public Class ElecParameterEdit
#Region "私有字段"
    Private _kindProject As ElectricKindProject
    ''' <summary>
    ''' WithEvents lets dataSource_Initialized handle this object's Initialized event, so the grids
    ''' reload whenever the assigned parameter set reports it was initialized.
    ''' </summary>
    Private WithEvents _dataSource As CalculateParameter
    ''' <summary>
    ''' One dialog instance is reused for every range edit, so its settings are reset before each
    ''' use.
    ''' </summary>
    Private frmSizeEdit As New ValueRangeSetForm
#End Region

    Public Property DataSource As CalculateParameter
        Get
            Return _dataSource
        End Get
        Set(value As CalculateParameter)
            ' Clearing only the data source still lets LoadCalcParam rebind from KindProject if
            ' one is set; with neither, both tabs are removed.
            If value Is Nothing Then
                gcPipeDiameter.DataSource = Nothing
                _dataSource = Nothing
                LoadCalcParam()
            Else
                If Not _dataSource Is Nothing Then
                    ' Assigning an equal object returns early and skips the reload.
                    If value.Equals(_dataSource) Then
                        Return
                    End If
                End If
                _dataSource = value
                LoadCalcParam()
                dataSource_Initialized(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Data source wins over kind project, e.g. with both set the grid shows
    ''' _dataSource.MFTLengthRange.
    ''' </summary>
    Private ReadOnly Property MFTLengthRangeParam As MFTLengthRangeManagerA
        Get
            If Not _dataSource Is Nothing Then
                Return _dataSource.MFTLengthRange
            ElseIf Not _kindProject Is Nothing Then
                Return _kindProject.MFTLengthRange
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private ReadOnly Property pipeDiameter As PipeDiameterModelA
        Get
            If Not _dataSource Is Nothing Then
                Return _dataSource.PipeDiameter
            ElseIf Not _kindProject Is Nothing Then
                Return _kindProject.PipeDiameter
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property KindProject As ElectricKindProject
        Get
            Return _kindProject
        End Get
        Set(value As ElectricKindProject)
            If value Is Nothing Then
                gcPipeDiameter.DataSource = Nothing
                _kindProject = Nothing
                LoadCalcParam()
            Else
                If Not _kindProject Is Nothing Then
                    If value.Equals(_kindProject) Then
                        Return
                    End If
                End If
                _kindProject = value
                LoadCalcParam()
            End If
        End Set
    End Property

#Region "事件"
    '更新数据时，刷新显示的数据
    Private Sub dataSource_Initialized(sender As Object, e As EventArgs) Handles _dataSource.Initialized
        LoadCalcParam()
    End Sub

    Private Sub beBridgeWidthRange_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim rangeEdit As DevExpress.XtraEditors.ButtonEdit = DirectCast(sender, DevExpress.XtraEditors.ButtonEdit)
        frmSizeEdit.IsAllowDecimal = False '不启用小数点
        ' EditValue must be non-null here, since ToString is called on it directly.
        frmSizeEdit.RangeValue = rangeEdit.EditValue.ToString
        If frmSizeEdit.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            rangeEdit.EditValue = frmSizeEdit.RangeValue
        End If
    End Sub

    Private Sub btnAddParam_Click(sender As Object, e As EventArgs) Handles btnAddParam.Click
        If tacElecParam.SelectedTab Is Nothing Then Return
        If tacElecParam.SelectedTab.Text = "配管管径" Then
            If gcPipeDiameter.DataSource Is Nothing Then Return
            Dim tables As PipeDiameterModelA = gcPipeDiameter.DataSource
            ' With no focused row GetRow returns Nothing, so a blank entry is added; otherwise the
            ' new entry copies the focused row's pipe material.
            Dim row As PipeDiameterDataA = gvwPipeDiameter.GetRow(gvwPipeDiameter.FocusedRowHandle)
            If row Is Nothing Then
                Dim msParam As New PipeDiameterDataA
                tables.Add(msParam)
            Else
                ' AddByMaterial's result is used as a grid row handle, moving focus to the new
                ' row.
                gvwPipeDiameter.FocusedRowHandle = tables.AddByMaterial(row.PipeMaterial)
            End If
            gvwPipeDiameter.RefreshData()
        ElseIf tacElecParam.SelectedTab.Text = "金属软管长度类别" Then
            ' The TypeOf test is also false when no source is loaded, so the message shows then
            ' too.
            If TypeOf MFTLengthRangeParam Is MFTLengthRangeManagerA Then
                Try
                    ' The object returned by Add is looked up in the grid to focus the new row;
                    ' any exception from Add or FindRow is reported as the 65.5 limit message.
                    gvwMFTLengthRange.FocusedRowHandle = gvwMFTLengthRange.FindRow(MFTLengthRangeParam.Add)
                    gvwMFTLengthRange.RefreshData()
                Catch ex As Exception
                    MessageBox.Show(Me, "添加数值不能超过65.5，", "添加失败", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            Else
                MessageBox.Show(Me, "当前类型的管径数据无法添加！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    Private Sub btnDeleteParam_Click(sender As Object, e As EventArgs) Handles btnDeleteParam.Click
        If tacElecParam.SelectedTab Is Nothing Then Return
        If tacElecParam.SelectedTab.Text = "配管管径" Then
            ' Rows are deleted through the grid, so the change goes straight to the bound table.
            gvwPipeDiameter.DeleteSelectedRows()
        ElseIf tacElecParam.SelectedTab.Text = "金属软管长度类别" Then
            gvwMFTLengthRange.DeleteSelectedRows()
        End If
    End Sub

#End Region

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub


    Private Sub LoadCalcParam()
        ' Each tab exists only while its table does; TabPages.Add appends, so a re-shown tab goes
        ' after any tab still present.
        If pipeDiameter Is Nothing Then
            If tacElecParam.TabPages.Contains(tapPipeDiameter) Then
                tacElecParam.TabPages.Remove(tapPipeDiameter)
            End If
        Else
            ' The table is sorted in place before binding, so the grid shows entries in the
            ' table's own sort order.
            pipeDiameter.Sort()
            If Not tacElecParam.TabPages.Contains(tapPipeDiameter) Then
                tacElecParam.TabPages.Add(tapPipeDiameter)
            End If
            gcPipeDiameter.DataSource = pipeDiameter
        End If

        If MFTLengthRangeParam Is Nothing Then
            If tacElecParam.TabPages.Contains(tapMFTLengthRange) Then
                tacElecParam.TabPages.Remove(tapMFTLengthRange)
            End If
        Else
            If Not tacElecParam.TabPages.Contains(tapMFTLengthRange) Then
                tacElecParam.TabPages.Add(tapMFTLengthRange)
            End If
            ' The MFT table is bound without sorting, unlike the pipe diameters above.
            gcMFTLengthRange.DataSource = MFTLengthRangeParam

        End If
    End Sub

End Class
End Namespace
