<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterFrm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFilterCondition = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbFilterCharacter1 = New System.Windows.Forms.ComboBox()
        Me.cbFilterSymbol1 = New System.Windows.Forms.ComboBox()
        Me.cbFilterValue1 = New System.Windows.Forms.ComboBox()
        Me.cbFilterValue2 = New System.Windows.Forms.ComboBox()
        Me.cbFilterSymbol2 = New System.Windows.Forms.ComboBox()
        Me.cbFilterCharacter2 = New System.Windows.Forms.ComboBox()
        Me.cbFilterValue3 = New System.Windows.Forms.ComboBox()
        Me.cbFilterSymbol3 = New System.Windows.Forms.ComboBox()
        Me.cbFilterCharacter3 = New System.Windows.Forms.ComboBox()
        Me.cbFilterValue4 = New System.Windows.Forms.ComboBox()
        Me.cbFilterSymbol4 = New System.Windows.Forms.ComboBox()
        Me.cbFilterCharacter4 = New System.Windows.Forms.ComboBox()
        Me.cbFilterValue5 = New System.Windows.Forms.ComboBox()
        Me.cbFilterSymbol5 = New System.Windows.Forms.ComboBox()
        Me.cbFilterCharacter5 = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClearFilter = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFilterCondition
        '
        Me.lblFilterCondition.AutoSize = True
        Me.lblFilterCondition.Location = New System.Drawing.Point(20, 23)
        Me.lblFilterCondition.Name = "lblFilterCondition"
        Me.lblFilterCondition.Size = New System.Drawing.Size(65, 12)
        Me.lblFilterCondition.TabIndex = 0
        Me.lblFilterCondition.Text = "过滤条件："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "与："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 99)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "与："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "与："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 175)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "与："
        '
        'cbFilterCharacter1
        '
        Me.cbFilterCharacter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterCharacter1.FormattingEnabled = True
        Me.cbFilterCharacter1.Location = New System.Drawing.Point(91, 19)
        Me.cbFilterCharacter1.Name = "cbFilterCharacter1"
        Me.cbFilterCharacter1.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterCharacter1.TabIndex = 1
        '
        'cbFilterSymbol1
        '
        Me.cbFilterSymbol1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterSymbol1.FormattingEnabled = True
        Me.cbFilterSymbol1.Items.AddRange(New Object() {"小于", "小于等于", "等于", "不等于", "大于等于", "大于"})
        Me.cbFilterSymbol1.Location = New System.Drawing.Point(218, 19)
        Me.cbFilterSymbol1.Name = "cbFilterSymbol1"
        Me.cbFilterSymbol1.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterSymbol1.TabIndex = 2
        '
        'cbFilterValue1
        '
        Me.cbFilterValue1.FormattingEnabled = True
        Me.cbFilterValue1.Location = New System.Drawing.Point(345, 19)
        Me.cbFilterValue1.Name = "cbFilterValue1"
        Me.cbFilterValue1.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterValue1.TabIndex = 3
        '
        'cbFilterValue2
        '
        Me.cbFilterValue2.FormattingEnabled = True
        Me.cbFilterValue2.Location = New System.Drawing.Point(345, 58)
        Me.cbFilterValue2.Name = "cbFilterValue2"
        Me.cbFilterValue2.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterValue2.TabIndex = 7
        '
        'cbFilterSymbol2
        '
        Me.cbFilterSymbol2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterSymbol2.FormattingEnabled = True
        Me.cbFilterSymbol2.Items.AddRange(New Object() {"小于", "小于等于", "等于", "不等于", "大于等于", "大于"})
        Me.cbFilterSymbol2.Location = New System.Drawing.Point(218, 58)
        Me.cbFilterSymbol2.Name = "cbFilterSymbol2"
        Me.cbFilterSymbol2.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterSymbol2.TabIndex = 6
        '
        'cbFilterCharacter2
        '
        Me.cbFilterCharacter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterCharacter2.FormattingEnabled = True
        Me.cbFilterCharacter2.Location = New System.Drawing.Point(91, 58)
        Me.cbFilterCharacter2.Name = "cbFilterCharacter2"
        Me.cbFilterCharacter2.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterCharacter2.TabIndex = 5
        '
        'cbFilterValue3
        '
        Me.cbFilterValue3.FormattingEnabled = True
        Me.cbFilterValue3.Location = New System.Drawing.Point(345, 96)
        Me.cbFilterValue3.Name = "cbFilterValue3"
        Me.cbFilterValue3.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterValue3.TabIndex = 11
        '
        'cbFilterSymbol3
        '
        Me.cbFilterSymbol3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterSymbol3.FormattingEnabled = True
        Me.cbFilterSymbol3.Items.AddRange(New Object() {"小于", "小于等于", "等于", "不等于", "大于等于", "大于"})
        Me.cbFilterSymbol3.Location = New System.Drawing.Point(218, 96)
        Me.cbFilterSymbol3.Name = "cbFilterSymbol3"
        Me.cbFilterSymbol3.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterSymbol3.TabIndex = 10
        '
        'cbFilterCharacter3
        '
        Me.cbFilterCharacter3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterCharacter3.FormattingEnabled = True
        Me.cbFilterCharacter3.Location = New System.Drawing.Point(91, 96)
        Me.cbFilterCharacter3.Name = "cbFilterCharacter3"
        Me.cbFilterCharacter3.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterCharacter3.TabIndex = 9
        '
        'cbFilterValue4
        '
        Me.cbFilterValue4.FormattingEnabled = True
        Me.cbFilterValue4.Location = New System.Drawing.Point(345, 134)
        Me.cbFilterValue4.Name = "cbFilterValue4"
        Me.cbFilterValue4.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterValue4.TabIndex = 15
        '
        'cbFilterSymbol4
        '
        Me.cbFilterSymbol4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterSymbol4.FormattingEnabled = True
        Me.cbFilterSymbol4.Items.AddRange(New Object() {"小于", "小于等于", "等于", "不等于", "大于等于", "大于"})
        Me.cbFilterSymbol4.Location = New System.Drawing.Point(218, 134)
        Me.cbFilterSymbol4.Name = "cbFilterSymbol4"
        Me.cbFilterSymbol4.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterSymbol4.TabIndex = 14
        '
        'cbFilterCharacter4
        '
        Me.cbFilterCharacter4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterCharacter4.FormattingEnabled = True
        Me.cbFilterCharacter4.Location = New System.Drawing.Point(91, 134)
        Me.cbFilterCharacter4.Name = "cbFilterCharacter4"
        Me.cbFilterCharacter4.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterCharacter4.TabIndex = 13
        '
        'cbFilterValue5
        '
        Me.cbFilterValue5.FormattingEnabled = True
        Me.cbFilterValue5.Location = New System.Drawing.Point(345, 172)
        Me.cbFilterValue5.Name = "cbFilterValue5"
        Me.cbFilterValue5.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterValue5.TabIndex = 19
        '
        'cbFilterSymbol5
        '
        Me.cbFilterSymbol5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterSymbol5.FormattingEnabled = True
        Me.cbFilterSymbol5.Items.AddRange(New Object() {"小于", "小于等于", "等于", "不等于", "大于等于", "大于"})
        Me.cbFilterSymbol5.Location = New System.Drawing.Point(218, 172)
        Me.cbFilterSymbol5.Name = "cbFilterSymbol5"
        Me.cbFilterSymbol5.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterSymbol5.TabIndex = 18
        '
        'cbFilterCharacter5
        '
        Me.cbFilterCharacter5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterCharacter5.FormattingEnabled = True
        Me.cbFilterCharacter5.Location = New System.Drawing.Point(91, 172)
        Me.cbFilterCharacter5.Name = "cbFilterCharacter5"
        Me.cbFilterCharacter5.Size = New System.Drawing.Size(121, 20)
        Me.cbFilterCharacter5.TabIndex = 17
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(307, 205)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 20
        Me.btnOK.Text = "确 定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(391, 205)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "取 消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClearFilter
        '
        Me.btnClearFilter.Location = New System.Drawing.Point(22, 205)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(75, 23)
        Me.btnClearFilter.TabIndex = 22
        Me.btnClearFilter.Text = "清空过滤"
        Me.btnClearFilter.UseVisualStyleBackColor = True
        '
        'FilterFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 240)
        Me.Controls.Add(Me.btnClearFilter)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbFilterValue5)
        Me.Controls.Add(Me.cbFilterSymbol5)
        Me.Controls.Add(Me.cbFilterCharacter5)
        Me.Controls.Add(Me.cbFilterValue4)
        Me.Controls.Add(Me.cbFilterSymbol4)
        Me.Controls.Add(Me.cbFilterCharacter4)
        Me.Controls.Add(Me.cbFilterValue3)
        Me.Controls.Add(Me.cbFilterSymbol3)
        Me.Controls.Add(Me.cbFilterCharacter3)
        Me.Controls.Add(Me.cbFilterValue2)
        Me.Controls.Add(Me.cbFilterSymbol2)
        Me.Controls.Add(Me.cbFilterCharacter2)
        Me.Controls.Add(Me.cbFilterValue1)
        Me.Controls.Add(Me.cbFilterSymbol1)
        Me.Controls.Add(Me.cbFilterCharacter1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFilterCondition)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "筛选过滤"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFilterCondition As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbFilterCharacter1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterSymbol1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterValue1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterValue2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterSymbol2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterCharacter2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterValue3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterSymbol3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterCharacter3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterValue4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterSymbol4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterCharacter4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterValue5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterSymbol5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbFilterCharacter5 As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnClearFilter As System.Windows.Forms.Button
End Class
