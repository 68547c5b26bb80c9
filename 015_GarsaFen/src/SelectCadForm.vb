Imports Autodesk.Revit.DB

''' <summary>
''' Chooses one of the linked CAD drawings of the active level (AutoFloorEx, CAD placement), written from that
''' caller: Init lists the drawings, OK gives the chosen drawing's id in m_selectId.
''' </summary>
Public Class SelectCadForm
    Inherits System.Windows.Forms.Form

    Public m_selectId As String = ""
    Public ListBox1 As New ListBox
    Private m_Ids As New List(Of ElementId)
    Private WithEvents BtnOk As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        Me.Name = "SelectCadForm"
        Me.Text = "选择CAD图纸"
        Me.Size = New Size(320, 300)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ListBox1.SetBounds(10, 10, 285, 200)
        BtnOk.SetBounds(130, 220, 75, 28) : BtnOk.Text = "确定"
        BtnCancel.SetBounds(215, 220, 75, 28) : BtnCancel.Text = "取消"
        Me.Controls.AddRange(New Control() {ListBox1, BtnOk, BtnCancel})
        Me.AcceptButton = BtnOk
        Me.CancelButton = BtnCancel
    End Sub

    ''' <summary>
    ''' Lists each drawing by its name; the first one is selected.
    ''' </summary>
    Public Sub Init(ByVal cads As List(Of Element), ByVal doc As Document)
        ListBox1.Items.Clear()
        m_Ids.Clear()
        For Each cad As Element In cads
            Dim name As String = cad.Name
            Dim tp As Element = doc.GetElement(cad.GetTypeId())
            If tp IsNot Nothing Then name = tp.Name
            ListBox1.Items.Add(name)
            m_Ids.Add(cad.Id)
        Next
        If ListBox1.Items.Count > 0 Then ListBox1.SelectedIndex = 0
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        If ListBox1.SelectedIndex < 0 Then
            MsgBox("请选择CAD图纸！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        m_selectId = m_Ids(ListBox1.SelectedIndex).IntegerValue.ToString
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
