' Lets the user pick a stair reinforcement layout from two tabbed grids of preview images, edit
' that layout's parameters in controls laid over the enlarged image, and store them against a
' Revit element. Selecting a grid cell drives ShowImagePanel. It loads the image, reads the step's
' parameter nodes from the XML collection and places one control per node at coordinates scaled
' from the image's reference size. Each control's Tag is its position in the panel's control list,
' which the Enter/Tab navigation relies on. Leaving a box validates it by regular expression, and
' OK rewrites the element's stored parameters plus the chosen step and tab. Through the interface
' methods the form is either shown modally for editing or used only to build a read-only panel of
' labels.
Imports system.Xml
Imports System.Drawing
Imports system.Windows.Forms
Imports RebarEngine
Imports CadLib
Imports RebarFunc
Imports GraphicsMathLib
Imports RegexLib

Public Class StepForm
    Implements RebarEngine.IBExcutePro, RebarEngine.IFExcutePro

    ''' <summary>
    ''' Step names double as image file base names in each gallery folder and as keys into the XML
    ''' parameter collection; an index i into this array maps to grid row i \ 2, column i Mod 2.
    ''' </summary>
    Public StepArr() As String = {"01底筋（贯通90底弯段）", "02顶筋（贯通90顶弯段）", _
                                           "03面筋一（踢面筋）", "04面筋二（加强筋）", "05面筋三（平面筋）", _
                                            "06支座（顶支座筋）", "07支座（底支座筋）", "08延伸筋（延伸筋）", "09弯长（180底弯段）", _
                                            "10弯长（180顶弯段）", "11弯长（斜弯长）", "12弯长（休息平台）"}
    ''' <summary>
    ''' Step list for the second tab, the first five names of StepArr, so its grid has three rows
    ''' and one blank padding cell.
    ''' </summary>
    Public StepArr1() As String = {"01底筋（贯通90底弯段）", "02顶筋（贯通90顶弯段）", _
                       "03面筋一（踢面筋）", "04面筋二（加强筋）", "05面筋三（平面筋）"}
    ''' <summary>
    ''' Gallery folders indexed by tab: entry 0 feeds StepGridView, entry 1 feeds StepGridView1, and
    ''' LoadStepBmp uses the same tab index.
    ''' </summary>
    Private pathArr() As String = {RebarEngine.PubModule.CalDoc.SysPath & "\Config\图片\图库一\", RebarEngine.PubModule.CalDoc.SysPath & "\Config\图片\图库二\"}
    ''' <summary>
    ''' Image currently painted in ImagePanel; ShowImagePanel replaces it and disposes the previous
    ''' one only after the field points at the new image.
    ''' </summary>
    Private stepBmp As Bitmap = Nothing
    ''' <summary>
    ''' Element whose Id.IntegerValue keys every stored parameter read or written here; it must be
    ''' set before a saved step is shown or anything is saved.
    ''' </summary>
    Public curEle As Autodesk.Revit.DB.Element = Nothing
    ''' <summary>
    ''' Saved tab and step name; ShowImagePanel loads stored values only when the shown tab and step
    ''' equal these, and SaveStepInfo rewrites them.
    ''' </summary>
    Public SelectTab As Integer = 0
    Public SelectStep As String = "01底筋（贯通90底弯段）"

    ''' <summary>
    ''' When set, replaces the panel's own width and height in the text-size and position scaling,
    ''' and makes TextLeave and ComboBoxLeave write accepted values to storage at once.
    ''' </summary>
    Public panelSize() As Integer = Nothing
    ''' <summary>
    ''' True builds editable text boxes and combo boxes; False builds plain labels, as GetControl
    ''' does.
    ''' </summary>
    Public isAddExEvent As Boolean = True
    ''' <summary>
    ''' Nested collection keyed first by the selected tab page's Tag and then by step name, each
    ''' entry holding that step's parameter items.
    ''' </summary>
    Private stepParaCol As Collection = Nothing
    ''' <summary>
    ''' Last chosen index per tab, slot 0 into StepArr and slot 1 into StepArr1; updated whenever a
    ''' grid's current cell changes and used to restore the selection on tab switch, resize and
    ''' save.
    ''' </summary>
    Public PreCellIndex(1) As Integer

    ''' <summary>
    ''' Size of a sample string in the current panel font; it sizes each text box and label and sets
    ''' how far above its anchor a box is placed.
    ''' </summary>
    Private formSize As Size '窗体的尺寸
    ''' <summary>
    ''' Text a box held when it gained focus, put back when TextLeave rejects the new input.
    ''' </summary>
    Private preValue As String = "" '输入框内前字符

    ''' <summary>
    ''' Tag of the control last clicked, or -1 after a successful leave, so a second click in the
    ''' same control does not redo the select-all or clearing.
    ''' </summary>
    Private selectTxtIndex As Integer = -1
    ''' <summary>
    ''' Only one hover tooltip is kept; the previous one is disposed before a new one is made.
    ''' </summary>
    Private m_toolTip As ToolTip = Nothing

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub StepForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Gjgf As String = SqlRebarData.GetGJGF()
        ' The first tab's caption depends on whether the returned text contains this substring.
        If Gjgf.Contains("结构规范") Then
            TabPage1.Text = "配筋(中心)"
        Else
            TabPage1.Text = "配筋工况"
        End If
        LoadStairStep()
    End Sub

    ''' <summary>
    ''' Fills both grids, picks the saved tab and cell, and through the cell change triggers the
    ''' first panel build; GetControl calls it directly because that form is never shown and Load
    ''' never fires.
    ''' </summary>
    Public Sub LoadStairStep()
        '初始化窗体排版
        formSize = New Size(70, 14)
        StepGridView.RowCount = 3
        '加载数据
        stepParaCol = XmlRebarData.LoadStairStepXML()
        LoadGridView(StepGridView, pathArr(0), 0)
        LoadGridView(StepGridView1, pathArr(1), 1)
        ' Changing the tab can raise SelectedIndexChanged, which selects the remembered cell of
        ' that tab.
        TabControl1.SelectedIndex = SelectTab
        Dim curGridView As DataGridView = Nothing
        Dim curCellIndex As Integer = 0
        If SelectTab = 0 Then
            curGridView = StepGridView
            ' The saved step name must be in the chosen tab's list; its index is both the cell to
            ' select and the remembered selection.
            curCellIndex = Array.IndexOf(StepArr, SelectStep)
            PreCellIndex(0) = Array.IndexOf(StepArr, SelectStep)
        Else
            curGridView = StepGridView1
            curCellIndex = Array.IndexOf(StepArr1, SelectStep)
            PreCellIndex(1) = Array.IndexOf(StepArr1, SelectStep)
        End If
        ' Setting the cell raises CurrentCellChanged, which builds the panel for this step.
        SetSelectGridCell(curGridView, curCellIndex)


    End Sub
    'style，表示对应哪一个TabPage
    Private Sub LoadGridView(ByVal GridView As DataGridView, ByVal pathWay As String, ByVal style As Integer)
        ' Lays the images out two per row: each odd i flushes the pending pair into a new row, and
        ' an odd-length list ends with its last image beside a blank 200x160 bitmap. StepArr (12
        ' names) gives 6 rows; StepArr1 (5 names) gives 3 rows, with i = 4 taking the ElseIf
        ' branch.
        GridView.Rows.Clear()
        Dim method() As String = Nothing
        If style = 0 Then
            method = StepArr
        Else
            method = StepArr1
        End If

        Dim RowIndex As Integer = 0
        ' One-based collections holding at most the current pair, so items 1 and 2 are the left
        ' and right cell.
        Dim stepBmpList As New Collection
        Dim stepList As New Collection
        For i As Integer = 0 To method.Count - 1
            Dim stepName As String = method(i)
            Dim stepPath As String = pathWay & stepName & ".jpg"
            Dim stepImage As New Bitmap(200, 160)
            ' A missing image file makes Image.FromFile throw, so every listed name needs a .jpg
            ' in the gallery folder.
            stepImage = Image.FromFile(stepPath)
            stepBmpList.Add(stepImage)
            stepList.Add(stepName)
            If i Mod 2 = 1 Then
                If i = 0 Then Continue For
                GridView.Rows.Add()
                GridView.Rows(RowIndex).Height = 168
                GridView.Rows(RowIndex).Cells(0).Value = stepBmpList(1)
                ' The Tag holds the step name; the CurrentCellChanged handlers read it back to
                ' find the image, the XML entry and the index.
                GridView.Rows(RowIndex).Cells(0).Tag = stepList(1).ToString
                GridView.Rows(RowIndex).Cells(0).ToolTipText = stepList(1).ToString & "示意图 "
                GridView.Rows(RowIndex).Cells(1).Value = stepBmpList(2)
                GridView.Rows(RowIndex).Cells(1).Tag = stepList(2).ToString
                GridView.Rows(RowIndex).Cells(1).ToolTipText = stepList(2).ToString & "示意图 "
                stepBmpList = New Collection
                stepList = New Collection
                RowIndex += 1
            ElseIf i = method.Count - 1 Then
                GridView.Rows.Add()
                GridView.Rows(RowIndex).Height = 168
                ' Here the collection holds one image, so the loop runs once and adds the padding
                ' image and an empty name.
                For k As Integer = stepBmpList.Count To 1
                    stepImage = New Bitmap(200, 160)
                    stepBmpList.Add(stepImage)
                    stepList.Add("")
                Next
                GridView.Rows(RowIndex).Cells(0).Value = stepBmpList(1)
                GridView.Rows(RowIndex).Cells(0).Tag = stepList(1).ToString
                GridView.Rows(RowIndex).Cells(0).ToolTipText = stepList(1).ToString & "示意图 "
                ' The padding cell gets no Tag, so selecting it is ignored by the
                ' CurrentCellChanged handlers.
                GridView.Rows(RowIndex).Cells(1).Value = stepBmpList(2)
            End If
        Next
    End Sub



    Private Sub StepGridView_CurrentCellChanged(sender As Object, e As EventArgs) Handles StepGridView.CurrentCellChanged
        If Me.StepGridView.CurrentCell Is Nothing Then Exit Sub
        ' Cells without a Tag, such as the padding cell, do not change the panel.
        If Me.StepGridView.CurrentCell.Tag Is Nothing Then Exit Sub
        ShowImagePanel(0, Me.StepGridView.CurrentCell.Tag.ToString)
        ' Remembers the selection for this tab so tab switches, resizing and saving use it.
        PreCellIndex(0) = Array.IndexOf(StepArr, Me.StepGridView.CurrentCell.Tag.ToString)
    End Sub

    Private Sub StepGridView1_CurrentCellChanged(sender As Object, e As EventArgs) Handles StepGridView1.CurrentCellChanged
        If StepGridView1.CurrentCell Is Nothing Then Exit Sub
        If StepGridView1.CurrentCell.Tag Is Nothing Then Exit Sub
        ' Same as the first grid, but against StepArr1 and slot 1.
        ShowImagePanel(1, StepGridView1.CurrentCell.Tag.ToString)
        PreCellIndex(1) = Array.IndexOf(StepArr1, StepGridView1.CurrentCell.Tag.ToString)
    End Sub
    '文字框渲染方式
    Public Sub ShowImagePanel(ByVal TabIndex As Integer, ByVal name As String)
        ' Rebuilds the panel for one step: font and box size from the panel size, the image from
        ' the tab's gallery, then one control per parameter node, with stored values when this is
        ' the saved step.
        Dim textsize As Integer = CalcTextSize()
        ImagePanel.Font = New Font("Times New Roman", textsize, FontStyle.Bold)
        Dim tempg As System.Drawing.Graphics = Me.CreateGraphics()
        ' The measured size of this sample string, not of each value, fixes the box height and the
        ' base width ChangeTextBoxSize scales from.
        Dim tempSize As SizeF = tempg.MeasureString("测试文字", ImagePanel.Font)
        formSize = New Size(tempSize.Width, tempSize.Height)
        tempg.Dispose()

        Dim oldBmp As Bitmap = stepBmp
        stepBmp = LoadStepBmp(TabIndex, name)
        ' Disposing after reassignment keeps Paint from drawing a disposed bitmap.
        If oldBmp IsNot Nothing Then oldBmp.Dispose()
        ImagePanel.Refresh()
        ' The controls are copied out first because Clear removes them without disposing, and
        ' afterwards the collection is empty.
        Dim oldCtls(ImagePanel.Controls.Count - 1) As Control
        ImagePanel.Controls.CopyTo(oldCtls, 0)
        ImagePanel.Controls.Clear()
        For Each oldCtl As Control In oldCtls
            oldCtl.Dispose()
        Next
        If stepParaCol Is Nothing Then stepParaCol = XmlRebarData.LoadStairStepXML()
        ' The lookup uses the selected tab page's Tag rather than TabIndex, and a missing tab or
        ' step key makes the Collection indexer throw.
        Dim TabParaCol As Collection = stepParaCol(TabControl1.SelectedTab.Tag.ToString)
        Dim stepParaCollection As Collection = TabParaCol(name)
        Dim drawIndex As Integer = 0
        Dim stairD As New RebarFunc.StairDataClass
        Dim savedParaCol As New Collection
        ' Stored values are read only for the step saved on the element; any other step shows the
        ' XML defaults until saved.
        If TabIndex = Me.SelectTab AndAlso name.Equals(SelectStep) Then
            stairD.Load_tbl_stair_parameter_data(curEle.Id.IntegerValue, savedParaCol)
        End If

        ' Each node gives the control type (Style), the parameter name (Value) used as control
        ' Name and storage key, a default, and X/Y in image pixels.
        For Each item As DataStructureLib.PropertyItemData In stepParaCollection
            Dim node As XmlElement = item.Node
            Dim stepStyle As String = node.GetAttribute("Style")
            Dim parmStr As String = node.GetAttribute("Value")
            Dim value As String = node.GetAttribute("DefaultValue")
            If savedParaCol.Contains(parmStr) Then
                value = savedParaCol(parmStr).ToString
            End If
            Dim xPos As Integer = CInt(node.GetAttribute("X"))
            Dim yPos As Integer = CInt(node.GetAttribute("Y"))
            If Me.isAddExEvent = True Then
                If stepStyle.Equals("ComboBox") Then
                    Dim name1 As String = node.GetAttribute("ComboBox")
                    ' Combo boxes go to the right of the anchor (style 1) and take no value; text
                    ' boxes and labels go above it.
                    DrawCombobox(GetCaptionPt(xPos, yPos, 1), parmStr, drawIndex, ImagePanel)
                Else
                    DrawCaption(GetCaptionPt(xPos, yPos, 0), parmStr, value, drawIndex, textsize, ImagePanel)
                End If
            Else
                DrawLabel(GetCaptionPt(xPos, yPos, 0), parmStr, value, drawIndex, textsize, ImagePanel)
            End If
            ' Controls are added in node order to an emptied panel, so drawIndex equals each
            ' control's position in ImagePanel.Controls.
            drawIndex += 1
        Next

    End Sub
    '计算标注文字的大小
    Public Function CalcTextSize() As Integer
        Dim minSize As Integer = 539
        If panelSize IsNot Nothing Then '增加拉筋表格时，需要判断panel是否存在
            minSize = Math.Min(panelSize(0), panelSize(1))
        Else
            minSize = Math.Min(ImagePanel.Width, ImagePanel.Height)
        End If
        ' Font size follows the smaller panel side relative to 988. Example: 538 gives 0.545 × 40
        ' ≈ 21.8, ceiling 22, halved 11, plus 2 = 13; 300 gives ceiling 13, halved 6.5, which CInt
        ' rounds to even 6, so 8.
        Dim reScale As Double = minSize / 988
        Dim value As Integer = CInt(Math.Ceiling(reScale * 40) / 2) + 2

        Return value
    End Function
    '返回文字框的插入点,传入的点为板上文字的坐标，style==0表示文字框应插入在文字上方 style==1，表示插入下拉框，下拉框应该放在文字的前方
    Private Function GetCaptionPt(ByVal x As Integer, ByVal y As Integer, Optional ByVal style As Integer = 0) As PointDouble

        ' XML coordinates refer to a 709 by 538 picture, matching Paint, which stretches the
        ' bitmap over the panel. Example: panel 1418x1076, point (100,200), formSize.Height 20
        ' gives (200, 375) for a text box and (215, 400) for a combo box.
        Dim scalex As Double = ImagePanel.Width / 709
        Dim scaleY As Double = ImagePanel.Height / 538
        If Me.panelSize IsNot Nothing Then
            ' With panelSize the vertical reference is 539 instead of 538.
            scalex = panelSize(0) / 709
            scaleY = panelSize(1) / 539
        End If

        Dim pt As New PointDouble
        If style = 0 Then
            pt = New PointDouble(x * scalex, (y * scaleY - formSize.Height - 5))
        Else
            pt = New PointDouble(x * scalex + 15, y * scaleY)
        End If
        Return pt
    End Function

    Public Function LoadStepBmp(ByVal index As Integer, ByVal name As String) As Bitmap
        ' Same path scheme as LoadGridView: the tab's gallery folder, the step name, .jpg.
        Dim iconpath As String = pathArr(index) & name & ".jpg"
        Dim Bmp As Bitmap = Nothing
        ' Copying into a new Bitmap and disposing the loaded image releases the file, which
        ' Image.FromFile keeps open while the image lives.
        Using img As Image = Image.FromFile(iconpath)
            Bmp = New Bitmap(img)
        End Using
        Return Bmp
    End Function
    '绘制文字与文本框
    Public Sub DrawCaption(ByVal pt As PointDouble, ByVal name As String, ByVal value As String, ByVal index As Integer, ByVal textSize As Integer, ByRef pnlbmp As Panel)
        Dim txtcontrol As New TextBox '创建一个文本框
        txtcontrol.Location = ComponentMath.PointDblToPoint(pt)
        txtcontrol.Text = value
        txtcontrol.Name = name
        ' The Tag is the control's position in the panel, used by the key handlers and TextLeave
        ' to select controls by index.
        txtcontrol.Tag = index
        ' TabStop is off because focus order is handled by TextKeyDown through the Tag index.
        txtcontrol.TabStop = False
        txtcontrol.Height = formSize.Height
        txtcontrol.Width = formSize.Width
        txtcontrol.TextAlign = HorizontalAlignment.Center
        ' These are the idle colours; TextEnter and TextClick switch to black on white, and
        ' TextLeave restores these.
        txtcontrol.BackColor = Color.Black
        txtcontrol.ForeColor = Color.Green
        txtcontrol.BorderStyle = BorderStyle.None
        pnlbmp.Controls.Add(txtcontrol)
        AddHandler txtcontrol.KeyDown, AddressOf TextKeyDown
        AddHandler txtcontrol.Leave, AddressOf TextLeave
        AddHandler txtcontrol.Enter, AddressOf TextEnter
        AddHandler txtcontrol.Click, AddressOf TextClick
        AddHandler txtcontrol.TextChanged, AddressOf TextChange

    End Sub
    Public Sub DrawCombobox(ByVal pt As PointDouble, ByVal name As String, ByVal index As Integer, ByRef pnlbmp As Panel)


        ' Offers two fixed items; the choice is not stored itself but copied into text boxes by
        ' ComboBoxLeave.
        Dim Combobox As New ComboBox
        Combobox.Location = ComponentMath.PointDblToPoint(pt)
        Combobox.Name = name
        Combobox.Tag = index
        Combobox.TabStop = False
        Combobox.Items.Add("是")
        Combobox.Items.Add("否")
        Combobox.BackColor = Color.White
        Combobox.ForeColor = Color.Black
        pnlbmp.Controls.Add(Combobox)
        AddHandler Combobox.MouseHover, AddressOf ComBoxMouseHover
        AddHandler Combobox.KeyDown, AddressOf ComboBoxKeyDown
        AddHandler Combobox.Leave, AddressOf ComboBoxLeave
        AddHandler Combobox.Enter, AddressOf ComboBoxEnter
        AddHandler Combobox.Click, AddressOf ComboBoxClick
    End Sub

    Public Sub DrawLabel(ByVal pt As PointDouble, ByVal name As String, ByVal value As String, ByVal index As Integer, ByVal textSize As Integer, ByRef pnlbmp As Panel)
        ' Read-only counterpart of DrawCaption used when isAddExEvent is False; no handlers are
        ' attached, so nothing is validated or saved.
        Dim txtcontrol As New Label '创建一个文本框
        txtcontrol.Location = ComponentMath.PointDblToPoint(pt)
        txtcontrol.Text = value
        txtcontrol.Name = name
        txtcontrol.Tag = index
        txtcontrol.TabStop = False
        txtcontrol.Height = formSize.Height
        txtcontrol.Width = formSize.Width
        txtcontrol.BackColor = Color.Black
        txtcontrol.ForeColor = Color.Green
        txtcontrol.BorderStyle = BorderStyle.None
        pnlbmp.Controls.Add(txtcontrol)
    End Sub


    Private pnl As Control.ControlCollection
    Private Sub TextKeyDown(sender As Object, e As KeyEventArgs)
        ' Enter or Tab moves focus to the control at this box's Tag plus one, wrapping to the
        ' first. Example: five controls and Tag 4 gives 5, not less than 5, so control 0.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            Dim cnt As Integer = CType(sender, TextBox).Parent.Controls.Count
            Dim preCnt As Integer = CInt(CType(sender, TextBox).Tag.ToString) + 1
            pnl = CType(sender, TextBox).Parent.Controls
            If preCnt < cnt Then
                CType(sender, TextBox).Parent.Controls.Item(preCnt).Select()
            Else
                CType(sender, TextBox).Parent.Controls.Item(0).Select()
            End If
        End If
    End Sub

    Private Sub TextLeave(sender As Object, e As EventArgs)
        Dim txtcontrol As TextBox = (DirectCast(sender, TextBox))
        Dim reg As String = JudgeRegTypeByName(txtcontrol.Name)
        ' Input is upper-cased, the ideographic full stop becomes a period and spaces are removed
        ' before the check against the pattern chosen by the box's name; an empty box is accepted.
        Dim value As String = txtcontrol.Text.ToUpper.Replace("。", ".").Replace(" ", "")
        Dim showMsg As String = ""
        If value.Length > 0 AndAlso Not RegexClass.Verify(reg, value, showMsg) Then
            MsgBox(showMsg, MsgBoxStyle.Information, "提示")
            CType(txtcontrol, TextBoxBase).BackColor = Color.Black
            CType(txtcontrol, TextBoxBase).ForeColor = Color.Green
            ' Rejected input gets back the text saved on enter, and focus returns to the same box
            ' via its Tag position.
            txtcontrol.Text = preValue
            CType(sender, TextBox).Parent.Controls.Item(CInt(CType(sender, TextBox).Tag.ToString)).Select()
        Else
            CType(txtcontrol, TextBoxBase).BackColor = Color.Black
            CType(txtcontrol, TextBoxBase).ForeColor = Color.Green
            ' The normalized text replaces what was typed.
            txtcontrol.Text = value
            selectTxtIndex = -1
            If panelSize IsNot Nothing Then
                Dim tempStair As New StairDataClass
                ' Replaces the stored value of this one parameter for the element.
                tempStair.Delete_tbl_stair_parameter_data(curEle.Id.IntegerValue, txtcontrol.Name)
                tempStair.Insert_tbl_stair_parameter_data(curEle.Id.IntegerValue, txtcontrol.Name, value)
            End If
        End If


    End Sub
    '返回正则表达式类型，
    Private Function JudgeRegTypeByName(ByVal textName As String) As String
        Dim value As String = RegexClass.RegFuShu
        ' Names match case-sensitively; the listed names get RegZZS and every other name RegFuShu,
        ' which ComboBoxLeave also uses to pick its targets.
        Select Case textName
            Case "OO", "O1", "o1"
                value = RegexClass.RegZZS
            Case "LJ"
                value = RegexClass.RegZZS
            Case "lj"
                value = RegexClass.RegZZS
        End Select
        Return value
    End Function
    Private Sub TextEnter(sender As Object, e As EventArgs)
        ' Captured here so a rejected edit can be undone on leave.
        preValue = CType(sender, TextBox).Text
        Dim length As Integer = preValue.Length
        ChangeTextBoxSize(length, CType(sender, TextBox))
        CType(sender, TextBox).BackColor = Color.White
        CType(sender, TextBox).ForeColor = Color.Black
        ' Non-numeric text is fully selected so typing replaces it; numeric text keeps the caret.
        If Not IsNumeric(preValue) Then CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
    End Sub

    Private Sub TextClick(sender As Object, e As EventArgs)
        ' Runs only for the first click on a different control, so later clicks in the same box
        ' can place the caret without reselecting everything.
        If selectTxtIndex <> CInt(CType(sender, TextBox).Tag.ToString) Then
            selectTxtIndex = CInt(CType(sender, TextBox).Tag.ToString)
            preValue = CType(sender, TextBox).Text
            CType(sender, TextBox).BackColor = Color.White
            CType(sender, TextBox).ForeColor = Color.Black
            If Not IsNumeric(preValue) Then CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
        End If

    End Sub
    Private Sub TextChange(sender As Object, e As EventArgs)
        Dim length As Integer = CType(sender, TextBox).Text.Length
        ' Resized on every change so the box grows with the typed text.
        ChangeTextBoxSize(length, CType(sender, TextBox))
    End Sub
    Private Sub ChangeTextBoxSize(ByVal textLength As Integer, ByRef textBox As TextBox)
        ' Width is formSize.Width / 8 per character times length plus one, with at least 7
        ' characters. Example: width 64 gives 8 per character; length 3 is raised to 7, giving 64;
        ' length 10 gives 88.
        If textLength < 7 Then textLength = 7
        textBox.Size = New Size((textLength + 1) * CInt(formSize.Width / 8), formSize.Height)
    End Sub
    Private Sub ComboBoxClick(sender As Object, e As EventArgs)
        ' The first click on a different combo box clears its text.
        If selectTxtIndex <> CInt(CType(sender, ComboBox).Tag.ToString) Then
            selectTxtIndex = CInt(CType(sender, ComboBox).Tag.ToString)
            CType(sender, ComboBox).Text = ""
        End If

    End Sub
    '拉筋数量下拉框赋值
    Private Sub ComboBoxEnter(sender As Object, e As EventArgs)
        ' The box starts empty on enter, so leaving without a choice does nothing.
        CType(sender, ComboBox).Text = ""
    End Sub

    Private Sub ComboBoxLeave(sender As Object, e As EventArgs)
        Dim textControl As ComboBox = (DirectCast(sender, ComboBox))
        ' Same normalization as TextLeave; an empty value ends the handler.
        Dim value As String = textControl.Text.ToUpper.Replace("。", ".").Replace(" ", "")
        If value.Length = 0 Then Exit Sub
        Dim showMsg As String = ""
        If Not RegexClass.Verify(RegexClass.RegFuShu, value, showMsg) Then
            MsgBox(showMsg, MsgBoxStyle.Information, "提示")
            textControl.Text = ""
        Else
            '设置拉筋数量
            Dim autoSet As Boolean = False
            Dim autoSetList As New List(Of String)
            If panelSize IsNot Nothing Then autoSet = True
            ' The combo may already be off the panel, since ShowImagePanel clears and disposes
            ' controls, leaving no siblings to fill.
            If textControl.Parent Is Nothing Then
                textControl.Text = ""
                selectTxtIndex = -1
                Exit Sub
            End If
            ' Copies the value into every sibling text box whose name uses RegFuShu; the RegZZS
            ' boxes keep their text.
            For i As Integer = 0 To textControl.Parent.Controls.Count - 1
                If TypeOf textControl.Parent.Controls.Item(i) Is TextBox Then
                    Dim name As String = CType(textControl.Parent.Controls.Item(i), TextBox).Name
                    Dim reg As String = JudgeRegTypeByName(name)
                    If reg.Equals(RegexClass.RegFuShu) Then
                        CType(textControl.Parent.Controls.Item(i), TextBox).Text = value
                        If autoSet Then autoSetList.Add(name)
                    End If
                End If
            Next
            ' Cleared again, so the combo acts only as a one-shot way to fill boxes.
            textControl.Text = ""
            selectTxtIndex = -1
            If autoSetList.Count > 0 Then
                Dim tempstair As New StairDataClass
                ' This delete is called with the element Id alone, and only the filled names are
                ' inserted afterwards.
                tempstair.Delete_tbl_stair_parameter_data(curEle.Id.IntegerValue)
                For Each item As String In autoSetList
                    tempstair.Insert_tbl_stair_parameter_data(curEle.Id.IntegerValue, item, value)
                Next
            End If
        End If
    End Sub

    Private Sub ComboBoxKeyDown(sender As Object, e As KeyEventArgs)
        ' Same wrap-around focus move as TextKeyDown.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            Dim cnt As Integer = CType(sender, ComboBox).Parent.Controls.Count
            Dim preCnt As Integer = CInt(CType(sender, ComboBox).Tag.ToString) + 1
            pnl = CType(sender, ComboBox).Parent.Controls
            If preCnt < cnt Then
                CType(sender, ComboBox).Parent.Controls.Item(preCnt).Select()
            Else
                CType(sender, ComboBox).Parent.Controls.Item(0).Select()
            End If
        End If
    End Sub

    Private Sub ComBoxMouseHover(sender As Object, e As EventArgs)
        If m_toolTip IsNot Nothing Then
            m_toolTip.Dispose()
        End If
        m_toolTip = New ToolTip
        m_toolTip.Show("同一个编号，只能选择一个项目！", CType(sender, ComboBox))
    End Sub
    Private Sub ImagePanel_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanel.Paint
        ' Without an image the panel is emptied and shown black.
        If (stepBmp Is Nothing) Then
            ImagePanel.Controls.Clear()
            ImagePanel.BackColor = Color.Black
            Exit Sub
        End If
        ' Stretched over the whole panel, so the scaling in GetCaptionPt keeps controls on the
        ' drawn image.
        e.Graphics.DrawImage(stepBmp, 0, 0, ImagePanel.Width, ImagePanel.Height)
    End Sub
    '改变显隐的板面时，panel改变，重新计算比例
    Private Sub ImagePanel_SizeChanged(sender As Object, e As EventArgs) Handles ImagePanel.SizeChanged
        ' Nothing is rebuilt until an element is assigned, since ShowImagePanel may read its
        ' stored values.
        If Me.curEle Is Nothing Then Exit Sub
        Dim index As Integer = TabControl1.SelectedIndex
        Dim method() As String = Nothing
        If index = 0 Then
            method = StepArr
        Else
            method = StepArr1
        End If
        ' Font, box size and positions all depend on the panel size, so the panel is rebuilt for
        ' the remembered step of the selected tab.
        ShowImagePanel(index, method(PreCellIndex(index)))
    End Sub
    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        ' SaveStepInfo returns True on every path, so the dialog closes after saving.
        If SaveStepInfo() = False Then Exit Sub
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stores the current state: selected tab and step, and every text box's Name and Text after a
    ''' delete called with the element Id alone; combo boxes and labels are skipped.
    ''' </summary>
    Private Function SaveStepInfo() As Boolean
        Me.SelectTab = TabControl1.SelectedIndex
        Dim method() As String = Nothing
        If SelectTab = 0 Then
            method = StepArr
        Else
            method = StepArr1
        End If
        ' The remembered cell of the selected tab decides which step is saved.
        SelectStep = method(PreCellIndex(SelectTab))

        Dim stairTemp As New StairDataClass
        stairTemp.Delete_tbl_stair_parameter_data(Me.curEle.Id.IntegerValue)
        Dim textCount As Integer = Me.ImagePanel.Controls.Count - 1
        For i As Integer = 0 To textCount
            If TypeOf ImagePanel.Controls(i) Is TextBox Then
                Dim txtControl As TextBox = DirectCast(ImagePanel.Controls(i), TextBox)
                stairTemp.Insert_tbl_stair_parameter_data(curEle.Id.IntegerValue, txtControl.Name, txtControl.Text)
            End If
        Next
        ' The step name and tab index go to the stair record so the next opening preselects them.
        stairTemp.Update_tbl_stair_info(curEle.Id.IntegerValue, "StepName", Me.SelectStep)
        stairTemp.Update_tbl_stair_info(curEle.Id.IntegerValue, "SelectTab", SelectTab.ToString)
        Return True
    End Function


    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Clearing the other grid's current cell and re-setting this one's raises
        ' CurrentCellChanged, which rebuilds the panel for the new tab.
        Select Case TabControl1.SelectedIndex
            Case 0
                StepGridView1.CurrentCell = Nothing
                SetSelectGridCell(StepGridView, PreCellIndex(0))
            Case 1
                StepGridView.CurrentCell = Nothing
                SetSelectGridCell(StepGridView1, PreCellIndex(1))
        End Select
    End Sub

    Private Sub SetSelectGridCell(ByVal grid As DataGridView, ByVal index As Integer)
        ' Example: index 7 gives row 3, column 1; index 4 gives row 2, column 0.
        Dim row As Integer = CInt(Math.Floor(index / 2))
        Dim column As Integer = index Mod 2
        ' Clearing first makes the next assignment raise CurrentCellChanged even when that cell
        ' was already current, so the panel is rebuilt.
        grid.CurrentCell = Nothing
        grid.CurrentCell = grid.Rows(row).Cells(column)
    End Sub

#Region "IFExcuteProject"
    '右键属性窗体修改后的操作   
    Public Function Excute(ByVal ExProInfo As RebarEngine.ExcuteProInfo) As Boolean Implements RebarEngine.IFExcutePro.Excute
        ' The property's Tag carries the element Id and the tab index separated by '&'; the new
        ' value is the step name.
        Dim value() As String = ExProInfo.Pro.Tag.ToString.Split("&"c)
        Dim newValue As String = ExProInfo.Pro.NewValue
        Dim Ele As Autodesk.Revit.DB.Element = RebarFunc.PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(value(0))))
        ' A fresh form is built and shown modally instead of this instance, and disposed once
        ' closed.
        Dim stairFrm As New StepForm
        stairFrm.SelectTab = CInt(value(1))
        stairFrm.SelectStep = newValue
        Dim index As Integer = 0
        If stairFrm.SelectTab = 0 Then
            index = Array.IndexOf(stairFrm.StepArr, newValue)
        Else
            index = Array.IndexOf(stairFrm.StepArr1, newValue)
        End If
        ' The remembered index must match the preset step so the selection and SaveStepInfo point
        ' at it.
        stairFrm.PreCellIndex(stairFrm.SelectTab) = index
        stairFrm.curEle = Ele
        stairFrm.StartPosition = FormStartPosition.CenterParent
        Dim dlgResult As DialogResult = stairFrm.ShowDialog
        stairFrm.Dispose()
        ' True only when the user confirmed with OK, after SaveStepInfo has stored the data.
        If dlgResult = DialogResult.OK Then
            Return True
        Else

            Return False
        End If
    End Function

    Public Function GetControl(ByVal ExProInfo As RebarEngine.ExcuteProInfo) As Windows.Forms.Control Implements RebarEngine.IFExcutePro.GetControl
        ' Same setup as Excute, but the form is never shown: labels replace the edit controls and
        ' only the image panel is returned.
        Dim value() As String = ExProInfo.Pro.Tag.ToString.Split("&"c)
        Dim newValue As String = ExProInfo.Pro.NewValue
        Dim Ele As Autodesk.Revit.DB.Element = RebarFunc.PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(value(0))))
        Dim stairFrm As New StepForm
        stairFrm.SelectTab = CInt(value(1))
        stairFrm.SelectStep = newValue
        Dim index As Integer = 0
        If stairFrm.SelectTab = 0 Then
            index = Array.IndexOf(stairFrm.StepArr, newValue)
        Else
            index = Array.IndexOf(stairFrm.StepArr1, newValue)
        End If
        stairFrm.PreCellIndex(stairFrm.SelectTab) = index
        stairFrm.curEle = Ele
        stairFrm.isAddExEvent = False
        ' Called directly because Load never fires for an unshown form.
        stairFrm.LoadStairStep()
        Return stairFrm.ImagePanel
    End Function
#End Region
End Class
