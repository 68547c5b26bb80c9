<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MoveMatchConditionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblMoveSerialNum = New System.Windows.Forms.Label()
        Me.txtMoveSerialNum = New DevExpress.XtraEditors.TextEdit()
        Me.txtTargetSerialNum = New DevExpress.XtraEditors.TextEdit()
        Me.lblTargetSerialNum = New System.Windows.Forms.Label()
        Me.sbtnMove = New DevExpress.XtraEditors.SimpleButton()
        Me.sbtnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtMoveSerialNum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTargetSerialNum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMoveSerialNum
        '
        Me.lblMoveSerialNum.AutoSize = True
        Me.lblMoveSerialNum.Location = New System.Drawing.Point(9, 18)
        Me.lblMoveSerialNum.Name = "lblMoveSerialNum"
        Me.lblMoveSerialNum.Size = New System.Drawing.Size(65, 12)
        Me.lblMoveSerialNum.TabIndex = 0
        Me.lblMoveSerialNum.Text = "移动行序号"
        '
        'txtMoveSerialNum
        '
        Me.txtMoveSerialNum.Location = New System.Drawing.Point(83, 13)
        Me.txtMoveSerialNum.Name = "txtMoveSerialNum"
        Me.txtMoveSerialNum.Properties.NullValuePrompt = "输入要移动的序号，格式入2,4-8,7~9"
        Me.txtMoveSerialNum.Properties.NullValuePromptShowForEmptyValue = True
        Me.txtMoveSerialNum.Size = New System.Drawing.Size(238, 20)
        Me.txtMoveSerialNum.TabIndex = 4
        '
        'txtTargetSerialNum
        '
        Me.txtTargetSerialNum.Location = New System.Drawing.Point(83, 49)
        Me.txtTargetSerialNum.Name = "txtTargetSerialNum"
        Me.txtTargetSerialNum.Size = New System.Drawing.Size(238, 20)
        Me.txtTargetSerialNum.TabIndex = 3
        '
        'lblTargetSerialNum
        '
        Me.lblTargetSerialNum.AutoSize = True
        Me.lblTargetSerialNum.Location = New System.Drawing.Point(9, 54)
        Me.lblTargetSerialNum.Name = "lblTargetSerialNum"
        Me.lblTargetSerialNum.Size = New System.Drawing.Size(65, 12)
        Me.lblTargetSerialNum.TabIndex = 2
        Me.lblTargetSerialNum.Text = "目标行序号"
        '
        'sbtnMove
        '
        Me.sbtnMove.Location = New System.Drawing.Point(78, 85)
        Me.sbtnMove.Name = "sbtnMove"
        Me.sbtnMove.Size = New System.Drawing.Size(67, 23)
        Me.sbtnMove.TabIndex = 1
        Me.sbtnMove.Text = "移动"
        '
        'sbtnClose
        '
        Me.sbtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.sbtnClose.Location = New System.Drawing.Point(182, 85)
        Me.sbtnClose.Name = "sbtnClose"
        Me.sbtnClose.Size = New System.Drawing.Size(67, 23)
        Me.sbtnClose.TabIndex = 5
        Me.sbtnClose.Text = "关闭"
        '
        'MoveMatchConditionForm
        '
        Me.AcceptButton = Me.sbtnMove
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.sbtnClose
        Me.ClientSize = New System.Drawing.Size(333, 119)
        Me.Controls.Add(Me.sbtnClose)
        Me.Controls.Add(Me.sbtnMove)
        Me.Controls.Add(Me.txtTargetSerialNum)
        Me.Controls.Add(Me.lblTargetSerialNum)
        Me.Controls.Add(Me.txtMoveSerialNum)
        Me.Controls.Add(Me.lblMoveSerialNum)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MoveMatchConditionForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "快速移动"
        CType(Me.txtMoveSerialNum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTargetSerialNum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMoveSerialNum As Label
    Friend WithEvents txtMoveSerialNum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtTargetSerialNum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTargetSerialNum As Label
    Friend WithEvents sbtnMove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sbtnClose As DevExpress.XtraEditors.SimpleButton
End Class
