' Overlays editable text boxes on stretched metafile drawings of rebar shapes in five image
' panels, lays out the four side panels across TabPage6, and writes checked edits back to the
' rebar object in use. DrawCaption places each box at a point scaled from a fixed design size, and
' tags it with its future index in the panel's Controls. Enter and click record preValue and
' selectTxtIndex. Leave checks the text with RegexClass.Verify, then stores it and calls
' UpDataTrussRebarSql, or restores preValue. currType decides which rebar object leave and
' text-change act on.
Imports CadLib
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarEngine.XmlRebarData
Imports RegexLib

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements IBExcutePro

    ''' <summary>
    ''' Builds one caption box for a rebar field. Nothing is added when either coordinate string is
    ''' empty. The width starts at 70, becomes the scaled measured text width when there is default
    ''' text, and is then capped at the field's TextWidth, so even the 70 default can shrink.
    ''' </summary>
    Private Sub DrawCaption(pTrussRebarType As TrussRebarType, ImagePanel As Panel)

        If (pTrussRebarType.X = "" Or pTrussRebarType.Y = "") Then
            Return
        End If

        Dim mWidth As Integer = 70
        If Not (pTrussRebarType.DefaultInfo = "") Then
            Dim mG As Graphics
            mG = Me.CreateGraphics()
            Dim f As SizeF = mG.MeasureString(pTrussRebarType.DefaultInfo, ImagePanel.Font)
            ' Text width is scaled by the form width relative to 870 and padded by 10. For
            ' example, a form 1305 wide gives factor 1.5, so 40 of measured text becomes 70 after
            ' conversion to Integer.
            mWidth = (Me.Size.Width / 870) * f.Width + 10
            mG.Dispose()
        End If
        If mWidth > CInt(pTrussRebarType.TextWidth) Then
            mWidth = CInt(pTrussRebarType.TextWidth)
        End If
        ' The point is in the design size of its panel: 844x561 for the main panel, 202x280 for
        ' the connector panels and 222x280 for the catheter panels. Dividing gives fractions that
        ' follow the current panel size. For example, (422, 280.5) in a 1000x600 ImagePanel lands
        ' at (500, 300). Any other panel name keeps both factors at 1, which puts the box at the
        ' panel's bottom-right corner.
        Dim pt As PointDouble = pTrussRebarType.GetPoint
        Dim xx As Double = 1
        Dim yy As Double = 1
        If ImagePanel.Name = "ImagePanel" Then
            xx = pt.X / 844
            yy = pt.Y / 561
        ElseIf ImagePanel.Name = "ImagePanelLeftConnector" Or ImagePanel.Name = "ImagePanelRightConnector" Then
            xx = pt.X / 202
            yy = pt.Y / 280
        ElseIf ImagePanel.Name = "ImagePanelLeftCatheterRebar" Or ImagePanel.Name = "ImagePanelRightCatheterRebar" Then
            xx = pt.X / 222
            yy = pt.Y / 280
        End If

        Dim mTextBox As New TextBox
        mTextBox.Location = ComponentMath.PointDblToPoint(New PointDouble(ImagePanel.Width * xx, ImagePanel.Height * yy))
        mTextBox.Text = pTrussRebarType.DefaultInfo
        mTextBox.Name = pTrussRebarType.Name
        ' Count is read before Add, so the tag equals the box's own index in Controls while boxes
        ' are only appended. TextKeyDown, TextClick and the MouseDown handlers all index Controls
        ' by this tag.
        mTextBox.Tag = ImagePanel.Controls.Count
        mTextBox.TabStop = False
        mTextBox.Width = mWidth
        mTextBox.TextAlign = HorizontalAlignment.Center
        mTextBox.BackColor = Color.Black
        mTextBox.ForeColor = Color.Green
        mTextBox.BorderStyle = BorderStyle.None
        ImagePanel.Controls.Add(mTextBox)
        AddHandler mTextBox.KeyDown, AddressOf TextKeyDown
        AddHandler mTextBox.Leave, AddressOf TextLeave
        AddHandler mTextBox.Enter, AddressOf TextEnter
        AddHandler mTextBox.Click, AddressOf TextClick
        AddHandler mTextBox.TextChanged, AddressOf TextChange
    End Sub

    ''' <summary>
    ''' Relayout on resize goes through RefreshMe so that explicit callers get the same result.
    ''' </summary>
    Private Sub UndergroundDiaphragmWallForm_SizeChanged(sender As Object, e As EventArgs)
        RefreshMe()
    End Sub
    Public Sub RefreshMe()
        ' The four panels are raised above overlapping controls, then sized as fractions of
        ' TabPage6 and chained left to right. Each panel starts one pixel left of the previous
        ' panel's right edge, so their borders overlap. For a width of 1000, the widths are 239,
        ' 263, 263 and 239 at X = 3, 241, 503 and 765, with each Y unchanged.
        ImagePanelLeftConnector.BringToFront()
        ImagePanelLeftCatheterRebar.BringToFront()
        ImagePanelRightCatheterRebar.BringToFront()
        ImagePanelRightConnector.BringToFront()
        ImagePanelLeftConnector.Width = TabPage6.Width * 0.2393
        ImagePanelLeftCatheterRebar.Width = TabPage6.Width * 0.263
        ImagePanelRightCatheterRebar.Width = TabPage6.Width * 0.263
        ImagePanelRightConnector.Width = TabPage6.Width * 0.2393

        ImagePanelLeftConnector.Location = New System.Drawing.Point(3, ImagePanelLeftConnector.Location.Y)
        ImagePanelLeftCatheterRebar.Location = New System.Drawing.Point(ImagePanelLeftConnector.Location.X + ImagePanelLeftConnector.Size.Width - 1, ImagePanelLeftCatheterRebar.Location.Y)
        ImagePanelRightCatheterRebar.Location = New System.Drawing.Point(ImagePanelLeftConnector.Location.X + ImagePanelLeftConnector.Size.Width + ImagePanelLeftCatheterRebar.Size.Width - 2, ImagePanelRightCatheterRebar.Location.Y)
        ImagePanelRightConnector.Location = New System.Drawing.Point(ImagePanelLeftConnector.Location.X + ImagePanelLeftConnector.Size.Width + ImagePanelLeftCatheterRebar.Size.Width + ImagePanelRightCatheterRebar.Size.Width - 3, ImagePanelRightConnector.Location.Y)

        ' The panel contents are rebuilt only when their rebar objects exist. Before loading, only
        ' the layout changes.
        If Not (mTrussRebar Is Nothing) Then
            RefreshImagePanel(mTrussRebar.Name)
        End If
        If Not (mLeftConnector Is Nothing) Then
            RefreshImagePanel("左 连接筋")
        End If
    End Sub
