' A Windows Forms dialog that edits the multi-support layout settings held by a
' MEPCurveSupportBLL. On load it fills the direction and four numeric fields from the config.
' Per-field Validating handlers reject bad entries. Either layout button calls SetData, which
' writes the fields back into the config, checks them against the first curve's length, and closes
' the dialog with OK. IsByDistance records which button closed the dialog.
Imports Autodesk.Revit.DB
Public Class MultiLayoutForm

    ''' <summary>
    ''' 外部方法 获得 MEP管线 对象 
    ''' </summary>
    Private ReadOnly _supprotBll As MEPCurveSupportBLL
    Private ReadOnly _multiConfig As MultiSupportConfig


    Public Sub New(ByVal supportBll As MEPCurveSupportBLL)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _supprotBll =supportBll
        ' Cached here for Load to fill the fields and for SetData's range checks.
        _multiConfig = supportBll.MultiConfig
    End Sub

    Private Sub MultiLayoutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only the end-to-start case changes the radio buttons; otherwise they keep their initial
        ' state.
        If Not _multiConfig.IsAlongCurve Then
            rdoStartToEnd.Checked = False
            rdoEndToStart.Checked = True
        End If
        txtStartPosition.Text = _multiConfig.StartPosition
        txtEndPosition.Text = _multiConfig.EndPosition
        txtSplitDistance.Text = _multiConfig.SplitDistance
        txtSupportCount.Text = _multiConfig.SupportCount
    End Sub

    ''' <summary>
    ''' Read by the caller after an OK result: True for the by-distance button, False for the
    ''' by-count button.
    ''' </summary>
    Public IsByDistance As Boolean = True
    Private Sub btnByDistance_Click(sender As Object, e As EventArgs) Handles btnByDistance.Click

        SetData(True)

    End Sub

    Private Sub btnByCount_Click(sender As Object, e As EventArgs) Handles btnByCount.Click
        SetData(False)
    End Sub
    Private Sub SetData(ByVal isByDistance As Boolean)

        ' All four fields are required in both modes, because SetData always writes all four
        ' values.
        If Not String.IsNullOrEmpty(txtSplitDistance.Text) AndAlso
           Not String.IsNullOrEmpty(txtStartPosition.Text) AndAlso
           Not String.IsNullOrEmpty(txtEndPosition.Text) AndAlso
           Not String.IsNullOrEmpty(txtSupportCount.Text) Then

            ' The Validating handlers reject non-integer text earlier, so Parse is expected to
            ' succeed here.
            _supprotBll.MultiConfig.StartPosition = Integer.Parse(txtStartPosition.Text)
            _supprotBll.MultiConfig.SplitDistance = Integer.Parse(txtSplitDistance.Text)
            _supprotBll.MultiConfig.EndPosition = Integer.Parse(txtEndPosition.Text)
            _supprotBll.MultiConfig.SupportCount = Integer.Parse(txtSupportCount.Text)

            If rdoStartToEnd.Checked Then
                _supprotBll.MultiConfig.IsAlongCurve = True
            Else
                _supprotBll.MultiConfig.IsAlongCurve = False
            End If

            ' Only the first curve in ListMEPCurve is measured. Its length is in feet and is
            ' converted to mm, the unit of the positions; for example, a 10 ft curve is 3048 mm,
            ' so a start of 3100 is rejected.
            Dim line As Curve =
                    CType(_supprotBll.ListMEPCurve(0).Location, LocationCurve).Curve

            If _multiConfig.StartPosition > PublicBLL.ConvertFeetToMm(line.Length) OrElse
                _multiConfig.EndPosition > PublicBLL.ConvertFeetToMm(line.Length) Then
                MsgBox("起止距离不能超出管线范围")
                Return
            End If

            ' An end of 0 skips the ordering check. Otherwise end must exceed start, so start 500
            ' with end 500 is rejected.
            If _multiConfig.EndPosition <> 0 Then
                If Not _multiConfig.EndPosition > _multiConfig.StartPosition Then
                    MsgBox("终止距离必须大于起始距离")
                    Return
                End If
            End If

            Me.IsByDistance = isByDistance
            ' Setting DialogResult closes the modal dialog and returns OK to the caller.
            Me.DialogResult = DialogResult.OK

        Else
            MsgBox("输入值不能为空")

        End If
    End Sub


    ''' <summary>
    ''' Shared by the start and end boxes, where 0 is allowed. Setting e.Cancel keeps focus in the
    ''' box until the entry is valid.
    ''' </summary>
    Private Sub txtStartPosition_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtStartPosition.Validating,
            txtEndPosition.Validating
        Dim tb As TextBox = CType(sender, TextBox)
        Dim startVal As String = CType(sender, TextBox).Text
        Dim value As Integer

        If String.IsNullOrEmpty(startVal) Then

            MsgBox("输入不能为空")
            e.Cancel = True

        ElseIf Not Integer.TryParse(startVal, value) Then

            MsgBox("只能输入整数")
            e.Cancel = True

        ElseIf value < 0 Then

            MsgBox("输入值不能小于0")
            e.Cancel = True

        End If

    End Sub

    ''' <summary>
    ''' Spacing must be strictly positive, so 0 is rejected here, unlike the positions.
    ''' </summary>
    Private Sub txtSplitDistance_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSplitDistance.Validating
        Dim startVal As String = CType(sender, TextBox).Text
        Dim value As Integer

        If String.IsNullOrEmpty(startVal) Then

            MsgBox("输入不能为空")
            e.Cancel = True

        ElseIf Not Integer.TryParse(startVal, value) Then

            MsgBox("只能输入整数")
            e.Cancel = True

        ElseIf value <= 0 Then

            MsgBox("输入值需大于0")
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' A layout needs at least two supports, so counts of 0 or 1 are rejected.
    ''' </summary>
    Private Sub txtSupportCount_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSupportCount.Validating
        Dim startVal As String = CType(sender, TextBox).Text
        Dim value As Integer

        If String.IsNullOrEmpty(startVal) Then

            MsgBox("输入不能为空")
            e.Cancel = True

        ElseIf Not Integer.TryParse(startVal, value) Then

            MsgBox("只能输入整数")
            e.Cancel = True

        ElseIf value < 2 Then

            MsgBox("输入值不能小于2")
            e.Cancel = True

        End If

    End Sub

End Class
