Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

''' <summary>
''' The options dialog of BeamToColumn and WallToColumn (Command.vb), written from those callers: what to join
''' (walls, beams, both, all: CheckBox1..3; the wall command joins walls only), the largest distance from the
''' column in mm (m_Range, shared), and whether columns are picked (m_BtIndex 1) or taken from chosen levels
''' (m_BtIndex 2, m_selectLevels).
''' </summary>
Public Class BeamToColumnForm
    Inherits System.Windows.Forms.Form

    ''' <summary>离柱最大范围(mm)</summary>
    Public Shared m_Range As Double = 500
    Public m_BtIndex As Integer = 1
    Public m_selectLevels As New List(Of Level)
    Private m_doc As Document
    Private m_Mode As String = ""

    Public CheckBox1 As New CheckBox
    Public CheckBox2 As New CheckBox
    Public CheckBox3 As New CheckBox
    Public TextBox1 As New TextBox
    Public RadioButton1 As New RadioButton
    Public RadioButton2 As New RadioButton
    Private WithEvents BtnOk As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        Me.Name = "BeamToColumnForm"
        Me.Text = "梁在柱内相交"
        Me.Size = New Size(320, 230)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        CheckBox1.SetBounds(12, 12, 80, 22) : CheckBox1.Text = "墙"
        CheckBox2.SetBounds(100, 12, 80, 22) : CheckBox2.Text = "梁"
        CheckBox3.SetBounds(188, 12, 100, 22) : CheckBox3.Text = "全部"
        CheckBox2.Checked = True
        Dim lbl As New Label
        lbl.SetBounds(12, 46, 130, 22) : lbl.Text = "离柱最大值(mm)"
        TextBox1.SetBounds(150, 44, 130, 22)
        RadioButton1.SetBounds(12, 80, 130, 22) : RadioButton1.Text = "选择柱"
        RadioButton2.SetBounds(150, 80, 130, 22) : RadioButton2.Text = "按楼层"
        RadioButton1.Checked = True
        BtnOk.SetBounds(110, 140, 80, 28) : BtnOk.Text = "确定"
        BtnCancel.SetBounds(200, 140, 80, 28) : BtnCancel.Text = "取消"
        Me.Controls.AddRange(New Control() {CheckBox1, CheckBox2, CheckBox3, lbl, TextBox1, RadioButton1, RadioButton2, BtnOk, BtnCancel})
        Me.AcceptButton = BtnOk
        Me.CancelButton = BtnCancel
    End Sub

    ''' <summary>
    ''' mode "Wall" is the wall command: walls only, so the check boxes are hidden.
    ''' </summary>
    Public Sub Init(ByVal commandData As ExternalCommandData, ByVal doc As Document, ByVal mode As String)
        m_doc = doc
        m_Mode = mode
        TextBox1.Text = m_Range.ToString
        If mode = "Wall" Then
            Me.Text = "墙在柱内相交"
            CheckBox1.Visible = False
            CheckBox2.Visible = False
            CheckBox3.Visible = False
        End If
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        Dim range As Double
        If Not Double.TryParse(TextBox1.Text, range) OrElse range <= 0 Then
            MsgBox("请输入正确的离柱最大值！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        If m_Mode <> "Wall" AndAlso Not (CheckBox1.Checked OrElse CheckBox2.Checked OrElse CheckBox3.Checked) Then
            MsgBox("请选择构件！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        m_Range = range
        m_selectLevels.Clear()
        If RadioButton2.Checked Then
            ' The levels come from SelectLevelForm; cancelling it keeps this dialog open.
            Dim sf As New SelectLevelForm
            sf.Init(RevitFloorClass.GetFloorLevels(m_doc), m_doc)
            If sf.ShowDialog() <> DialogResult.OK Then Return
            m_selectLevels.AddRange(sf.m_CheckLevels)
            m_BtIndex = 2
        Else
            m_BtIndex = 1
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
