' A WinForms user control shows one family as a picture, a name label and buttons, and reports
' clicks to its host through events instead of acting on them itself. The host calls Init before
' the control loads, because the Load handler copies the stored bitmap, name and enable flag into
' the controls. The download, reload, create and detail clicks raise events that carry the stored
' id, save path and this control.
Imports System.ComponentModel

Public Class UCtlFamilyInfoItem
    Dim IsLoad As Boolean = True
    Dim bmp As Bitmap
    Public familyName As String = ""
    Public savePath As String = ""
    ''' <summary>
    ''' The host assigns this, since Init does not; the detail link passes whatever it holds.
    ''' </summary>
    Public m_data As FENLALIO.Model.FiveDAPIModel.FamilyLibraryFileInfo
    Public isReload As Boolean
    Public category As String
    Private Property Id As String = ""
    Public Event DownLoadEvent(ByVal Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
    Public Event LayoutFamilyEvent(ByVal Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
    Public Event ShowDetailPanel(ByVal data As FENLALIO.Model.FiveDAPIModel.FamilyLibraryFileInfo, map As Bitmap)
    Public Event ArrangeElemEvent(filename As String)
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Init only stores values, so a call made after Load leaves the picture and label unchanged.
    ''' </summary>
    Public Sub Init(ByVal IsLoad As Boolean, bmp As Bitmap, familyName As String, ByVal id As String, ByVal savePath As String)
        Me.IsLoad = IsLoad
        Me.bmp = bmp
        Me.familyName = familyName
        Me.Id = id
        Me.savePath = savePath
    End Sub

    Public Sub SetEnble(IsEnble As Boolean)
        BtnLoad.Enabled = IsEnble
        PictureBox1.Enabled = IsEnble
    End Sub
    ''' <summary>
    ''' IsShowBtnLoad(True) shows create and reload and hides download, which is the reverse of
    ''' ShowLoad(True).
    ''' </summary>
    Public Sub IsShowBtnLoad(IsEnble As Boolean)
        BtnLoad.Visible = Not IsEnble
        Btn_Create.Visible = IsEnble
        Button1.Visible = IsEnble
    End Sub

    Private Sub BtnLoad_Click(sender As Object, e As EventArgs) Handles BtnLoad.Click
        RaiseEvent DownLoadEvent(Id, savePath, Me)
    End Sub

    Public Sub ShowLoad(b As Boolean)
        BtnLoad.Visible = b
        Btn_Create.Visible = Not b
        Button1.Visible = Not b
    End Sub

    Public Function GetId() As String
        Return Id
    End Function

    Private Sub UserCtrlFamilyShow_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        PictureBox1.Image = bmp
        ' For example, "Chair.png" shows as "Chair". Every ".png" in the name is removed, not only
        ' a trailing one.
        LabFamilyName.Text = familyName.Replace(".png", "")
        PictureBox1.Enabled = IsLoad
    End Sub

    Public Sub SetBackColor(isselect As Boolean)
        If isselect Then
            BtnLoad.BackColor = SystemColors.Highlight
        Else
            BtnLoad.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub Btn_Create_Click(sender As Object, e As EventArgs) Handles Btn_Create.Click
        ' The arrange event is raised before the layout event, so its handlers run first.
        RaiseEvent ArrangeElemEvent(familyName)
        RaiseEvent LayoutFamilyEvent(Id, savePath, Me)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        RaiseEvent ShowDetailPanel(m_data, bmp)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Nothing here sets this back to False, so later BtnLoad downloads still see True unless
        ' the host resets it.
        isReload = True
        RaiseEvent DownLoadEvent(Id, savePath, Me)
    End Sub
End Class
