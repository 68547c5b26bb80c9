' Hint box showing a step's text; GuidWin uses the Width and Height set here to place it.
Imports System.Windows.Controls

Public Class HintUC
    Public Sub New(xh As String, content As String, Optional width As Integer = 320, Optional height As Integer = 160)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Width = width
        Me.Height = height
        tb_nr.Text = content
    End Sub
End Class
