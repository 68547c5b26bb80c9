''' <summary>
''' Lets the user pick one of three styles, wall (1), axes (2) or pole (3), by storing the number in
''' the shared SetMCDClass.Style and calling SetInitState on the object given to SetInit. The
''' disabled button marks the current choice, and Load restores that marking from the stored style,
''' so the choice persists across dialog instances.
''' </summary>
Public Class Doordlg

    ''' <summary>
    ''' Set through SetInit; it must be set before any style button is clicked, since each click
    ''' handler calls Obj.SetInitState.
    ''' </summary>
    Dim Obj As SetMCDClass
    Public Sub SetInit(ByVal reObj As SetMCDClass)
        Obj = reObj
    End Sub

    Private Sub Btnleft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnWall.Click
        BtnWall.Enabled = False
        BtnPole.Enabled = True
        BtnAxes.Enabled = True
        Obj.SetInitState()
        SetMCDClass.Style = 1
    End Sub
    Private Sub BtnMid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAxes.Click
        BtnWall.Enabled = True
        BtnPole.Enabled = True
        BtnAxes.Enabled = False
        SetMCDClass.Style = 2
        Obj.SetInitState()

    End Sub
    Private Sub BtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPole.Click
        BtnWall.Enabled = True
        BtnPole.Enabled = False
        BtnAxes.Enabled = True
        SetMCDClass.Style = 3
        Obj.SetInitState()

    End Sub

    Private Sub Doordlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rectScreen As New Rectangle()
        rectScreen = SystemInformation.WorkingArea
        ' Docks the dialog to the bottom-right corner of the working area; for example, a right
        ' edge of 1920 and a width of 300 give a Left of 1620.
        Me.Left = rectScreen.Right - Me.Size.Width
        Me.Top = rectScreen.Bottom - Me.Size.Height
        If SetMCDClass.Style = 1 Then
            BtnWall.Enabled = False
            BtnPole.Enabled = True
            BtnAxes.Enabled = True
            SetMCDClass.Style = 1
        ElseIf SetMCDClass.Style = 2 Then
            BtnWall.Enabled = True
            BtnPole.Enabled = True
            BtnAxes.Enabled = False
            SetMCDClass.Style = 2
        Else
            BtnWall.Enabled = True
            BtnPole.Enabled = False
            BtnAxes.Enabled = True
            SetMCDClass.Style = 3
        End If
    End Sub
End Class
