' Dialog for setting, in one pass, the system type, pipe type, pipe offset, and the upper and
' lower sprinkler head types and offsets used by a batch spray operation. The caller must call
' Init before showing the form. Init binds the combo boxes to the supplied dictionaries, enables
' only the sprinkler controls that match the spray mode, and records each starting offset as the
' value to fall back on. While the dialog is open, the Leave handlers keep the offsets ordered so
' that upper head > pipe > lower head. On OK the control texts are copied into the public fields,
' which the caller reads after the dialog returns.
Imports Autodesk.Revit.DB

Public Class SprayBacthForm
    ''' <summary>
    ''' Spray mode passed to Init, one of "无", "下喷", "上喷" or "上下喷"; it decides which sprinkler
    ''' controls stay enabled.
    ''' </summary>
    Dim type As String
    ''' <summary>
    ''' Replaced by the caller's dictionary in Init, so items added there also appear in the
    ''' caller's copy.
    ''' </summary>
    Dim systemDic As New Dictionary(Of String, ElementId)
    Dim pipeDic As New Dictionary(Of String, ElementId)
    ''' <summary>
    ''' 系统类型
    ''' </summary>
    Public systemType As String
    ''' <summary>
    ''' 管道类型
    ''' </summary>
    Public lineType As String
    ''' <summary>
    ''' 管道偏移值
    ''' </summary>
    Public newOffsetValue As String
    ''' <summary>
    ''' Starting pipe offset parsed in Init; TxbOffset reverts to its whole-number form when an
    ''' entry is rejected. It stays 0 when the start was the marker text, and then offsetKeep
    ''' decides the revert instead.
    ''' </summary>
    Dim offsetValue As Double
    ''' <summary>
    ''' Starting upper head offset, used as the revert value for txtUpOffset.
    ''' </summary>
    Dim offsetUValue As Double
    ''' <summary>
    ''' Starting lower head offset, used as the revert value for txtDownOffset.
    ''' </summary>
    Dim offsetDValue As Double
    ''' <summary>
    ''' True when an offset started as "不进行替换", so a bad entry reverts to that marker.
    ''' </summary>
    Dim upOffsetKeep, downOffsetKeep, offsetKeep As Boolean
    ''' <summary>
    ''' 上喷头类型
    ''' </summary>
    Public upType As String
    ''' <summary>
    ''' 上喷头偏移值
    ''' </summary>
    Public upoffset As String
    ''' <summary>
    ''' 下喷头类型
    ''' </summary>
    Public downtype As String
    ''' <summary>
    ''' 下喷头偏移值
    ''' </summary>
    Public downoffset As String

    ''' <summary>
    '''默认值
    ''' </summary>
    ''' <param name="systemDic"></param>
    ''' <param name="lineDic"></param>
    ''' <param name="type"></param>
    ''' <param name="offsetValue">管道偏移值</param>
    ''' <param name="offsetUValue">上喷头偏移值</param>
    ''' <param name="offsetDValue">下喷头偏移值</param>
    ''' <param name="systemtypeValue"></param>
    ''' <param name="linetypeValue"></param>
    Public Sub Init(systemDic As Dictionary(Of String, ElementId), lineDic As Dictionary(Of String, ElementId), type As String, uptype As Dictionary(Of String, FamilySymbol), downtype As Dictionary(Of String, FamilySymbol), offsetValue As String, offsetUValue As String, offsetDValue As String, systemtypeValue As String, linetypeValue As String, uplevelValue As String, downlevelValue As String)
        ' Both dictionaries are kept by reference, and the lines below may add a key to them, so
        ' the caller's dictionaries change too.
        Me.systemDic = systemDic
        Me.pipeDic = lineDic
        Me.type = type
        ' The current system type may not be among the available ones; adding it with the
        ' placeholder id -1 lets the combo still show and select it.
        If Not systemDic.ContainsKey(systemtypeValue) Then
            systemDic.Add(systemtypeValue, New ElementId(-1))
        End If
        Dim sourceSystem As New BindingSource()
        sourceSystem.DataSource = systemDic
        CboXTType.DataSource = sourceSystem
        CboXTType.DisplayMember = "Key"
        CboXTType.ValueMember = "Value"

        ' The key is now certain to exist, so IndexOf cannot return -1 here and the combo starts
        ' on the current value.
        Dim ints As Integer = Array.IndexOf(systemDic.Keys.ToArray(), systemtypeValue)
        CboXTType.SelectedIndex = ints
        If Not lineDic.ContainsKey(linetypeValue) Then
            lineDic.Add(linetypeValue, New ElementId(-1))
        End If
        Dim sourceLine As New BindingSource()
        sourceLine.DataSource = lineDic
        CboGTType.DataSource = sourceLine
        CboGTType.DisplayMember = "Key"
        CboGTType.ValueMember = "Value"

        ints = Array.IndexOf(lineDic.Keys.ToArray(), linetypeValue)
        CboGTType.SelectedIndex = ints


        ' Mode "无" has no sprinkler heads, so both head rows are disabled; a mode string matching
        ' none of the branches leaves them untouched.
        If type = "无" Then
            cmbDownType.Enabled = False
            txtDownOffset.Enabled = False
            cmbUpType.Enabled = False
            txtUpOffset.Enabled = False
        ElseIf type = "下喷" Then
            ' An empty head type list disables both the combo and its offset box, though the
            ' offset text below is still filled in.
            If downtype.Count > 0 Then
                If Not downtype.ContainsKey(downlevelValue) Then
                    ' A missing current head type is added with no FamilySymbol so it can still be
                    ' selected, as with the system type.
                    downtype.Add(downlevelValue, Nothing)
                End If
                Dim sourceDownType As New BindingSource
                sourceDownType.DataSource = downtype
                cmbDownType.DataSource = sourceDownType
                cmbDownType.DisplayMember = "Key"
                cmbDownType.ValueMember = "Value"

                ints = Array.IndexOf(downtype.Keys.ToArray(), downlevelValue)
                cmbDownType.SelectedIndex = ints
            Else
                cmbDownType.Enabled = False
                txtDownOffset.Enabled = False
            End If
            ' The offset argument must be numeric text or the marker "不进行替换", which means keep the
            ' existing value; CDbl fails on anything else. Numbers are shown rounded to a whole
            ' value, e.g. "2750.6" shows as 2751.
            If offsetDValue <> "不进行替换" Then
                Me.offsetDValue = CDbl(offsetDValue)
                txtDownOffset.Text = CInt(CDbl(offsetDValue)).ToString
            Else
                txtDownOffset.Text = "不进行替换"
                downOffsetKeep = True
            End If
            ' Only lower heads exist in this mode, so the upper row is disabled.
            cmbUpType.Enabled = False
            txtUpOffset.Enabled = False
        ElseIf type = "上喷" Then
            If uptype.Count > 0 Then
                If Not uptype.ContainsKey(uplevelValue) Then
                    uptype.Add(uplevelValue, Nothing)
                End If
                Dim sourceUPType As New BindingSource
                sourceUPType.DataSource = uptype
                cmbUpType.DataSource = sourceUPType
                cmbUpType.DisplayMember = "Key"
                cmbUpType.ValueMember = "Value"
                ints = Array.IndexOf(uptype.Keys.ToArray(), uplevelValue)
                cmbUpType.SelectedIndex = ints
            Else
                cmbUpType.Enabled = False
                txtUpOffset.Enabled = False
            End If
            If offsetUValue <> "不进行替换" Then
                Me.offsetUValue = CDbl(offsetUValue)
                txtUpOffset.Text = CInt(CDbl(offsetUValue)).ToString
            Else
                txtUpOffset.Text = "不进行替换"
                upOffsetKeep = True
            End If
            cmbDownType.Enabled = False
            txtDownOffset.Enabled = False
        ElseIf type = "上下喷" Then
            If downtype.Count > 0 Then
                If Not downtype.ContainsKey(downlevelValue) Then
                    downtype.Add(downlevelValue, Nothing)
                End If
                Dim sourceDownType As New BindingSource
                sourceDownType.DataSource = downtype
                cmbDownType.DataSource = sourceDownType
                cmbDownType.DisplayMember = "Key"
                cmbDownType.ValueMember = "Value"

                ints = Array.IndexOf(downtype.Keys.ToArray(), downlevelValue)
                cmbDownType.SelectedIndex = ints
            Else
                cmbDownType.Enabled = False
                txtDownOffset.Enabled = False
            End If
            If offsetDValue <> "不进行替换" Then
                Me.offsetDValue = CDbl(offsetDValue)
                txtDownOffset.Text = CInt(CDbl(offsetDValue)).ToString
            Else
                txtDownOffset.Text = "不进行替换"
                downOffsetKeep = True
            End If
            If uptype.Count > 0 Then
                If Not uptype.ContainsKey(uplevelValue) Then
                    uptype.Add(uplevelValue, Nothing)
                End If
                Dim sourceUPType As New BindingSource
                sourceUPType.DataSource = uptype
                cmbUpType.DataSource = sourceUPType
                cmbUpType.DisplayMember = "Key"
                cmbUpType.ValueMember = "Value"
                ints = Array.IndexOf(uptype.Keys.ToArray(), uplevelValue)
                cmbUpType.SelectedIndex = ints
            Else
                cmbUpType.Enabled = False
                txtUpOffset.Enabled = False
            End If
            If offsetUValue <> "不进行替换" Then
                Me.offsetUValue = CDbl(offsetUValue)
                txtUpOffset.Text = CInt(CDbl(offsetUValue)).ToString
            Else
                txtUpOffset.Text = "不进行替换"
                upOffsetKeep = True
            End If
        End If
        ' The pipe offset is set in every mode, with the same marker handling as the head offsets.
        If offsetValue <> "不进行替换" Then
            Me.offsetValue = CDbl(offsetValue)
            TxbOffset.Text = CInt(CDbl(offsetValue)).ToString
        Else
            TxbOffset.Text = "不进行替换"
            offsetKeep = True
        End If

    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Each field takes its control's Text, not its bound value. The caller therefore receives
        ' names and offset strings, including the marker text when a value is to be kept.
        systemType = CboXTType.Text
        lineType = CboGTType.Text
        newOffsetValue = TxbOffset.Text
        upType = cmbUpType.Text
        upoffset = txtUpOffset.Text
        downtype = cmbDownType.Text
        downoffset = txtDownOffset.Text
        ' Setting DialogResult closes the form when it is shown with ShowDialog, letting the
        ' caller read the fields above.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BacthForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub TxbOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxbOffset.KeyPress
        ' Each offset box passes every keystroke through the same shared filter, in holeDepth
        ' mode.
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.holeDepth)
    End Sub


    Private Sub btnCel_Click_1(sender As Object, e As EventArgs) Handles btnCel.Click
        ' Cancel skips the copy into the public fields, so they keep whatever they held before.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub txtDownOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDownOffset.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.holeDepth)
    End Sub

    Private Sub txtUpOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUpOffset.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.holeDepth)
    End Sub

    Private Sub txtUpOffset_Leave(sender As Object, e As EventArgs) Handles txtUpOffset.Leave
        ' The marker text is accepted as is; an empty box falls through to the number check.
        If Not String.IsNullOrEmpty(txtUpOffset.Text) Then
            If txtUpOffset.Text = "不进行替换" Then
                Exit Sub
            End If
        End If
        ' A rejected number restores the starting value, or the marker if the box began with it.
        ' Focus is kept here so the user must correct it before moving on.
        If Not RebarChange.InputTextDecideClass.NumberMatch(txtUpOffset.Text, 4, True, True) Then
            txtUpOffset.Text = If(upOffsetKeep, "不进行替换", CInt(offsetUValue).ToString)
            txtUpOffset.Focus()
            Exit Sub
        End If
        ' The upper head must sit strictly above the pipe. With a pipe offset of 3000, an entry of
        ' 3000 is rejected and 3100 passes. No check is made when the pipe offset is the marker.
        If TxbOffset.Text <> "不进行替换" Then
            If CInt(txtUpOffset.Text) <= CInt(TxbOffset.Text) Then
                MsgBox("上喷头偏移值要大于管道偏移值，设置为默认值", vbInformation, "错误信息")
                txtUpOffset.Text = If(upOffsetKeep, "不进行替换", CInt(offsetUValue).ToString)
                txtUpOffset.Focus()
                Exit Sub
            End If
        End If

    End Sub

    Private Sub TxbOffset_Leave(sender As Object, e As EventArgs) Handles TxbOffset.Leave
        If Not String.IsNullOrEmpty(TxbOffset.Text) Then
            If TxbOffset.Text = "不进行替换" Then
                Exit Sub
            End If
        End If
        If Not RebarChange.InputTextDecideClass.NumberMatch(TxbOffset.Text, 4, True, True) Then
            TxbOffset.Text = If(offsetKeep, "不进行替换", CInt(offsetValue).ToString)
            TxbOffset.Focus()
            Exit Sub
        End If
        ' The pipe offset is checked against each head only when that head's box is enabled and
        ' holds a number. For example, an upper head of 3200 and a lower head of 2500 allow pipe
        ' values from 2501 to 3199.
        If txtUpOffset.Enabled Then
            If txtUpOffset.Text <> "不进行替换" Then
                If CInt(txtUpOffset.Text) <= CInt(TxbOffset.Text) Then
                    MsgBox("管道偏移值要小于上喷头偏移值，设置为默认值", vbInformation, "错误信息")
                    TxbOffset.Text = If(offsetKeep, "不进行替换", CInt(offsetValue).ToString)
                    TxbOffset.Focus()
                    Exit Sub
                End If
            End If
        End If
        If txtDownOffset.Enabled Then
            If txtDownOffset.Text <> "不进行替换" Then
                If CInt(txtDownOffset.Text) >= CInt(TxbOffset.Text) Then
                    MsgBox("管道偏移值要大于下喷头偏移值，设置为默认值", vbInformation, "错误信息")
                    TxbOffset.Text = If(offsetKeep, "不进行替换", CInt(offsetValue).ToString)
                    TxbOffset.Focus()
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub txtDownOffset_Leave(sender As Object, e As EventArgs) Handles txtDownOffset.Leave
        If Not String.IsNullOrEmpty(txtDownOffset.Text) Then
            If txtDownOffset.Text = "不进行替换" Then
                Exit Sub
            End If
        End If
        ' Same revert rule as the upper box, using the lower head's starting value.
        If Not RebarChange.InputTextDecideClass.NumberMatch(txtDownOffset.Text, 4, True, True) Then
            txtDownOffset.Text = If(downOffsetKeep, "不进行替换", CInt(offsetDValue).ToString)
            txtDownOffset.Focus()
            Exit Sub
        End If
        If TxbOffset.Text <> "不进行替换" Then
            ' The lower head must sit strictly below the pipe, so a value equal to the pipe offset
            ' is refused.
            If CInt(txtDownOffset.Text) >= CInt(TxbOffset.Text) Then
                MsgBox("下喷头偏移值要小于管道偏移值，设置为默认值", vbInformation, "错误信息")
                txtDownOffset.Text = If(downOffsetKeep, "不进行替换", CInt(offsetDValue).ToString)
                txtDownOffset.Focus()
                Exit Sub
            End If
        End If

    End Sub

    Private Sub SprayBacthForm_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' Clicking on the form moves focus to OK, which fires the Leave check of the box being
        ' edited.
        btnOK.Select()
    End Sub
End Class
