''' <summary>
''' Shows a family's preview image and name, with its picture and load button enabled according to
''' IsLoad. Init must run before Load, because Load copies those values into the controls. Clicking
''' load raises DownLoadEvent, hides that button and reveals the create button, which raises
''' CreateElemEvent with the same familyName.
''' </summary>
Public Class FamilyShow
    Public Event DownLoadEvent(ByVal filename As String)
    Public Event CreateElemEvent(ByVal filename As String)
    Private IsLoad As Boolean = True
    Private fn As String = ""
    Public familyName As String = ""
    Public Sub Init(ByVal IsLoad As Boolean, ByVal fn As String, ByVal familyName As String)
        Me.IsLoad = IsLoad
        Me.fn = fn
        Me.familyName = familyName
    End Sub

    Private Sub BtnLoad_Click(sender As Object, e As EventArgs) Handles BtnLoad.Click
        RaiseEvent DownLoadEvent(familyName)
        BtnLoad.Visible = False
        Btn_Create.Visible = True
    End Sub

    Private Sub Btn_Create_Click(sender As Object, e As EventArgs) Handles Btn_Create.Click

        RaiseEvent CreateElemEvent(familyName)

    End Sub

    Private Sub FamilyShow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PictureBox1.ImageLocation = fn
        LabFamilyName.Text = familyName
        PictureBox1.Enabled = IsLoad
        BtnLoad.Enabled = IsLoad
    End Sub
End Class