#Region "ImagePanel填充"

    ''' <summary>
    ''' Each Paint handler assigns a new font sized from the panel height, so a height change can
    ''' alter the font and land here. The captions are then rebuilt for the new text size.
    ''' </summary>
    Private Sub ImagePanel_FontChanged(sender As Object, e As EventArgs) Handles ImagePanel.FontChanged
        If Not (mTrussRebar Is Nothing) Then
            RefreshImagePanel(mTrussRebar.Name)
        End If

    End Sub

    Private Sub ImagePanelLeftConnector_FontChanged(sender As Object, e As EventArgs) Handles ImagePanelLeftConnector.FontChanged
        If Not (mLeftConnector Is Nothing) Then
            RefreshImagePanel("左 连接筋")
        End If
    End Sub

    Private Sub ImagePanelLeftCatheterRebar_FontChanged(sender As Object, e As EventArgs) Handles ImagePanelLeftCatheterRebar.FontChanged
        If Not (mLeftCatheterRebar Is Nothing) Then
            RefreshImagePanel("左 连接筋")
        End If
    End Sub

    Private Sub ImagePanelRightCatheterRebar_FontChanged(sender As Object, e As EventArgs) Handles ImagePanelRightCatheterRebar.FontChanged
        If Not (mRightCatheterRebar Is Nothing) Then
            RefreshImagePanel("左 连接筋")
        End If
    End Sub

    Private Sub ImagePanelRightConnector_FontChanged(sender As Object, e As EventArgs) Handles ImagePanelRightConnector.FontChanged
        If Not (mRightConnector Is Nothing) Then
            RefreshImagePanel("左 连接筋")
        End If
    End Sub
    ''' <summary>
    ''' The font size is Ceiling(height/844*40)/2 + 2, converted to Integer. For a height of 561,
    ''' 26.6 gives 27, then 13.5 + 2 = 15.5, which rounds to 16.
    ''' </summary>
    Private Sub ImagePanel_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanel.Paint
        Dim mFontSize As Integer = Math.Ceiling((ImagePanel.Height / 844 * 40)) / 2 + 2
        ImagePanel.Font = New System.Drawing.Font("宋体", mFontSize, FontStyle.Bold)
        If Not (mTrussRebar Is Nothing) Then
            ' The name box is kept in step with the shown rebar. The metafile is stretched to the
            ' whole panel, matching the fractional caption positions.
            ButtonEdit1.Text = mTrussRebar.Name
            Dim metaFile = mTrussRebar.GetMetafileInfo
            e.Graphics.DrawImage(metaFile, 0, 0, ImagePanel.Width, ImagePanel.Height)
        End If
    End Sub

    Private Sub ImagePanelLeftConnector_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanelLeftConnector.Paint
        ' For the side panels, the size is Ceiling(height/850*30). For example, a height of 280
        ' gives 9.88, which becomes 10.
        Dim mFontSize As Integer = Math.Ceiling(ImagePanelLeftConnector.Height / 850 * 30)
        ImagePanelLeftConnector.Font = New System.Drawing.Font("宋体", mFontSize, FontStyle.Bold)
        If Not (mLeftConnector Is Nothing) Then
            ButtonEditLeftConnector.Text = mLeftConnector.Name
            Dim metaFile = mLeftConnector.GetMetafileInfo
            e.Graphics.DrawImage(metaFile, 0, 0, ImagePanelLeftConnector.Width, ImagePanelLeftConnector.Height)
        End If
    End Sub

    Private Sub ImagePaneLeftCatheterRebar_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanelLeftCatheterRebar.Paint
        Dim mFontSize As Integer = Math.Ceiling(ImagePanelLeftCatheterRebar.Height / 850 * 30)
        ImagePanelLeftCatheterRebar.Font = New System.Drawing.Font("宋体", mFontSize, FontStyle.Bold)
        If Not (mLeftCatheterRebar Is Nothing) Then
            ButtonEditLeftCatheterRebar.Text = mLeftCatheterRebar.Name
            Dim metaFile = mLeftCatheterRebar.GetMetafileInfo
            e.Graphics.DrawImage(metaFile, 0, 0, ImagePanelLeftCatheterRebar.Width, ImagePanelLeftCatheterRebar.Height)
        End If
    End Sub

    Private Sub ImagePanelRightCatheterRebar_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanelRightCatheterRebar.Paint
        Dim mFontSize As Integer = Math.Ceiling(ImagePanelRightCatheterRebar.Height / 850 * 30)
        ImagePanelRightCatheterRebar.Font = New System.Drawing.Font("宋体", mFontSize, FontStyle.Bold)
        If Not (mRightCatheterRebar Is Nothing) Then
            ButtonEditRightCatheterRebar.Text = mRightCatheterRebar.Name
            Dim metaFile = mRightCatheterRebar.GetMetafileInfo
            e.Graphics.DrawImage(metaFile, 0, 0, ImagePanelRightCatheterRebar.Width, ImagePanelRightCatheterRebar.Height)
        End If
    End Sub

    Private Sub ImagePaneRightConnector_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanelRightConnector.Paint
        Dim mFontSize As Integer = Math.Ceiling(ImagePanelRightConnector.Height / 850 * 30)
        ImagePanelRightConnector.Font = New System.Drawing.Font("宋体", mFontSize, FontStyle.Bold)
        If Not (mRightConnector Is Nothing) Then
            ButtonEditRightConnector.Text = mRightConnector.Name
            Dim metaFile = mRightConnector.GetMetafileInfo
            e.Graphics.DrawImage(metaFile, 0, 0, ImagePanelRightConnector.Width, ImagePanelRightConnector.Height)
        End If
    End Sub
