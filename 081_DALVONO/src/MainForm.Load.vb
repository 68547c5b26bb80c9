Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The component panel (GjControl1) raises SelectClick with the command picked; CptSelect turns it into the
    ''' editing mode of ReckonObj, so it gets ReckonObj and the property panel before the first click.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CptSelect.ReckonObj = ReckonObj
        CptSelect.CtlProper = CtlProper
        AddHandler GjControl1.SelectClick, AddressOf CptSelect.SelectClick
    End Sub
End Class
