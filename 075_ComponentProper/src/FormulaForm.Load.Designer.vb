Partial Class FormulaForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextWrong As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents BtnRightZ As System.Windows.Forms.Button
    Friend WithEvents BtnLeftZ As System.Windows.Forms.Button
    Friend WithEvents BtnReduction As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsRight As System.Windows.Forms.Button
    Friend WithEvents BtnBracketsLeft As System.Windows.Forms.Button
    Friend WithEvents BtnDivide As System.Windows.Forms.Button
    Friend WithEvents BtnMultiply As System.Windows.Forms.Button
    Friend WithEvents BtnSqrt As System.Windows.Forms.Button
    Friend WithEvents BtnCot As System.Windows.Forms.Button
    Friend WithEvents BtnTan As System.Windows.Forms.Button
    Friend WithEvents BtnCos As System.Windows.Forms.Button
    Friend WithEvents BtnSin As System.Windows.Forms.Button
    Friend WithEvents BtnDellte As System.Windows.Forms.Button
    Friend WithEvents grdQdDe As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents down As System.Windows.Forms.Button
    Friend WithEvents up As System.Windows.Forms.Button
    Friend WithEvents GrdGjName As System.Windows.Forms.DataGridView
    Friend WithEvents del As System.Windows.Forms.Button
    Friend WithEvents add As System.Windows.Forms.Button
    Friend WithEvents BtnToEidt As System.Windows.Forms.Button
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents ButQdDeFrom As Button
End Class