#End Region

#Region "文本事件"
    ''' <summary>
    ''' Enter and Tab move to the sibling whose index is this tag plus one, and wrap to index 0 past
    ''' the end. With tags 0, 1 and 2, Enter on 2 asks for index 3, which is not below the count of
    ''' 3, so focus goes to 0. Escape drops the edit colours and gives focus to the panel without
    ''' checking the text.
    ''' </summary>
    Private Sub TextKeyDown(sender As Object, e As KeyEventArgs)
        Dim mTextBox As TextBox = sender
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            Dim ControlsCount As Integer = mTextBox.Parent.Controls.Count
            Dim mIndex As Integer = CInt(mTextBox.Tag.ToString) + 1
            If mIndex < ControlsCount Then
                mTextBox.Parent.Controls.Item(mIndex).Select()
            Else
                mTextBox.Parent.Controls.Item(0).Select() '跳转到第一个控件
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            mTextBox.Parent.Select()
        End If
    End Sub
    Private Sub TextLeave(sender As Object, e As EventArgs)
        ' When currType is 0, leaving a box neither checks nor stores anything.
        If currType = 0 Then Exit Sub
        Dim mTextBox As TextBox = sender
        ' Only this normalized copy, upper-cased with the symbol substituted and every D removed,
        ' is checked. ChangeText below receives the text as typed.
        Dim mValue As String = mTextBox.Text.ToUpper.Replace("ф".ToUpper, "∮").Replace("D", "")
        Dim msg As String = ""
        Dim mTrussRebar As XmlRebarData.TrussRebar = Nothing
        ' currType 1 edits the main truss rebar. With currType 2, the box's parent panel picks one
        ' of the four side objects.
        If currType = 1 Then
            mTrussRebar = Me.mTrussRebar
        ElseIf currType = 2 Then
            If mTextBox.Parent.Name = "ImagePanelLeftConnector" Then
                mTrussRebar = Me.mLeftConnector
            ElseIf mTextBox.Parent.Name = "ImagePanelLeftCatheterRebar" Then
                mTrussRebar = Me.mLeftCatheterRebar
            ElseIf mTextBox.Parent.Name = "ImagePanelRightCatheterRebar" Then
                mTrussRebar = Me.mRightCatheterRebar
            ElseIf mTextBox.Parent.Name = "ImagePanelRightConnector" Then
                mTrussRebar = Me.mRightConnector
            End If
        End If
        ' A field whose name lacks "Width" treats empty input as 0 and is checked. A Width field
        ' left empty skips checking and is not stored.
        If Not mTextBox.Name.Contains("Width") Then
            If mValue = "" Then
                mValue = "0"
            End If
        End If

        If mValue.Length > 0 Then
            ' The field's hint from the rebar object is the pattern passed to Verify, and msg
            ' receives the reason when the check fails.
            If RegexClass.Verify(mTrussRebar.GetHint(mTextBox.Name), mValue, msg) Then
                mTrussRebar.ChangeText(mTextBox.Name, mTextBox.Text)
                UpDataTrussRebarSql()
                ' Clearing selectTxtIndex lets the next click on any box record preValue again,
                ' and makes panel mouse-downs do nothing.
                selectTxtIndex = -1
            Else
                MsgBox(msg, MsgBoxStyle.Information, "Right")
                mTextBox.BackColor = System.Drawing.Color.FromArgb(0, 0, 0)
                mTextBox.ForeColor = Color.Green
                ' A rejected entry reverts to the text recorded when the box was entered or
                ' clicked, and focus stays in the box.
                mTextBox.Text = preValue
                mTextBox.Select()
            End If
        Else
            ' An empty Width field only loses its edit highlight.
            mTextBox.BackColor = System.Drawing.Color.FromArgb(0, 0, 0)
            mTextBox.ForeColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Records preValue for TextLeave to restore on a failed check. Non-numeric text is fully
    ''' selected so typing replaces it, while numeric text keeps the caret where focus put it.
    ''' </summary>
    Private Sub TextEnter(sender As Object, e As EventArgs)
        Dim mTextBox As TextBox = sender
        mTextBox.BackColor = Color.White
        mTextBox.ForeColor = Color.Black
        preValue = mTextBox.Text

        If Not IsNumeric(mTextBox.Text) Then
            mTextBox.Select(0, mTextBox.Text.Length)
        End If
    End Sub

    Private Sub TextClick(sender As Object, e As EventArgs)
        Dim mTextBox As TextBox = sender
        ' Repeated clicks on the box already selected return early, so the caret can be placed
        ' inside without preValue being overwritten or everything being reselected.
        If selectTxtIndex = CInt(mTextBox.Tag.ToString) Then
            Exit Sub
        End If
        selectTxtIndex = CInt(mTextBox.Tag.ToString)
        preValue = mTextBox.Text
        mTextBox.BackColor = Color.White
        mTextBox.ForeColor = Color.Black
        mTextBox.Select(0, mTextBox.Text.Length)
    End Sub

    ''' <summary>
    ''' Keeps the box fitted to its text as it is typed. The width is the measured width in the
    ''' parent panel's font plus 10, or 70 when empty, capped by the rebar's width for this field.
    ''' Unlike DrawCaption, no form-width factor is applied here.
    ''' </summary>
    Private Sub TextChange(sender As Object, e As EventArgs)
        Dim mTextBox As TextBox = sender
        Dim mWidth As Integer = 70

        If Not (mTextBox.Text = "") Then
            Dim mG As Graphics
            mG = Me.CreateGraphics()
            mWidth = CInt(mG.MeasureString(mTextBox.Text, mTextBox.Parent.Font).Width) + 10 '字符串宽度
            mG.Dispose()
        End If
        Dim mTrussRebar As XmlRebarData.TrussRebar = Nothing
        If currType = 1 Then
            mTrussRebar = Me.mTrussRebar
        ElseIf currType = 2 Then
            If mTextBox.Parent.Name = "ImagePanelLeftConnector" Then
                mTrussRebar = Me.mLeftConnector
            ElseIf mTextBox.Parent.Name = "ImagePanelLeftCatheterRebar" Then
                mTrussRebar = Me.mLeftCatheterRebar
            ElseIf mTextBox.Parent.Name = "ImagePanelRightCatheterRebar" Then
                mTrussRebar = Me.mRightCatheterRebar
            ElseIf mTextBox.Parent.Name = "ImagePanelRightConnector" Then
                mTrussRebar = Me.mRightConnector
            End If
        End If
        ' The rebar object is picked by the same currType and parent-name rules as TextLeave, so
        ' the cap comes from the object the text will be stored in.
        Dim mTextBoxWidth = mTrussRebar.GetTextWidth(mTextBox.Name)
        If mWidth > mTextBoxWidth Then
            mWidth = mTextBoxWidth
        End If
        mTextBox.Width = mWidth
    End Sub
#End Region

#Region "鼠标"
    ''' <summary>
    ''' Clicking the drawing clears the highlight of the box at selectTxtIndex and gives focus to
    ''' the panel. A value of -1 means no box is selected, and the count check skips an index past
    ''' this panel's boxes.
    ''' </summary>
    Private Sub ImagePanel_MouseDown(sender As Object, e As MouseEventArgs) Handles ImagePanel.MouseDown
        If selectTxtIndex = -1 Then
            Exit Sub
        End If
        If ImagePanel.Controls.Count > selectTxtIndex Then
            ' selectTxtIndex is shared by all panels, so the index is applied to the children of
            ' the panel that was clicked.
            Dim mTextBox As TextBox = ImagePanel.Controls.Item(selectTxtIndex)
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            ImagePanel.Select()
        End If
    End Sub

    Private Sub ImagePanelLeftConnector_MouseDown(sender As Object, e As MouseEventArgs) Handles ImagePanelLeftConnector.MouseDown
        If selectTxtIndex = -1 Then
            Exit Sub
        End If
        If ImagePanelLeftConnector.Controls.Count > selectTxtIndex Then
            Dim mTextBox As TextBox = ImagePanelLeftConnector.Controls.Item(selectTxtIndex)
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            ImagePanelLeftConnector.Select()
        End If
    End Sub

    Private Sub ImagePaneLeftCatheterRebar_MouseDown(sender As Object, e As MouseEventArgs) Handles ImagePanelLeftCatheterRebar.MouseDown
        If selectTxtIndex = -1 Then
            Exit Sub
        End If
        If ImagePanelLeftCatheterRebar.Controls.Count > selectTxtIndex Then
            Dim mTextBox As TextBox = ImagePanelLeftCatheterRebar.Controls.Item(selectTxtIndex)
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            ImagePanelLeftCatheterRebar.Select()
        End If
    End Sub

    Private Sub ImagePanelRightCatheterRebar_MouseDown(sender As Object, e As MouseEventArgs) Handles ImagePanelRightCatheterRebar.MouseDown
        If selectTxtIndex = -1 Then
            Exit Sub
        End If
        If ImagePanelRightCatheterRebar.Controls.Count > selectTxtIndex Then
            Dim mTextBox As TextBox = ImagePanelRightCatheterRebar.Controls.Item(selectTxtIndex)
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            ImagePanelRightCatheterRebar.Select()
        End If
    End Sub

    Private Sub ImagePanelRightConnector_MouseDown(sender As Object, e As MouseEventArgs) Handles ImagePanelRightConnector.MouseDown
        If selectTxtIndex = -1 Then
            Exit Sub
        End If
        If ImagePanelRightConnector.Controls.Count > selectTxtIndex Then
            Dim mTextBox As TextBox = ImagePanelRightConnector.Controls.Item(selectTxtIndex)
            mTextBox.BackColor = Color.Black
            mTextBox.ForeColor = Color.Green
            ImagePanelRightConnector.Select()
        End If
    End Sub
