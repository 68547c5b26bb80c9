' Runs a dialog that edits pipe attributes in batch: system type, pipe type, diameter, and top and
' bottom levels with offsets, where the text 不进行替换 stands for leaving a value as it is. Init binds
' the combo boxes to dictionaries and seeds the text boxes, and BtnOK_Click reads the level
' combos' SelectedValue, which exists only once Init has bound them. While the form is open, the
' level handlers and the offset Leave handlers keep the top elevation above the bottom one.
' BtnOK_Click repeats that check with offsets, then copies the choices into the public fields and
' closes with OK.
Imports System.Linq
Imports Autodesk.Revit.DB

Public Class VerticaBacthForm
#Region "变量定义"
    ''' <summary>
    ''' Replaced by the caller's dictionary in Init, so any entry Init adds is also present in the
    ''' caller's instance.
    ''' </summary>
    Private systemDic As New Dictionary(Of String, ElementId) ''用于保存系统类型的字典
    Private pipeDic As New Dictionary(Of String, ElementId) ''用于保存管道类型的字典
    ''' <summary>
    ''' Set only when Init receives a numeric diameter; txbDiameter_Leave restores it when a typed
    ''' diameter fails validation.
    ''' </summary>
    Private initDiameterValue As Double ''保存一开始直径的数据
    ''' <summary>
    ''' True when Init received 不进行替换 as the diameter, in which case txbDiameter_Leave restores that
    ''' text instead of initDiameterValue.
    ''' </summary>
    Private initDiameterUnchanged As Boolean ''一开始直径是否为不进行替换
    ''' <summary>
    ''' The public fields from here on are filled only in BtnOK_Click from control text, just before
    ''' the dialog result is set to OK.
    ''' </summary>
    Public systemType As String ''导出系统类型
    Public pipeType As String ''导出管道类型
    Public newDiameterValue As String '' 导出变更后的直径值
    Public uplevel As String ''管顶标高
    Public bottomlevel As String ''管底标高
    Public upoffset As String ''上偏移值
    Public bottomoffset As String ''下偏移值
    ''' <summary>
    ''' Maps each level label of the form name(elevation) to its elevation; both level combos bind
    ''' to this same dictionary, so their indexes line up.
    ''' </summary>
    Private elevationDic As New Dictionary(Of String, Double) ''保存标高的字典
