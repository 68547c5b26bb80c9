Imports MxDrawXLib
Imports AxMxDrawXLib

' ShowGraphyForm (absent from the tree), the test display that ShowGraphyTest.ShowObjs opens: the entities of the list
' (copies) drawn in a drawing control of their own, zoomed to fit. Items that are no entity are left out.
Public Class ShowGraphyForm
    Inherits Form

    Public mIList As IList
    Private ReadOnly mxDraw As New AxMxDrawX With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "ShowGraphy"
        ClientSize = New Size(800, 600)
        Controls.Add(mxDraw)
    End Sub

    Private Sub ShowGraphyForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If mIList Is Nothing Then Exit Sub
        For Each item As Object In mIList
            Dim ent As MxDrawEntity = TryCast(item, MxDrawEntity)
            If ent IsNot Nothing Then mxDraw.DrawEntity(ent.Clone())
        Next
        mxDraw.ZoomAll()
    End Sub
End Class
