''' <summary>
''' A WinForms user control that shows one family's preview image and name, with a load button, a
''' create button and a details link. Init only stores its values; the Load handler then copies them
''' into the picture box, label and button enabled state. Clicking load raises DownLoadEvent with
''' the parent id, file name and the control itself, then swaps the load button for the create
''' button, which raises CreateElemEvent. ImageItem holds the same name, bitmap and load flag.
''' </summary>
Public Class UserCtrlFamilyShow
    Dim IsLoad As Boolean = True


    Dim bmp As Bitmap
    Public familyName As String = ""
    Dim ParentId As String = ""
    Dim m_Handler As LoadFamilyEx
    Dim m_ExEvent As Autodesk.Revit.UI.ExternalEvent

    Public Property CurrTreeNode As TreeNode
    Public Event DownLoadEvent(ParentId As String, filename As String, userctl As UserCtrlFamilyShow)
    Public Event CreateElemEvent(filename As String)

    Public Event DetailsEvent(ParentId As String, filename As String, userctl As UserCtrlFamilyShow)

    ''' <summary>
    ''' Call before the control loads, since only the Load handler pushes these values to the
    ''' screen.
    ''' </summary>
    Public Sub Init(IsLoad As Boolean, bmp As Bitmap, familyName As String, ParentId As String)
        Me.IsLoad = IsLoad
        Me.bmp = bmp
        Me.familyName = familyName
        Me.ParentId = ParentId
    End Sub
    ''' <summary>
    ''' 设置可以或不可以编辑
    ''' </summary>
    ''' <param name="IsEnble"></param>
    Public Sub SetEnble(IsEnble As Boolean)
        Me.BtnLoad.Enabled = IsEnble
        Me.PictureBox1.Enabled = IsEnble
    End Sub
    Private Sub BtnLoad_Click(sender As Object, e As EventArgs) Handles BtnLoad.Click
        RaiseEvent DownLoadEvent(ParentId, familyName, Me)
        ' The swap is one-way, since nothing in this class shows BtnLoad again.
        BtnLoad.Visible = False
        Btn_Create.Visible = True


    End Sub
    Public Function GetParentId() As String
        Return ParentId
    End Function
    Private Sub UserCtrlFamilyShow_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.PictureBox1.Image = bmp
        ' Only the label drops ".rfa", so "Door.rfa" shows as "Door" while the raised events still
        ' pass the full name.
        Me.LabFamilyName.Text = familyName.Replace(".rfa", "")
        Me.PictureBox1.Enabled = IsLoad
        Me.BtnLoad.Enabled = IsLoad
    End Sub
    Public Sub SetBackColor(isselect As Boolean)
        If isselect = True Then
            Me.BtnLoad.BackColor = SystemColors.Highlight
        Else
            Me.BtnLoad.BackColor = SystemColors.Control
        End If
    End Sub
    Private Sub Btn_Create_Click(sender As Object, e As EventArgs) Handles Btn_Create.Click
        RaiseEvent CreateElemEvent(Me.familyName)
    End Sub

    Private Sub lklbDetails_Click(sender As Object, e As EventArgs) Handles lklbDetails.Click
        RaiseEvent DetailsEvent(ParentId, familyName, Me)
    End Sub
End Class

Public Class ImageItem
    Private ReadOnly _FamilyName As String
    Private ReadOnly _bmp As Bitmap
    Private ReadOnly _IsLoad As Boolean
    Public ReadOnly Property IsLoad As Boolean
        Get
            Return _IsLoad
        End Get
    End Property
    Public ReadOnly Property FamilyName As String
        Get
            Return _FamilyName
        End Get
    End Property
    Public ReadOnly Property bmp As Bitmap
        Get
            Return _bmp
        End Get
    End Property

    ''' <summary>
    ''' All three values are fixed here, and the properties only read them.
    ''' </summary>
    Public Sub New(name As String, image As Bitmap, loadItem As Boolean)
        _FamilyName = name
        _bmp = image
        _IsLoad = loadItem
    End Sub


End Class
