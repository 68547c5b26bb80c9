' A Revit dialog that gathers tag options for pipes, cables, ducts and pipe accessories, then
' hands the tagging work to a Revit external event. On load it creates one handler, gives it a
' reference to this form and registers it. Each tag button checks that its own group has at least
' one ticked box, then raises that same event. Closing the form disposes the event.
Imports Autodesk.Revit.UI

Public Class PipeTagCreateFrm
    ''' <summary>
    ''' Stays Nothing until Load runs and becomes Nothing again after FormClosed, so the buttons
    ''' test it before raising.
    ''' </summary>
    Dim m_externalEvent As ExternalEvent = Nothing
    Dim m_CommandEvent As NewCommandEventCreateTag

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PipeTagCreateFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_CommandEvent = New NewCommandEventCreateTag
        m_CommandEvent.frm = Me
        ' Revit runs the handler later, inside a valid API context, not during the click itself.
        m_externalEvent = ExternalEvent.Create(m_CommandEvent)
    End Sub

    Private Sub PipeTagCreateFrm_FormClosed(sender As Object, e As EventArgs) Handles MyBase.FormClosed
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Dispose()
            m_externalEvent = Nothing
        End If
    End Sub

    Private Sub btn_PickboxTag_Click(sender As Object, e As EventArgs) Handles btn_PickboxTag.Click
        ' Only this group's boxes count. With all five pipe boxes clear, the notice is shown and
        ' no event is raised; a ticked duct box does not enable this button.
        If Not cb_PipeSysType.Checked AndAlso Not cb_PipeSize.Checked AndAlso Not cb_PipeLevel.Checked AndAlso Not cb_VerPipeSize.Checked AndAlso Not cb_VerPipeSysType.Checked Then
            MsgBox("未选择标注参数，请选择标注参数！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        If m_externalEvent IsNot Nothing Then
            ' All four buttons raise this one event, and nothing here passes which button was
            ' pressed.
            m_externalEvent.Raise()
        End If
    End Sub

    Private Sub btn_CablePickboxTag_Click(sender As Object, e As EventArgs) Handles btn_CablePickboxTag.Click
        If Not cb_CableSysType.Checked AndAlso Not cb_CableType.Checked AndAlso Not cb_CableSize.Checked AndAlso Not cb_CableLevel.Checked AndAlso Not cb_CableVerSysType.Checked AndAlso Not cb_CableVerType.Checked AndAlso Not cb_CableVerSize.Checked Then
            MsgBox("未选择标注参数，请选择标注参数！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
    End Sub

    Private Sub Btn_Duct_Click(sender As Object, e As EventArgs) Handles Btn_Duct.Click
        If Not cb_DuctSysType.Checked AndAlso Not cb_DuctSize.Checked AndAlso Not cb_DuctLevel.Checked AndAlso Not cb_DuctVerSize.Checked AndAlso Not cb_DuctVerSysType.Checked Then
            MsgBox("未选择标注参数，请选择标注参数！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
    End Sub

    Private Sub Btn_PipeAce_Click(sender As Object, e As EventArgs) Handles Btn_PipeAce.Click
        ' This group checks four boxes, not five.
        If Not cb_PipeAceSysType.Checked AndAlso Not cb_PipeAceSize.Checked AndAlso Not cb_PipeAceVerSize.Checked AndAlso Not cb_PipeAceVerSysType.Checked Then
            MsgBox("未选择标注参数，请选择标注参数！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
    End Sub
End Class
