<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RationCatagoryFilterSettingFrm
    Inherits System.Windows.Forms.Form

    'Form ÖØÐ´ Dispose£¬ÒÔÇå³ý×é¼þÁÐ±í¡£
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'ÊÇ Windows ´ÙÊ½Éè¼ÆÆ÷ËùÐèµÄ
    Private components As System.ComponentModel.IContainer

    ' ×¢Òâ: ÒÔÏÂ¹ý³ÌÊÇ Windows ´ÙÊ½Éè¼ÆÆ÷ËùÐèµÄ¡£
    '¿ÉÒÔÊ¹ÓÃ Windows ´ÙÊ½Éè¼ÆÆ÷ÐÞ¸Ä¡£
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkBoxSPT = New System.Windows.Forms.CheckBox()
        Me.chkBoxBCP = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkBoxSPT
        '
        Me.chkBoxSPT.AutoSize = True
        Me.chkBoxSPT.Location = New System.Drawing.Point(12, 20)
        Me.chkBoxSPT.Name = "chkBoxSPT"
        Me.chkBoxSPT.Size = New System.Drawing.Size(84, 16)
        Me.chkBoxSPT.TabIndex = 0
        Me.chkBoxSPT.Text = "ÊÖÅÅÌ×"
        Me.chkBoxSPT.UseVisualStyleBackColor = True
        '
        'chkBoxBCP
        '
        Me.chkBoxBCP.AutoSize = True
        Me.chkBoxBCP.Location = New System.Drawing.Point(102, 20)
        Me.chkBoxBCP.Name = "chkBoxBCP"
        Me.chkBoxBCP.Size = New System.Drawing.Size(84, 16)
        Me.chkBoxBCP.TabIndex = 1
        Me.chkBoxBCP.Text = "²å°åÃÞ»¨"
        Me.chkBoxBCP.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(102, 52)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "È·¶¨"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'RationCatagoryFilterSettingFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(194, 87)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkBoxBCP)
        Me.Controls.Add(Me.chkBoxSPT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RationCatagoryFilterSettingFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ºãÇ¿Ç¿¶È¼ÆËã±í²ÄÁÏÀà±ðÅäÖÃ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBoxSPT As System.Windows.Forms.CheckBox
    Friend WithEvents chkBoxBCP As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
