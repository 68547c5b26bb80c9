Imports Autodesk.Revit.UI

''' <summary>
''' The window of the floor-cut command (CommandCreate), written from its callers (the command, CutFloorEx): cut a
''' slab by lines drawn in plan (绘线) or by the walls and beams over it (选板; ComboBox1: walls and beams, or beams
''' only). The work runs in CutFloorEx, raised as an external event with its mode.
''' </summary>
Public Class CutFloorForm
    Inherits System.Windows.Forms.Form

    Public ComboBox1 As New ComboBox
    Public m_Handler As CutFloorEx
    Public m_ExEvent As ExternalEvent
    Private WithEvents BtnLines As New Button
    Private WithEvents BtnElems As New Button

    Public Sub New()
        Me.Name = "CutFloorForm"
        Me.Text = "板分割"
        Me.Size = New Size(300, 150)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        ComboBox1.SetBounds(12, 12, 260, 22)
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Items.AddRange(New Object() {"按墙和梁分割", "按梁分割"})
        BtnLines.SetBounds(12, 50, 125, 30) : BtnLines.Text = "绘线分割"
        BtnElems.SetBounds(147, 50, 125, 30) : BtnElems.Text = "选板分割"
        Me.Controls.AddRange(New Control() {ComboBox1, BtnLines, BtnElems})
    End Sub

    Public Sub Init()
        ComboBox1.SelectedIndex = 0
        m_Handler = New CutFloorEx
        m_Handler.cff = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

    Private Sub BtnLines_Click(sender As Object, e As EventArgs) Handles BtnLines.Click
        m_Handler.m_CutModel = "绘线"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnElems_Click(sender As Object, e As EventArgs) Handles BtnElems.Click
        m_Handler.m_CutModel = "选板"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>The command opens the window only while none is registered: closing it frees the command.</summary>
    Private Sub CutFloorForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If FuncIxreVik.PubModule.m_Handler.m_Form Is Me Then FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub
End Class
