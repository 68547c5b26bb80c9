''' <summary>
''' Windows form that, when loaded, creates a WallAndBeamTagEventHandler and an ExternalEvent
''' wrapping it. The button copies doc and the two check-box choices into the handler and raises the
''' event, so Revit runs the tagging later in an API context.
''' </summary>
Public Class WallAndBeamTag
    Public doc As Autodesk.Revit.DB.Document
    Public m_Handler As WallAndBeamTagEventHandler
    Public m_ExEvent As Autodesk.Revit.UI.ExternalEvent

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Dim tagWall As Boolean = False
        Dim tagWidth As Boolean = False
        If CheckEdit1.Checked = True Then tagWall = True
        If CheckEdit2.Checked = True Then tagWidth = True
        m_Handler.doc = doc
        m_Handler.tagWall = tagWall
        m_Handler.tagWidth = tagWidth
        m_ExEvent.Raise()
    End Sub

    Private Sub WallAndBeamTag_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Handler = New WallAndBeamTagEventHandler
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)
    End Sub
End Class
