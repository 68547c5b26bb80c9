' Passes this form's options to a SetColumnEx handler and runs it through an ExternalEvent, so the
' work happens when Revit next services the event. init must run before any button is clicked.
' Closing the form calls RestoreData on the handler held in PubModule.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports FuncIxreVik

Public Class SetColumnZsForm
    Public m_Handler As SetColumnEx
    Public m_ExEvent As ExternalEvent
    Sub init()
        m_Handler = New SetColumnEx
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        m_Handler.bDelete = CheckBox3.Checked
        ' An empty text box falls back to the default text "柱面".
        If TextBox1.Text = Nothing OrElse TextBox1.Text = "" Then
            m_Handler.HZ = "柱面"
        Else
            m_Handler.HZ = TextBox1.Text
        End If
        m_Handler.form = Me
        ' This is the only setting that differs from Button2, which sets bPick to False.
        m_Handler.bPick = True
        m_ExEvent.Raise()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_Handler.bDelete = CheckBox3.Checked
        If TextBox1.Text = Nothing OrElse TextBox1.Text = "" Then
            m_Handler.HZ = "柱面"
        Else
            m_Handler.HZ = TextBox1.Text
        End If
        m_Handler.form = Me
        m_Handler.bPick = False
        m_ExEvent.Raise()
    End Sub

    Private Sub SetColumnZsForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        PubModule.m_Handler.RestoreData()
    End Sub


End Class