#End Region

#Region "加载地连墙的控件显示"
    ''' <summary>
    ''' Needs a selected tree node whose tag converts to an element id. Tab 2 shows the
    ''' diaphragm-wall steel cage in SplitContainer4, tab 1 shows the plain steel cage in
    ''' SplitContainer3, and any other tab does nothing.
    ''' </summary>
    Private Sub LoadUnderWallPanel()
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim id = CInt(TreeView1.SelectedNode.Tag)
        Dim curElement = doc.GetElement(New Autodesk.Revit.DB.ElementId(id))
        Dim [type] As MxDrawFunction.DiaphgragmWallType
        Dim pel As System.Windows.Forms.SplitterPanel = Nothing
        If TabControl1.SelectedIndex = 2 Then
            [type] = MxDrawFunction.DiaphgragmWallType.BoreFoundationSteelCageDiaphragmWall
            pel = SplitContainer4.Panel2
        ElseIf TabControl1.SelectedIndex = 1 Then
            [type] = MxDrawFunction.DiaphgragmWallType.BoreFoundationSteelCage
            pel = SplitContainer3.Panel2
        Else
            Exit Sub
        End If

        ' The wall control is created and initialised only once, with the element, type and panel
        ' current at that moment. Later calls reuse it and only redraw, even after the node or tab
        ' changes.
        If wallCtrl Is Nothing Then
            wallCtrl = New RebarLib.UndergroundDiaphragmWallControl()
            wallCtrl.Init(Me.doc, curElement, [type], pel)
        End If
        wallCtrl.DrawUnderWallGraph(False)
    End Sub
#End Region

End Class