#End Region
    ''' <summary>
    ''' 初始化时传入的UI数据
    ''' </summary>
    Public Sub Init(ByVal systemDic As Dictionary(Of String, ElementId), ByVal pipeDic As Dictionary(Of String, ElementId), ByVal diameterValue As String, ByVal offsetUValue As String, ByVal offsetDValue As String, ByVal systemtypeValue As String, ByVal pipetypeValue As String, ByVal uplevelValue As String, ByVal downlevelValue As String)

        ''绑定标高值
        RemoveHandler cboUpLevel.SelectedIndexChanged, AddressOf cboUpLevel_SelectedIndexChanged
        ' Handlers are detached while binding because setting DataSource and SelectedIndex raises
        ' SelectedIndexChanged, which would compare half-bound combos; they are attached again at
        ' the end of Init.
        RemoveHandler cboBottomLevel.SelectedIndexChanged, AddressOf cboBottomLevel_SelectedIndexChanged

        Dim floorList As New List(Of RevitLibIxreVik.FloorDefinition)
        ' Each floor becomes a label like Level1(3.5) mapped to 3.5; two floors with the same name
        ' and elevation produce the same key, and Add throws.
        floorList = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(PubModule.m_doc)
        elevationDic = New Dictionary(Of String, Double)
        For i As Integer = 0 To floorList.Count - 1
            Dim floor As RevitLibIxreVik.FloorDefinition = floorList(i)
            Dim floorName As String = floor.mName & "(" & floor.mElevation & ")"
            elevationDic.Add(floorName, floor.mElevation)
        Next

        Me.systemDic = systemDic
        Me.pipeDic = pipeDic
        Me.elevationDic = elevationDic

        ' A requested value missing from the list is added with ElementId(-1) so it can still be
        ' selected and shown; the field holds the caller's dictionary, so the caller sees this
        ' entry too.
        If Not systemDic.ContainsKey(systemtypeValue) Then
            systemDic.Add(systemtypeValue, New ElementId(-1))
        End If

        Dim systemBind As New BindingSource
        systemBind.DataSource = systemDic
        Me.CboXTType.DataSource = systemBind
        '添加显示内容
        Me.CboXTType.DisplayMember = "Key"
        '添加隐藏值
        Me.CboXTType.ValueMember = "Value"
        '初始化索引
        Dim systemIndex As Integer = Array.IndexOf(systemDic.Keys.ToArray(), systemtypeValue)
        ' Array.IndexOf gives the key's position in the dictionary's enumeration order, which is
        ' the order the BindingSource lists, so the combo lands on the requested entry.
        Me.CboXTType.SelectedIndex = systemIndex


        If Not pipeDic.ContainsKey(pipetypeValue) Then
            pipeDic.Add(pipetypeValue, New ElementId(-1))
        End If

        Dim pipeBind As New BindingSource
        pipeBind.DataSource = pipeDic
        Me.CboGTType.DataSource = pipeBind

        Me.CboGTType.DisplayMember = "Key"
        Me.CboGTType.ValueMember = "Value"
        '初始化索引
        Dim pipeIndex As Integer = Array.IndexOf(pipeDic.Keys.ToArray(), pipetypeValue)
        Me.CboGTType.SelectedIndex = pipeIndex

        ' A missing label such as 不进行替换 gets elevation -1; the level handlers return early on that
        ' text, so -1 is not compared there.
        If Not elevationDic.ContainsKey(uplevelValue) Then
            elevationDic.Add(uplevelValue, -1)
        End If

        Dim upStoreyBind As New BindingSource
        upStoreyBind.DataSource = elevationDic
        Me.cboUpLevel.DataSource = upStoreyBind

        Me.cboUpLevel.DisplayMember = "Key"
        Me.cboUpLevel.ValueMember = "Value"
        '初始化索引
        Dim upStoreyIndex As Integer = Array.IndexOf(elevationDic.Keys.ToArray(), uplevelValue)
        Me.cboUpLevel.SelectedIndex = upStoreyIndex


        If Not elevationDic.ContainsKey(downlevelValue) Then
            elevationDic.Add(downlevelValue, -1)
        End If

        Dim downStoreyBind As New BindingSource
        downStoreyBind.DataSource = elevationDic
        Me.cboBottomLevel.DataSource = downStoreyBind

        Me.cboBottomLevel.DisplayMember = "Key"
        Me.cboBottomLevel.ValueMember = "Value"
        '初始化索引
        Dim bottomStoreyIndex As Integer = Array.IndexOf(elevationDic.Keys.ToArray(), downlevelValue)
        Me.cboBottomLevel.SelectedIndex = bottomStoreyIndex


        ' Offset text is shown as passed in; the Leave handlers later accept either 不进行替换 or a
        ' number that passes NumberMatch.
        If offsetUValue <> "不进行替换" Then
            txtUpOffset.Text = offsetUValue
        Else
            txtUpOffset.Text = "不进行替换"
        End If


        If offsetDValue <> "不进行替换" Then
            txtBottomOffset.Text = offsetDValue
        Else
            txtBottomOffset.Text = "不进行替换"
        End If

        If diameterValue <> "不进行替换" Then
            ' CType throws on a non-numeric string, so the diameter must arrive as a number or as
            ' 不进行替换.
            Me.initDiameterValue = CType(diameterValue, Double)
            txbDiameter.Text = diameterValue.ToString()
        Else
            txbDiameter.Text = "不进行替换"
            Me.initDiameterUnchanged = True
        End If
        ' Reattached only after every combo has its final DataSource and SelectedIndex.
        AddHandler cboUpLevel.SelectedIndexChanged, AddressOf cboUpLevel_SelectedIndexChanged
        AddHandler cboBottomLevel.SelectedIndexChanged, AddressOf cboBottomLevel_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' 获取到UI信息
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        '限制上标高大于下标高
        Dim selectedUpStorey As String = CType(cboUpLevel.SelectedValue.ToString(), String)
        ' SelectedValue holds the elevation bound from elevationDic; it is converted to Double
        ' through its string form.
        Dim selectedDownStorey As String = CType(cboBottomLevel.SelectedValue.ToString(), String)
        Dim upElevation As Double = 0.0
        Dim downElevation As Double = 0.0
        ' The ordering check runs only when both levels are real selections; a 不进行替换 level skips
        ' it entirely.
        If cboUpLevel.Text <> "不进行替换" AndAlso cboBottomLevel.Text <> "不进行替换" Then
            upElevation = CType(selectedUpStorey, Double)
            downElevation = CType(selectedDownStorey, Double)
            ' Elevations below 1000 are scaled by 1000 before the offset is added: a level of 3.5
            ' with offset 200 gives 3700, and a level of 0 with offset 500 gives 500.
            If upElevation < 1000 Then
                upElevation = upElevation * 1000
            End If
            If downElevation < 1000 Then
                downElevation = downElevation * 1000
            End If

            If txtUpOffset.Text <> "不进行替换" Then
                upElevation += CType(txtUpOffset.Text, Double)
            End If
            If txtBottomOffset.Text <> "不进行替换" Then
                downElevation += CType(txtBottomOffset.Text, Double)
            End If
            ' Equal totals are rejected too; returning without setting DialogResult keeps the
            ' dialog open.
            If upElevation <= downElevation Then
                MessageBox.Show("管顶标高要大于管底标高。")
                Return
            End If
        End If


        ' Values are taken as displayed text, so the combos hand back their keys, which for levels
        ' is the name(elevation) label.
        systemType = CType(Me.CboXTType.Text, String)
        pipeType = CType(Me.CboGTType.Text, String)
        newDiameterValue = Me.txbDiameter.Text
        uplevel = Me.cboUpLevel.Text
        bottomlevel = Me.cboBottomLevel.Text

        upoffset = Me.txtUpOffset.Text
        bottomoffset = Me.txtBottomOffset.Text

        ' Setting DialogResult on a modal form closes it and returns OK from ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' 点击取消按钮后关闭窗体
    ''' </summary>
    Private Sub BtnCel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' 控制输入框的内容
    ''' </summary>
    Private Sub txbDiameter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txbDiameter.KeyPress
        ' Every key press is passed to InputTextlimited with NumberInput, which receives the event
        ' args before the character is entered.
        Call RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.NumberInput)
    End Sub

    ''' <summary>
    ''' 控制标高输入信息
    ''' </summary>
    Private Sub cboUpLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboUpLevel.SelectedIndexChanged
        '上标高必须大于下标高
        Dim selectedUpStorey As String = CType(cboUpLevel.Text, String)
        Dim selectedDownStorey As String = CType(cboBottomLevel.Text, String)
        If selectedUpStorey = "不进行替换" OrElse selectedDownStorey = "不进行替换" Then
            Return
        End If

        ' Only a strictly lower top is rejected here; equal elevations pass and are caught by the
        ' offset check in BtnOK_Click.
        If CType(cboUpLevel.SelectedValue, Double) < CType(cboBottomLevel.SelectedValue, Double) Then
            MessageBox.Show("管顶标高要大于管底标高。")

            ' The top moves to the entry after the bottom's, or onto the bottom's own index when
            ' the bottom is the last item; setting SelectedIndex raises this handler again, which
            ' re-checks the new pair.
            Dim index As Integer = cboBottomLevel.SelectedIndex
            If index >= cboUpLevel.Items.Count - 1 Then
                cboUpLevel.SelectedIndex = index
            Else
                cboUpLevel.SelectedIndex = index + 1
            End If
            Return
        End If
    End Sub

    Private Sub cboBottomLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboBottomLevel.SelectedIndexChanged
        Dim selectedUpStorey As String = CType(cboUpLevel.Text, String)
        Dim selectedDownStorey As String = CType(cboBottomLevel.Text, String)
        If selectedUpStorey = "不进行替换" OrElse selectedDownStorey = "不进行替换" Then
            Return
        End If

        ' The bottom moves to the entry before the top's, or onto the top's own index when the top
        ' is first; setting SelectedIndex raises this handler again for the new selection.
        If CType(cboUpLevel.SelectedValue, Double) < CType(cboBottomLevel.SelectedValue, Double) Then
            MessageBox.Show("管底标高要小于管顶标高。")
            Dim index As Integer = cboUpLevel.SelectedIndex
            If index <= 0 Then
                cboBottomLevel.SelectedIndex = index
            Else
                cboBottomLevel.SelectedIndex = index - 1
            End If
            Return
        End If
    End Sub

    ''' <summary>
    ''' 控制偏移量的输入框内容
    ''' </summary>
    Private Sub txtUpOffset_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUpOffset.KeyPress
        Call RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.NumberInput)
    End Sub

    ''' <summary>
    ''' 控制偏移量的下输入框内容
    ''' </summary>
    Private Sub txtBottomOffset_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBottomOffset.KeyPress
        Call RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.NumberInput)
    End Sub
    ''' <summary>
    ''' 当直径输入值不符合条件时，返回原来值
    ''' </summary>
    Private Sub txbDiameter_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txbDiameter.Leave
        ' Only the exact text 不进行替换 bypasses validation; an empty box still goes through
        ' NumberMatch.
        If Not String.IsNullOrEmpty(txbDiameter.Text) Then
            If txbDiameter.Text = "不进行替换" Then
                Return
            End If
        End If

        ' On a rejected value the box goes back to what Init supplied and keeps the focus.
        If Not RebarChange.InputTextDecideClass.NumberMatch(Me.txbDiameter.Text, 4, False, False) Then
            If initDiameterUnchanged Then
                Me.txbDiameter.Text = "不进行替换"
            Else
                Me.txbDiameter.Text = initDiameterValue
            End If
            Me.txbDiameter.Focus()
        End If

    End Sub
    ''' <summary>
    ''' 当管顶偏移值不符合条件时，恢复为0
    ''' </summary>
    Private Sub txtUpOffset_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtUpOffset.Leave
        If Not String.IsNullOrEmpty(txtUpOffset.Text) Then
            If txtUpOffset.Text = "不进行替换" Then
                Return
            End If
        End If

        ' An invalid offset is reset to 0 and focus returns; a valid one is then checked against
        ' the other level and offset.
        If Not RebarChange.InputTextDecideClass.NumberMatch(Me.txtUpOffset.Text, 4, True, True) Then
            Me.txtUpOffset.Text = 0
            Me.txtUpOffset.Focus()
        Else
            Dim selectedUpStorey As String = CType(cboUpLevel.Text, String)
            Dim selectedDownStorey As String = CType(cboBottomLevel.Text, String)
            If selectedUpStorey = "不进行替换" OrElse selectedDownStorey = "不进行替换" Then
                Return
            End If

            If txtBottomOffset.Text.ToString() = "不进行替换" OrElse txtUpOffset.Text.ToString() = "不进行替换" Then
                Return
            End If
            Dim selectedElevation As Double = 0.0
            selectedElevation = CType(cboUpLevel.SelectedValue, Double)

            ' Same scaling as BtnOK_Click, so this comparison uses the same totals as the OK
            ' check.
            If selectedElevation < 1000 Then
                selectedElevation = selectedElevation * 1000
            End If

            selectedElevation += CType(txtUpOffset.Text, Double)

            Dim selectedDownElevation As Double = 0.0
            selectedDownElevation = CType(cboBottomLevel.SelectedValue, Double)
            If selectedDownElevation < 1000 Then
                selectedDownElevation = selectedDownElevation * 1000
            End If

            selectedDownElevation += CType(txtBottomOffset.Text, Double)
            ' Equal totals are rejected as well, and only the offset just edited is reset to 0,
            ' not the other one.
            If selectedElevation <= selectedDownElevation Then
                MessageBox.Show("管顶标高要大于管底标高。")
                txtUpOffset.Text = 0
                txtUpOffset.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' 当管底偏移值不符合条件时，恢复为0
    ''' </summary>
    Private Sub txtBottomOffset_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtBottomOffset.Leave
        If Not String.IsNullOrEmpty(txtBottomOffset.Text) Then
            If txtBottomOffset.Text = "不进行替换" Then
                Return
            End If
        End If
        ' An invalid bottom offset is reset to 0 and refocused; a valid one goes on to the same
        ' comparison as the top offset.
        If Not RebarChange.InputTextDecideClass.NumberMatch(Me.txtBottomOffset.Text, 4, True, True) Then
            Me.txtBottomOffset.Text = 0
            Me.txtBottomOffset.Focus()
        Else
            Dim selectedUpStorey As String = CType(cboUpLevel.Text, String)
            Dim selectedDownStorey As String = CType(cboBottomLevel.Text, String)
            If selectedUpStorey = "不进行替换" OrElse selectedDownStorey = "不进行替换" Then
                Return
            End If

            If txtBottomOffset.Text.ToString() = "不进行替换" OrElse txtUpOffset.Text.ToString() = "不进行替换" Then
                Return
            End If

            Dim selectedElevation As Double = 0.0
            selectedElevation = CType(cboUpLevel.SelectedValue, Double)
            If selectedElevation < 1000 Then
                selectedElevation = selectedElevation * 1000
            End If
            selectedElevation += CType(txtUpOffset.Text, Double)

            Dim selectedDownElevation As Double = 0.0
            selectedDownElevation = CType(cboBottomLevel.SelectedValue, Double)
            If selectedDownElevation < 1000 Then
                selectedDownElevation = selectedDownElevation * 1000
            End If
            selectedDownElevation += CType(txtBottomOffset.Text, Double)
            ' Mirrors the top-offset check, but here the bottom offset is the one reset to 0.
            If selectedElevation <= selectedDownElevation Then
                MessageBox.Show("管底标高要小于管顶标高。")
                txtBottomOffset.Text = 0
                txtBottomOffset.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 改变窗体焦点
    ''' </summary>
    Private Sub VerticaBacthForm_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' Selecting the OK button moves focus off any text box, which raises that box's Leave
        ' handler and validates its contents.
        BtnOK.Select()
    End Sub

End Class
