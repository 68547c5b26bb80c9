Imports Autodesk.Revit.UI

''' <summary>
''' 管线对齐 (AZAlignment): the user chooses what of the runs lines up (top, centre or bottom) and presses 对齐, which
''' raises the command's external event (ExecuteEventLevelAlig) to pick and move the runs.
''' </summary>
Public Class AligFrm
    ''' <summary>
    ''' What the runs line up by: 0 top, 1 centre, 2 bottom; read by ExecuteEventLevelAlig.
    ''' </summary>
    Public Shared AligMode As Integer = 1
    Public eventHandler As ExternalEvent
    Private uiApp As UIApplication

    Public Sub AligFrmInit(ByVal revit As UIApplication)
        uiApp = revit
        rbCenter.Checked = True
    End Sub

    Private Sub btnAlign_Click(sender As Object, e As EventArgs) Handles btnAlign.Click
        AligMode = If(rbTop.Checked, 0, If(rbBottom.Checked, 2, 1))
        eventHandler.Raise()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
