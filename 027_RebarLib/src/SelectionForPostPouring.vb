' Lets the user pick a section picture for a component and fill in its parameters, then writes the
' picked section and the parameters back through RebarEngine.SqlRebarData. Excute builds the
' dialog and calls Init before ShowDialog. Load then fills a two-column grid with thumbnails and
' selects a cell. Each cell change calls ShowImagePanel, which renders the large picture and lays
' text boxes over it at XML-given positions. The text boxes share hintArr, preValue and
' selectTxtIndex with the focus and key handlers, and OkBtn_Click harvests them into inputParaDic
' for Excute to store.
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports ProjectXmlAndImge

Partial Public Class SelectionForPostPouring
    Implements RebarEngine.IBExcutePro

    ''' <summary>
    ''' Base folder of the .emf pictures used for the large section picture.
    ''' </summary>
    Dim path As String = RebarEngine.PubModule.CalDoc.SysPath & "RebarLib\VBPic\"              '文件路径
    ''' <summary>
    ''' When set, CalcTextSize and GetCaptionPt read width and height from here instead of from
    ''' ImagePanel.
    ''' </summary>
    Dim panelSize() As Integer = Nothing      '图片容器大小
    Private formSize As Size = New Size   '文本框大小  
    ''' <summary>
    ''' The picture currently painted by ImagePanel_Paint; ShowImagePanel replaces it and disposes
    ''' the old one.
    ''' </summary>
    Private beltBmp As Bitmap = Nothing    '选定的图片
    ''' <summary>
    ''' Property collections keyed by the XML name that ShowImagePanel builds, for example "KZ_Ⅰ_2".
    ''' </summary>
    Private beltXmlCol As Collection = Nothing
    ''' <summary>
    ''' Validation hint per overlay control, indexed by the same number stored in that control's
    ''' Tag.
    ''' </summary>
    Private hintArr() As String = Nothing    '所有提示
    '断面代码
    Dim bitIndexArr() As String = {""}
    Dim bitMapName As String = ""
    Dim classType As String = "KZ_"
    Dim hjdxz As String = ""
    Dim colValues As Collection = Nothing
    Public selectType As String = ""
    Public inputParaDic As Dictionary(Of String, String)    '输入字典 
    Dim preValue As String = ""   '预值
    ''' <summary>
    ''' -1 means no text box is being edited; TextClick uses it to ignore repeat clicks on the same
    ''' box.
    ''' </summary>
    Dim selectTxtIndex As Integer = -1
    '选择的编号（如“旁PD0-1”,则selectType为“1”；如“旁PD0”，则selecType为“”

    Private Sub SelectionForPostPouring_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Must be loaded before SetGridCell below, because selecting a cell triggers
        ' ShowImagePanel, which reads this collection.
        beltXmlCol = RebarEngine.XmlRebarData.LoadPostBeltXML()
        '加载列表
        '加载Grid列
        LoadGridView(BeltGridView, path)
        '设置初始选择
        Dim index As Integer = 0
        If Not String.IsNullOrWhiteSpace(selectType) Then
            If IsNumeric(selectType) Then
                ' Grid cell i carries tag i+1, so a stored selection of "3" maps back to cell
                ' index 2; blank or non-numeric selections fall back to the first cell.
                index = CInt(selectType) - 1
            End If
        End If
        SetGridCell(BeltGridView, index)
    End Sub

    ''' <summary>
    ''' 对话框初始化
    ''' </summary>
    Public Sub Init(ByVal classType As String, selectType As String, ByVal hjdxz As String, ByVal colValues As Collection)
        ' "GJKZ" is tested before "KZ" because a GJKZ class name also contains "KZ".
        If classType.Contains("GJKZ") Then
            classType = "GJKZ"
        ElseIf classType.Contains("KZ") Then
            classType = "KZ"
        ElseIf classType.Contains("BXB") Then
            classType = "BXB"
        ElseIf classType.Contains("GZ") Then
            classType = "GZ"
        Else
            classType = "KZ_"
        End If
        Me.classType = classType
        Me.selectType = selectType
        Me.colValues = colValues

        '计算numberArr
        hjdxz = hjdxz.Replace("A", "Ⅰ")
        ' When the value has a Ⅰ, five pictures are offered (base plus four suffixes); otherwise
        ' the grid shows only the base picture.
        If hjdxz.Contains("Ⅰ") Or hjdxz.Contains("A") Then
            bitIndexArr = {"", "a", "I", "b", "c"}
        End If
        ' The grid uses this value without the "PD" prefix, while bitMapName below gets the
        ' prefix; with classType "KZ_" and hjdxz "Ⅰ" the grid loads "Ⅰa.emf" but the panel loads
        ' "PDⅠ_2.emf".
        Me.hjdxz = hjdxz
        If (classType.Contains("KZ_")) Then
            hjdxz = "PD" & hjdxz
        End If
        bitMapName = hjdxz & "_"
    End Sub

    Private Sub SetGridCell(grid As DataGridView, index As Integer)
        ' Cells run left to right, two per row: index 3 gives row 1, column 1.
        Dim row As Integer = Math.Floor(index / 2)
        Dim col As Integer = index Mod 2
        ' Clearing first makes CurrentCellChanged fire even when the target cell is already
        ' current, so the panel is always built.
        grid.CurrentCell = Nothing
        grid.CurrentCell = grid.Rows(row).Cells(col)
    End Sub

    ''' <summary>
    ''' 加载图片到fridView
    ''' </summary>
    ''' <param name="GridView"></param>
    Private Sub LoadGridView(ByVal GridView As DataGridView, pathWay As String)
        GridView.Rows.Clear()

        Dim width As Integer = 200
        Dim height As Integer = 160
        Dim colBmp As New Collection
        Dim colTag As New Collection
        For i As Integer = 0 To bitIndexArr.Length - 1
            Dim numberIndex As String = hjdxz & bitIndexArr(i)
            Dim seq As String = ""
            If Not String.IsNullOrWhiteSpace(bitIndexArr(i)) Then
                ' The first picture keeps an empty tag; picture i (0-based) otherwise gets tag
                ' i+1, which becomes selectType.
                seq = i + 1
            End If
            Dim svrFileName As String = pathWay & "\" & numberIndex & ".emf"
            '加载图片
            Dim tmpBmp As Bitmap
            ' The image is copied into a new Bitmap inside Using, so the file is released once the
            ' copy is made.
            Using img As Image = System.Drawing.Image.FromFile(svrFileName)
                tmpBmp = New Bitmap(img)
            End Using

            colBmp.Add(tmpBmp)
            colTag.Add(seq)
        Next

        Dim colCount As Integer = colBmp.Count
        '加载行
        For i As Integer = 1 To colCount
            ' Collections are 1-based, so item i goes to row (i-1)\2; five pictures fill rows 0, 1
            ' and 2.
            Dim row As Integer = Math.Floor((i - 1) / 2)
            Dim col As Integer = (i - 1) Mod 2

            If col = 0 Then
                GridView.Rows.Add()
                GridView.Rows(row).Height = 168 '170.0 / 96.0 * 72
            End If
            GridView.Rows(row).Cells(col).Value = colBmp(i)
            GridView.Rows(row).Cells(col).Tag = colTag(i).ToString
            GridView.Rows(row).Cells(col).ToolTipText = colTag(i).ToString
            '奇数需要生成一个空白gridView
            If col = 0 And i = colBmp.Count Then
                Dim tmpBmp As New Bitmap(200, 160)
                GridView.Rows(row).Cells(1).Value = tmpBmp
            End If
        Next

    End Sub

    Private Sub BeltGridView_CurrentCellChanged(sender As Object, e As EventArgs) Handles BeltGridView.CurrentCellChanged
        ' Blank filler cells have no Tag and are skipped here.
        If BeltGridView.CurrentCell Is Nothing OrElse BeltGridView.CurrentCell.Tag Is Nothing Then
            Exit Sub
        End If

        '断面发生变化时，根据当前选择的断面生成confic、并将自动输入生成断面图片
        '获取当前配置名称
        selectType = BeltGridView.CurrentCell.Tag.ToString

        Dim itemName As String = bitMapName
        If IsNumeric(selectType) Then
            ' The base picture (empty tag) uses bitMapName alone, e.g. "PDⅠ_"; others append the
            ' number, e.g. "PDⅠ_2".
            itemName = bitMapName & selectType
        End If
        '刷新图片Pnl
        ShowImagePanel(itemName)
    End Sub


    ''' <summary>
    ''' 显示ImagePanel
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Public Sub ShowImagePanel(ByVal name As String)
        '根据图片大小，设置文本框大小和字体大小
        Dim textSize As Integer = CalcTextSize()
        ImagePanel.Font = New Font("宋体", textSize, FontStyle.Bold)

        Dim g As Graphics = Me.CreateGraphics
        '获取文本框大小
        Dim captionSize As SizeF = g.MeasureString("外皮关联", ImagePanel.Font)
        formSize = New Size(captionSize.Width, captionSize.Height)
        g.Dispose()
        '加载图片
        Dim oldBmp As Bitmap = beltBmp
        beltBmp = LoadBeltBmp(name)
        ' The old bitmap is disposed only after the new one exists, so Paint never meets a
        ' disposed image.
        If oldBmp IsNot Nothing Then oldBmp.Dispose()
        '刷新PnlBitMap
        ImagePanel.Refresh()
        '清空Panel
        ImagePanel.Controls.Clear()
        'Xml的名称
        Dim xmlName As String = classType & name.Replace("PD", "")
        If classType = "BXB" Then
            xmlName = xmlName.Replace("Ⅰ", "A")
        End If
        '刷新属性(Tag表示控件位置)
        Dim PropertyCol As Collection = beltXmlCol.Item(xmlName)

        Dim valueIndex As String = colValues.Item("Value").ToString
        Dim isEdit As Boolean = False
        ' Stored values replace the XML defaults only when the component's saved "Value" names
        ' this same section; otherwise every box shows the XML default.
        If xmlName = valueIndex Then
            isEdit = True
        End If

        hintArr = Nothing
        Dim index As Integer = 0

        For Each tmp As DataStructureLib.PropertyItemData In PropertyCol
            Dim nodeTmp As Xml.XmlElement = tmp.Node
            Dim controlType As String = "Text"

            Dim capList As String = nodeTmp.GetAttribute("cap")
            Dim value As String = nodeTmp.GetAttribute("Value")
            If isEdit Then
                If colValues.Contains(capList) Then
                    value = colValues(capList).ToString
                End If
            End If

            Dim x As Integer = nodeTmp.GetAttribute("XPos")
            Dim y As Integer = nodeTmp.GetAttribute("YPos")
            Dim hint As String = nodeTmp.GetAttribute("hint").ToString

            If controlType.Equals("Combobox") Then
                Dim buttonValue As String = nodeTmp.GetAttribute("Combobox")
                Dim cbxLoca As PointDouble = GetCaptionPt(x, y, 1)
                DrawCombobox(cbxLoca, capList, index, ImagePanel)
            Else
                Dim cptLoca As PointDouble = GetCaptionPt(x, y)
                DrawCaption(cptLoca, capList, value, index, textSize, ImagePanel)
            End If
            '添加提示信息
            If hintArr Is Nothing Then
                ReDim hintArr(0)
            Else
                ReDim Preserve hintArr(index)
            End If
            hintArr(index) = hint
            index = index + 1
        Next

    End Sub


    ''' <summary>
    ''' Maps a point given on a 698 by 536 reference drawing onto the panel, keeping the aspect
    ''' ratio and centring the drawing.
    ''' </summary>
    Private Function GetCaptionPt(x As Integer, y As Integer, Optional style As Integer = 0) As PointDouble
        Dim xbl As Double = ImagePanel.Width / 698
        Dim ybl As Double = ImagePanel.Height / 536
        If Not panelSize Is Nothing Then
            xbl = panelSize(0) / 698
            ybl = panelSize(1) / 536
        End If
        '获取按宽度缩放后的距离和按高度缩放后的距离
        Dim k As Double = 698 / 536  '默认图形的实际宽高比

        Dim panelK As Double = ImagePanel.Width / ImagePanel.Height
        Dim moveX As Double = 0
        Dim moveY As Double = 0
        ' Panel 1000×536: panelK≈1.87 > k, drawn width = k×536 = 698, moveX = (1000-698)/2 = 151
        ' and xbl = 1, so x=100 lands at 251.
        If panelK > k Then '如果窗体过宽，则偏移X的值
            Dim tmpH As Double = k * ImagePanel.Height
            moveX = (ImagePanel.Width - tmpH) / 2
            xbl = tmpH / 698
        ElseIf panelK < k Then   '如果窗体过高，则偏移y的值
            Dim tmpW As Double = ImagePanel.Width / k
            moveY = (ImagePanel.Height - tmpW) / 2
            ybl = tmpW / 536
        End If

        Dim newx As Double
        Dim newy As Double
        Dim textpos As PointDouble = Nothing

        If style = 0 Then
            newx = x * xbl + moveX
            ' Style 0 lifts the box by its own height plus 5 pixels so it sits just above the
            ' anchor point.
            newy = y * ybl - formSize.Height - 5 + moveY
            textpos = New PointDouble(newx, newy)
        Else
            ' Style 1 shifts 15 pixels right and keeps the anchor's height.
            newx = x * xbl + 15 + moveX
            newy = y * ybl + moveY
            textpos = New PointDouble(newx, newy)
        End If
        Return textpos
    End Function

    Public Sub DrawCaption(ByVal pt As PointDouble, name As String, value As String, index As Integer, textSize As Integer, ByRef pnlbmp As Panel)
        Dim txtCaptionName As New TextBox
        txtCaptionName.Location = PointDblToPoint(pt)
        txtCaptionName.Text = value
        txtCaptionName.Name = name
        txtCaptionName.Tag = index
        txtCaptionName.TabStop = False
        txtCaptionName.Height = formSize.Height
        txtCaptionName.Width = formSize.Width
        txtCaptionName.TextAlign = HorizontalAlignment.Center
        txtCaptionName.BackColor = Color.Black
        txtCaptionName.ForeColor = Color.Green
        txtCaptionName.BorderStyle = BorderStyle.None
        pnlbmp.Controls.Add(txtCaptionName)
        ' Each box gets the same five handlers, which locate hints and neighbours through the
        ' box's Tag.
        AddHandler txtCaptionName.KeyDown, AddressOf TextKeyDown
        AddHandler txtCaptionName.Leave, AddressOf TextLeave
        AddHandler txtCaptionName.Enter, AddressOf TextEnter
        AddHandler txtCaptionName.Click, AddressOf TextClick
        AddHandler txtCaptionName.TextChanged, AddressOf TextChange
    End Sub

    Private Sub TextChange(sender As Object, e As EventArgs)
        ' Width grows at one eighth of the base width per character and never shrinks: base 80
        ' gives 10 pixels per character, so 8 characters need (8+1)×10 = 90 > 80 and the box
        ' widens to 90.
        Dim curTextWidth As Integer = (TryCast(sender, TextBox).Text.Length + 1) * CInt(formSize.Width / 8)
        If curTextWidth > formSize.Width Then
            TryCast(sender, TextBox).Size = New Size((TryCast(sender, TextBox).Text.Length + 1) * CInt(formSize.Width / 8), formSize.Height)
        End If
    End Sub

    Private Sub TextClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A second click on the box being edited is ignored so preValue keeps the value from
        ' before editing.
        If selectTxtIndex = CInt(TryCast(sender, TextBox).Tag.ToString) Then
            Exit Sub
        End If
        selectTxtIndex = CInt(TryCast(sender, TextBox).Tag.ToString)
        preValue = TryCast(sender, TextBox).Text   '获取上一个值
        TryCast(sender, TextBox).BackColor = Color.White
        TryCast(sender, TextBox).ForeColor = Color.Black
        '全选内容
        If Not IsNumeric(preValue) Then
            TryCast(sender, TextBox).Select(0, TryCast(sender, TextBox).Text.Length)
        End If
    End Sub

    Private Sub TextEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        preValue = TryCast(sender, TextBox).Text   '获取上一个值
        TryCast(sender, TextBox).BackColor = Color.White
        TryCast(sender, TextBox).ForeColor = Color.Black
        '全选内容
        If Not IsNumeric(preValue) Then
            TryCast(sender, TextBox).Select(0, TryCast(sender, TextBox).Text.Length)
        End If
    End Sub

    Private Sub TextLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpTxt As TextBox = CType(sender, TextBox)
        Dim hint As String = hintArr(CInt(tmpTxt.Tag))
        ' Input is upper-cased, Ⅴ becomes 罒 and Ⅰ is removed before validation, and this converted
        ' text is what is kept.
        Dim newValue As String = tmpTxt.Text.ToUpper.Replace("Ⅴ", "罒").Replace("Ⅰ", "")
        Dim Messsage As String = ""
        ' Empty text skips validation and is accepted.
        If newValue.Length > 0 Then
            ' Validation uses the hint stored for this box; on failure the box reverts to the text
            ' captured on Enter or Click and takes focus again.
            If Not RegexLib.RegexClass.Verify(hint, newValue, Messsage) Then
                MsgBox(Messsage, MsgBoxStyle.Information, "提示")
                tmpTxt.BackColor = Color.Black
                tmpTxt.ForeColor = Color.Green
                tmpTxt.Text = preValue
                TryCast(sender, TextBox).Parent.Controls(CInt(TryCast(sender, TextBox).Tag.ToString)).Select()
                Exit Sub
            End If
        End If
        tmpTxt.BackColor = Color.Black
        tmpTxt.ForeColor = Color.Green
        tmpTxt.Text = newValue
        selectTxtIndex = -1
        If panelSize IsNot Nothing Then

        End If
    End Sub

    ''' <summary>
    ''' 按回车跳转到下一个控件
    ''' </summary>
    Private Sub TextKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            '获取下一个控件的位置并选中
            Dim controlCount As Integer = TryCast(sender, TextBox).Parent.Controls.Count
            Dim nextControlIndex As Integer = CInt(TryCast(sender, TextBox).Tag.ToString) + 1
            ' Enter or Tab moves to the control at Tag+1, wrapping to the first control after the
            ' last.
            If nextControlIndex >= controlCount Then
                TryCast(sender, TextBox).Parent.Controls(0).Select()
            Else
                TryCast(sender, TextBox).Parent.Controls(nextControlIndex).Select()
            End If
        End If

    End Sub

    Public Sub DrawCombobox(pt As PointDouble, name As String, index As Integer, ByRef pnlbmp As Panel)
        Dim cbx As New ComboBox
        cbx.Location = PointDblToPoint(pt)
        cbx.Name = name
        ' Shares the index numbering with the text boxes so hint lookup and Enter/Tab navigation
        ' treat both alike.
        cbx.Tag = index
        cbx.TabStop = False
        cbx.Items.Add("双面支模")
        cbx.Items.Add("单面支模")
        cbx.BackColor = Color.White
        cbx.ForeColor = Color.Black
        pnlbmp.Controls.Add(cbx)
        AddHandler cbx.MouseHover, AddressOf ComBoxMouseHover
        AddHandler cbx.KeyDown, AddressOf ComboBoxKeyDown
        AddHandler cbx.Leave, AddressOf ComboBoxLeave
        AddHandler cbx.Enter, AddressOf ComboBoxEnter
        AddHandler cbx.Click, AddressOf ComboBoxClick
    End Sub

    Public Function LoadBeltBmp(ByVal name As String) As Bitmap
        '加载图片
        Dim svrFileName As String = path & "\" & name & ".emf"
        Dim beltBmp As Imaging.Metafile = DecryptClass.Decrypt_emf(svrFileName)
        '将图片等比例缩放
        Dim xbl As Double = beltBmp.Width / ImagePanel.Width
        Dim ybl As Double = beltBmp.Height / ImagePanel.Height '获取按宽度缩放后的距离和按高度缩放后的距离

        Dim bl As Double = 1
        If xbl > ybl Then ''如果宽度缩放比高度缩放大，则将按宽度缩放比例作为缩放，反之亦然
            bl = xbl
        Else
            bl = ybl
        End If
        '将图片按bl比例缩放
        Dim newWidth As Integer = beltBmp.Width / bl
        Dim newHeight As Integer = beltBmp.Height / bl

        ' Centres the picture on the unused axis: (698-521)/2 = 88.5, which Integer conversion
        ' rounds to 88, and 0 vertically.
        Dim moveX As Integer = (Math.Abs(newWidth - ImagePanel.Width)) / 2
        Dim moveY As Integer = (Math.Abs(newHeight - ImagePanel.Height)) / 2
        Dim newBounds As New RectangleF(moveX, moveY, newWidth, newHeight)


        Dim newBmp As Bitmap = New Bitmap(ImagePanel.Width, ImagePanel.Height)
        Dim g As Graphics = Graphics.FromImage(newBmp)
        ' The area outside the picture stays black, matching the text boxes' black background.
        g.Clear(Color.Black)

        '绘制emf
        g.DrawImage(beltBmp, newBounds)
        g.Dispose()
        beltBmp.Dispose()
        Return newBmp
    End Function

    ''' <summary>
    ''' 计算文字大小
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CalcTextSize() As Integer
        '字号
        Dim minWidth As Integer = 536
        If Not panelSize Is Nothing Then
            minWidth = Math.Min(panelSize(0), panelSize(1))
        Else
            minWidth = Math.Min(ImagePanel.Width, ImagePanel.Height)
        End If

        ' A panel of 698×536 gives 536/988×40 ≈ 21.7, ceiling 22, halved 11, plus 2 = font size
        ' 13.
        Dim textSize As Integer = Math.Ceiling(minWidth / 988 * 40) / 2 + 2
        Return textSize

    End Function

    ''' <summary>
    ''' 绘制断面图片
    ''' </summary>
    Private Sub ImagePanel_Paint(sender As Object, e As PaintEventArgs) Handles ImagePanel.Paint
        ' With no picture the overlay controls are removed and the panel is shown plain black.
        If beltBmp Is Nothing Then '如果图片为空时，
            ImagePanel.Controls.Clear()
            ImagePanel.BackColor = Color.Black
            Exit Sub
        End If
        ' The bitmap is built at panel size, so this draws it 1:1 until a resize stretches it
        ' before SizeChanged rebuilds it.
        e.Graphics.DrawImage(beltBmp, 0, 0, ImagePanel.Width, ImagePanel.Height)
    End Sub

    ''' <summary>
    ''' Imagepanel大小发生变化时，自动重新生成断面图片
    ''' </summary>
    Private Sub ImagePanel_SizeChanged(sender As Object, e As EventArgs) Handles ImagePanel.SizeChanged
        ' The base picture has an empty selectType, so it is not rebuilt on resize.
        If String.IsNullOrWhiteSpace(selectType) Then
            Exit Sub
        End If
        ShowImagePanel(bitMapName & selectType)
    End Sub


    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        '获取所有TextBox的名称和值，并存放在inputParaDic里
        inputParaDic = New Dictionary(Of String, String)
        For i As Integer = 0 To ImagePanel.Controls.Count - 1
            If TypeOf ImagePanel.Controls.Item(i) Is TextBox Then
                Dim txt As TextBox = TryCast(ImagePanel.Controls.Item(i), TextBox)
                ' Each text box is keyed by its Name, the XML "cap" attribute; names must be
                ' unique because Dictionary.Add throws on a repeated key.
                inputParaDic.Add(txt.Name, txt.Text)
            End If
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' 点击编辑按钮
    ''' </summary>
    ''' <param name="ExProInfo"></param>
    ''' <returns></returns>
    Public Function Excute(ExProInfo As RebarEngine.ExcuteProInfo) As Boolean Implements RebarEngine.IBExcutePro.Excute
        Dim cBase As RebarEngine.Calculate.CalBase = ExProInfo.CBase
        Dim calClass As String = cBase.ClassName
        ' Only classes whose name contains "_" are handled; returning False leaves the value
        ' unedited.
        If Not calClass.Contains("_") Then
            Return False
        End If
        Dim classID As Integer = cBase.Pubid
        '判断编号是否有多余的属性，如有将多余的属性分离出来再放回去
        Dim hjdxz As String = ExProInfo.Pro.NewValue
        Dim bjlx As String = hjdxz
        Dim fwLine As String = ""
        ' A value ending in Ⅰ or A is split before its last character: "XYⅠ" gives bjlx "XY" and
        ' fwLine "Ⅰ".
        If hjdxz.Contains("Ⅰ") Or hjdxz.Contains("A") Then
            bjlx = hjdxz.Substring(0, hjdxz.Length - 1)
            fwLine = hjdxz.Replace(bjlx, "")
        End If
        '获取所有已有属性
        Dim PropertyCol As Collection = cBase.ProperPro.ToCollection
        Dim namevalue As String = PropertyCol("namevalue").ToString
        Dim selPostPouring As New SelectionForPostPouring
        selPostPouring.StartPosition = FormStartPosition.CenterParent
        ' Init takes bjlx as the class type, fwLine as the selection and the "namevalue" property
        ' as the section code.
        selPostPouring.Init(bjlx, fwLine, namevalue, PropertyCol)
        '如果返回值为ok，则获取输入的值，并重新更新到数据库，
        If selPostPouring.ShowDialog = DialogResult.OK Then
            '将所选的断面存放到数据库中
            If IsNumeric(selPostPouring.selectType) Then
                bjlx = bjlx & selPostPouring.selectType
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(cBase.Id, ExProInfo.Pro.IndexName, bjlx)
            End If

            '更新构件属性
            For Each kvp As KeyValuePair(Of String, String) In selPostPouring.inputParaDic
                Dim nameStr As String = kvp.Key
                Dim valueStr As String = kvp.Value
                ' Parameters are stored against Pubid, while the section above is stored against
                ' Id.
                RebarEngine.SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(classID, nameStr, valueStr)
            Next
        End If
        ' True is returned whether the dialog was confirmed or cancelled.
        Return True
    End Function

End Class
