' Shows a step-by-step picture guide for one of three workflows, chosen by the TypeName passed to
' init before the form loads. The Load handler picks a workflow, sets the button and thumbnail
' images, and makes them children of the large PictureBox1, which shows the current step's
' picture. The shared ImgNum holds the zero-based current step. The back and next buttons, the
' mouse wheel and clicks on a thumbnail all change it, reload the step picture from the Resources
' folder, highlight the matching thumbnail and enable or disable the buttons at either end.
' Dragging on PictureBox1 moves the whole window.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ProjectXmlAndImge
Imports UcResources = GarsaFen.My.Resources.Resources

Public Class ProcessForm
    Public ProcessTypeName As String = ""
    Public TypeName As String = ""
    ''' <summary>
    ''' Directory of the running assembly plus Resources\, ending in a backslash so a file name can
    ''' be appended directly, e.g. ...\Resources\1土建流程.png.
    ''' </summary>
    Public filePath As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\"

    ''' <summary>
    ''' Win32 calls that PictureBox1_MouseDown uses together so that a drag on the picture moves the
    ''' window.
    ''' </summary>
    Public Declare Auto Function ReleaseCapture Lib "user32.dll" Alias "ReleaseCapture" () As Boolean
    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' WM_SYSCOMMAND with SC_MOVE plus HTCAPTION (0xF012 in total) asks Windows to start moving the
    ''' window as if its caption were being dragged.
    ''' </summary>
    Public Const WM_SYSCOMMAND = &H112
    Public Const SC_MOVE = &HF010
    Public Const HTCAPTION = 2

    ''' <summary>
    ''' 判断是土建、钢筋、安装
    ''' </summary>
    ''' <param name="TypeName"></param>
    Public Sub init(ByVal TypeName As String)
        ' Must be called before the form loads, because the Load handler compares this value with
        ' IsTJ, IsGJ and IsAZ. Any other value leaves the form without a workflow.
        Me.TypeName = TypeName
    End Sub

    ''' <summary>
    ''' 大层不闪烁
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim parms As CreateParams = MyBase.CreateParams
            ' 33554432 is 0x02000000, the WS_EX_COMPOSITED extended style, which makes Windows
            ' paint the form and its children together to reduce flicker.
            parms.ExStyle = parms.ExStyle Or 33554432 '双缓冲
            Return parms
        End Get
    End Property

    Private Sub GJMethodFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Routes the wheel to the back and next buttons so that scrolling steps through the guide.
        AddHandler Me.MouseWheel, AddressOf SelectMethodForm_MouseWheel '自己不能实现滚动
        ' ProcessTypeName must be set before the load routine runs, because it is part of every
        ' step image file name.
        If TypeName = "IsTJ" Then
            ProcessTypeName = "土建流程"
            Me.Text = "土建导航"
            TJProcessLoad()
        ElseIf TypeName = "IsGJ" Then
            ProcessTypeName = "钢筋流程"
            Me.Text = "钢筋导航"
            GJProcessLoad()
        ElseIf TypeName = "IsAZ" Then
            ProcessTypeName = "安装流程"
            Me.Text = "安装导航"
            AZProcessLoad()
        End If

    End Sub

    ''' <summary>
    ''' 钢筋流程加载
    ''' </summary>
    Private Sub GJProcessLoad()
        ' Resets the step index, since it is Shared and may still hold the last step of an earlier
        ' instance.
        ImgNum = 0
        Me.DoubleBuffered = True
        ' The first step has no predecessor.
        Button1.Enabled = False
        '获取背景图片及按钮的图片
        Button1.Image = UcResources.back
        Button2.Image = UcResources._next
        Button3.Image = UcResources.close
        PictureBox2.Image = UcResources.line
        PictureBox3.Image = UcResources.logo2BIM
        PictureBox4.Image = UcResources.序列1
        PictureBox5.Image = UcResources.序列2
        PictureBox6.Image = UcResources.序列3
        PictureBox7.Image = UcResources.序列4
        PictureBox8.Image = UcResources.序列5
        PictureBox9.Image = UcResources.序列6
        PictureBox10.Image = UcResources.序列7
        PictureBox11.Image = UcResources.序列8
        PictureBox12.Image = UcResources.序列9
        PictureBox13.Image = UcResources.序列10
        PictureBox14.Image = UcResources.序列11
        PictureBox15.Image = UcResources.序列12
        ' Highlights the first of the twelve thumbnails, PictureBox4 to PictureBox15. In this
        ' workflow the click handlers treat their Tag values directly as step indices 0 to 11.
        PictureBox4.BackColor = Color.DeepSkyBlue
        ' Step image files are numbered from 1, so step index 0 loads file 1 followed by the
        ' workflow name, e.g. 1钢筋流程.png.
        PictureBox1.Image = DecryptClass.Decrypt_Img(filePath & "1" & ProcessTypeName & ".png")
        Label1.TabIndex = 18

        ' Making these controls children of PictureBox1 lets their transparent backgrounds show
        ' the step picture. It is also required because the highlighting loops only visit
        ' PictureBox1.Controls.
        PictureBox1.Controls.Add(Label1)
        PictureBox1.Controls.Add(Button1)
        PictureBox1.Controls.Add(Button2)
        PictureBox1.Controls.Add(Button3)
        PictureBox1.Controls.Add(PictureBox3)
        PictureBox1.Controls.Add(PictureBox2)
        PictureBox1.Controls.Add(PictureBox4)
        PictureBox1.Controls.Add(PictureBox5)
        PictureBox1.Controls.Add(PictureBox6)
        PictureBox1.Controls.Add(PictureBox7)
        PictureBox1.Controls.Add(PictureBox8)
        PictureBox1.Controls.Add(PictureBox9)
        PictureBox1.Controls.Add(PictureBox10)
        PictureBox1.Controls.Add(PictureBox11)
        PictureBox1.Controls.Add(PictureBox12)
        PictureBox1.Controls.Add(PictureBox13)
        PictureBox1.Controls.Add(PictureBox14)
        PictureBox1.Controls.Add(PictureBox15)
    End Sub

    ''' <summary>
    ''' 土建流程加载
    ''' </summary>
    Private Sub TJProcessLoad()

        ImgNum = 0
        Me.DoubleBuffered = True
        Button1.Enabled = False
        '获取背景图片及按钮的图片
        Button1.Image = UcResources.back
        Button2.Image = UcResources._next
        Button3.Image = UcResources.close
        PictureBox2.Image = UcResources.line
        PictureBox3.Image = UcResources.logo2BIM


        ' This workflow has seven steps, so only PictureBox9 to PictureBox15 get step images and
        ' the first five thumbnails are hidden.
        PictureBox9.Image = UcResources.序列1
        PictureBox10.Image = UcResources.序列2
        PictureBox11.Image = UcResources.序列3
        PictureBox12.Image = UcResources.序列4
        PictureBox13.Image = UcResources.序列5
        PictureBox14.Image = UcResources.序列6
        PictureBox15.Image = UcResources.序列7

        PictureBox4.Visible = False
        PictureBox5.Visible = False
        PictureBox6.Visible = False
        PictureBox7.Visible = False
        PictureBox8.Visible = False

        ' The handlers subtract 5 from the Tag of these thumbnails to get step indices 0 to 6.
        PictureBox9.BackColor = Color.DeepSkyBlue

        PictureBox1.Image = DecryptClass.Decrypt_Img(filePath & "1" & ProcessTypeName & ".png")

        ' PictureBox2 to PictureBox8 are not reparented here, so the highlighting loops never
        ' touch them.
        PictureBox1.Controls.Add(Label1)
        PictureBox1.Controls.Add(Button1)
        PictureBox1.Controls.Add(Button2)
        PictureBox1.Controls.Add(Button3)
        PictureBox1.Controls.Add(PictureBox9)
        PictureBox1.Controls.Add(PictureBox10)
        PictureBox1.Controls.Add(PictureBox11)
        PictureBox1.Controls.Add(PictureBox12)
        PictureBox1.Controls.Add(PictureBox13)
        PictureBox1.Controls.Add(PictureBox14)
        PictureBox1.Controls.Add(PictureBox15)
    End Sub
    ''' <summary>
    ''' 安装流程加载
    ''' </summary>
    Private Sub AZProcessLoad()

        ImgNum = 0
        Me.DoubleBuffered = True
        Button1.Enabled = False
        '获取背景图片及按钮的图片
        Button1.Image = UcResources.back
        Button2.Image = UcResources._next
        Button3.Image = UcResources.close
        PictureBox2.Image = UcResources.line
        PictureBox3.Image = UcResources.logo2BIM


        ' Uses the same seven-step layout as TJProcessLoad; only the image files differ, through
        ' ProcessTypeName.
        PictureBox9.Image = UcResources.序列1
        PictureBox10.Image = UcResources.序列2
        PictureBox11.Image = UcResources.序列3
        PictureBox12.Image = UcResources.序列4
        PictureBox13.Image = UcResources.序列5
        PictureBox14.Image = UcResources.序列6
        PictureBox15.Image = UcResources.序列7

        PictureBox4.Visible = False
        PictureBox5.Visible = False
        PictureBox6.Visible = False
        PictureBox7.Visible = False
        PictureBox8.Visible = False

        PictureBox9.BackColor = Color.DeepSkyBlue

        PictureBox1.Image = DecryptClass.Decrypt_Img(filePath & "1" & ProcessTypeName & ".png")

        PictureBox1.Controls.Add(Label1)
        PictureBox1.Controls.Add(Button1)
        PictureBox1.Controls.Add(Button2)
        PictureBox1.Controls.Add(Button3)
        PictureBox1.Controls.Add(PictureBox9)
        PictureBox1.Controls.Add(PictureBox10)
        PictureBox1.Controls.Add(PictureBox11)
        PictureBox1.Controls.Add(PictureBox12)
        PictureBox1.Controls.Add(PictureBox13)
        PictureBox1.Controls.Add(PictureBox14)
        PictureBox1.Controls.Add(PictureBox15)
    End Sub

    '鼠标滚轮
    Private Sub SelectMethodForm_MouseWheel(sender As Object, e As MouseEventArgs)
        ' A delta of zero or less (scrolling down) goes to the next step and a positive delta to
        ' the previous one. PerformClick raises no Click while the button is disabled, so the
        ' wheel stops at the first and last step.
        If Not e.Delta > 0 Then
            Button2.PerformClick()
        Else
            Button1.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Zero-based index of the displayed step. It is Shared, so it belongs to the class rather than
    ''' to one open form.
    ''' </summary>
    Public Shared ImgNum As Integer = 0

#Region "四个事件"
    ''' <summary>
    ''' The back button is only enabled while ImgNum is above 0, so this decrement cannot go below
    ''' the first step.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TypeName = "IsGJ" Then
            ImgNum -= 1
            Button2.Enabled = True
            If ImgNum = 0 Then Button1.Enabled = False
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            ' Highlights only the thumbnail whose Tag equals the new index and clears every other
            ' child. The type check keeps a label or button from being highlighted even when its
            ' Tag converts to the same number.
            For Each Controls As Control In PictureBox1.Controls
                If CInt(Controls.Tag) = ImgNum AndAlso Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.DeepSkyBlue
                Else
                    Controls.BackColor = Color.Transparent
                End If
            Next
        Else
            ' Any TypeName other than IsGJ uses the seven-step numbering, in which a thumbnail Tag
            ' of 5 is step 0.
            ImgNum -= 1
            Button2.Enabled = True
            If ImgNum = 0 Then Button1.Enabled = False
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            For Each Controls As Control In PictureBox1.Controls
                ' For example, going back to ImgNum 2 highlights the thumbnail whose Tag is 7.
                If CInt(Controls.Tag) - 5 = ImgNum AndAlso Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.DeepSkyBlue
                Else
                    Controls.BackColor = Color.Transparent
                End If
            Next
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If TypeName = "IsGJ" Then
            ImgNum += 1
            Button1.Enabled = True
            ' 11 is the last of twelve steps, so disabling the next button here keeps the loaded
            ' files within 1 to 12.
            If ImgNum = 11 Then Button2.Enabled = False
            ' For example, moving from step 3 to step 4 loads file 5 followed by the workflow
            ' name.
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            For Each Controls As Control In PictureBox1.Controls
                If CInt(Controls.Tag) = ImgNum AndAlso Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.DeepSkyBlue
                Else
                    Controls.BackColor = Color.Transparent
                End If
            Next
        Else
            ImgNum += 1
            Button1.Enabled = True
            ' 6 is the last of seven steps, which matches files 1 to 7.
            If ImgNum = 6 Then Button2.Enabled = False
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))

            For Each Controls As Control In PictureBox1.Controls
                If CInt(Controls.Tag) - 5 = ImgNum AndAlso Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.DeepSkyBlue
                Else
                    Controls.BackColor = Color.Transparent
                End If
            Next
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Closing does not reset ImgNum; the next load of a form does that.
        Close()
    End Sub

    ''' <summary>
    ''' Jumps straight to a step. The clicked thumbnail's Tag sets ImgNum, then both buttons are
    ''' re-evaluated, because the jump may land on either end or leave one.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click, PictureBox5.Click, PictureBox6.Click, PictureBox7.Click, PictureBox8.Click, PictureBox9.Click, PictureBox10.Click, PictureBox11.Click, PictureBox12.Click, PictureBox13.Click, PictureBox14.Click, PictureBox15.Click

        If TypeName = "IsGJ" Then
            For Each Controls As Control In PictureBox1.Controls
                If Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.Transparent
                End If
            Next
            ' Every sender this handler is attached to is a PictureBox, so the cast yields the
            ' clicked thumbnail.
            Dim c As PictureBox = TryCast(sender, PictureBox)
            ImgNum = CInt(c.Tag)


            c.BackColor = Color.DeepSkyBlue
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            If ImgNum = 11 Then
                Button2.Enabled = False
            Else
                Button2.Enabled = True
            End If

            If ImgNum = 0 Then
                Button1.Enabled = False
            Else
                Button1.Enabled = True
            End If
        ElseIf TypeName = "IsTJ" Then
            For Each Controls As Control In PictureBox1.Controls
                If Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.Transparent
                End If
            Next
            Dim c As PictureBox = TryCast(sender, PictureBox)


            ' Thumbnail Tags 5 to 11 map to steps 0 to 6; e.g. Tag 9 gives step 4 and loads file
            ' 5.
            ImgNum = CInt(c.Tag) - 5

            c.BackColor = Color.DeepSkyBlue
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            If ImgNum = 6 Then
                Button2.Enabled = False
            Else
                Button2.Enabled = True
            End If

            If ImgNum = 0 Then
                Button1.Enabled = False
            Else
                Button1.Enabled = True
            End If
        ElseIf TypeName = "IsAZ" Then
            For Each Controls As Control In PictureBox1.Controls
                If Controls.GetType().ToString() = "System.Windows.Forms.PictureBox" Then
                    Controls.BackColor = Color.Transparent
                End If
            Next
            Dim c As PictureBox = TryCast(sender, PictureBox)
            ' Uses the same Tag-minus-5 mapping as the IsTJ branch, so the file name differs only
            ' through ProcessTypeName.
            ImgNum = CInt(c.Tag) - 5

            c.BackColor = Color.DeepSkyBlue
            SetStepImage(DecryptClass.Decrypt_Img(filePath & (ImgNum + 1).ToString & ProcessTypeName & ".png"))
            If ImgNum = 6 Then
                Button2.Enabled = False
            Else
                Button2.Enabled = True
            End If

            If ImgNum = 0 Then
                Button1.Enabled = False
            Else
                Button1.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the full path of a PNG in the Resources folder, e.g. the name logo gives
    ''' ...\Resources\logo.png. It does not check that the file exists.
    ''' </summary>
    Public Function Loadgraphy(ByVal name As String) As String
        Dim backRef As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\Resources\" & name & ".png"
        Return backRef
    End Function

    ''' <summary>
    ''' Swaps in the new step picture first and disposes the previous one afterwards, so PictureBox1
    ''' never holds a disposed image and replaced bitmaps are released at once.
    ''' </summary>
    Private Sub SetStepImage(ByVal img As Image)
        Dim old As Image = PictureBox1.Image
        PictureBox1.Image = img
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' Releasing the mouse capture first lets the system move loop take over the drag that
        ' started on PictureBox1.
        ReleaseCapture()
        SendMessage(MyBase.Handle, WM_SYSCOMMAND, SC_MOVE + HTCAPTION, 0)
    End Sub
#End Region

End Class
