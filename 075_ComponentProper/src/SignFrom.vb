''' <summary>
''' A symbol-picker form that reads eight categories of comma-separated symbols from a sectioned
''' text file and draws the current tab's category into a shared bitmap as a 12-column grid. Moving
''' the pointer over a panel moves one shared button onto the cell under it and shows that symbol in
''' TBoxLook. Clicking the button inserts the symbol into the grid cell being edited through list.
''' The bitmap, its Graphics and the button are shared by all eight panels, so each tab change must
''' rebuild the bitmap. The cell size comes from the button, so drawing and hit-testing agree.
''' </summary>
Public Class SignFrom
    ''' <summary>
    ''' Off-screen image that every panel's Paint handler draws. loadSign disposes and rebuilds it
    ''' together with g.
    ''' </summary>
    Private bmp As Bitmap
    Private g As Graphics
    ''' <summary>
    ''' A single hover button is reused across all panels. Its 40x30 size from SetButton is also the
    ''' grid cell size.
    ''' </summary>
    Dim btn As New Button
    ''' <summary>
    ''' These arrays stay Nothing when their section or its Char= line is missing from the file, and
    ''' loadSign and mosMove then do nothing for that tab.
    ''' </summary>
    Private oftenSigns As String() = Nothing '常用符号数组
    Private zhouSigns As String() = Nothing '轴标注
    Private numSigns As String() = Nothing '数字序号
    Private dwSigns As String() = Nothing '计量单位
    Private tsSigns As String() = Nothing
    Private mathSigns As String() = Nothing
    Private bdSigns As String() = Nothing
    Private xlSigns As String() = Nothing
    ''' <summary>
    ''' Must be assigned before the button is clicked, because btn_mouseclick reads it without a
    ''' null check.
    ''' </summary>
    Public list As ListEidt

    ''' <summary>
    ''' Each "[section]" header must be followed directly by one "Char=a,b,c" line, which is
    ''' consumed inside its Case, so the read at the loop's end fetches the next header.
    ''' </summary>
    Private Sub SignFrom_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim Cfgpath As String
        Dim SReader As IO.StreamReader
        Dim ReadCfgLine As String
        Dim CfgLine As String
        Dim SrTmp As String
        Cfgpath = SysPath & "\Data\Default\char.txt"
        ' Encoding.Default is the system ANSI code page, so the file must be saved in that
        ' encoding for the symbols to read correctly.
        SReader = New IO.StreamReader(Cfgpath, System.Text.Encoding.Default)
        ReadCfgLine = Trim(SReader.ReadLine)
        ' Trim turns the end-of-file Nothing into an empty string, so the Length check ends the
        ' loop. It also ends at the first blank line, leaving any later sections unread.
        Do While Not ReadCfgLine Is Nothing AndAlso ReadCfgLine.Length > 0
            CfgLine = ReadCfgLine
            Select Case CfgLine
                Case "[常用]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    ' If a header is not followed by a Char= line, that line is still consumed and
                    ' then discarded by the next read, so a header directly after another header
                    ' is skipped. Example: "Char=α,β" becomes {"α","β"}.
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        oftenSigns = SrTmp.Split(","c)
                    End If
                Case "[轴标注]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        zhouSigns = SrTmp.Split(","c)
                    End If
                Case "[数字序号]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        numSigns = SrTmp.Split(","c)
                    End If
                Case "[计量单位]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        dwSigns = SrTmp.Split(","c)
                    End If
                Case "[特殊符号]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        tsSigns = SrTmp.Split(","c)
                    End If
                Case "[数学符号]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        mathSigns = SrTmp.Split(","c)
                    End If
                Case "[标点符号]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        bdSigns = SrTmp.Split(","c)
                    End If
                Case "[希腊语字符]"
                    ReadCfgLine = Trim(SReader.ReadLine)
                    If ReadCfgLine.Contains("Char=") Then
                        SrTmp = ReadCfgLine.Replace("Char=", "")
                        xlSigns = SrTmp.Split(","c)
                    End If

            End Select
            ReadCfgLine = Trim(SReader.ReadLine)
        Loop
        SReader.Close()
        ' SetButton must run before loadSign, because loadSign takes the cell size from btn. The
        ' click handler is attached only once, here.
        SetButton()
        loadSign(PnlOften, oftenSigns)
        AddHandler btn.MouseClick, AddressOf btn_mouseclick
    End Sub
    Private Sub SetButton()
        btn.Visible = False
        btn.Width = 40
        btn.Height = 30
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The case numbers assume the tab pages are in the same order as the category comments.
        Select Case TabControl1.SelectedIndex
            Case 0 '常用
                loadSign(PnlOften, oftenSigns)
            Case 1 '轴标注
                loadSign(PnlZhou, zhouSigns)
            Case 2 '数字序号
                loadSign(PnlNum, numSigns)
            Case 3 '计量单位
                loadSign(PnlDw, dwSigns)

            Case 4 '特殊符号
                loadSign(PnlTs, tsSigns)

            Case 5 '数学符号
                loadSign(PnlMath, mathSigns)

            Case 6 '标点符号
                loadSign(PnlBd, bdSigns)

            Case 7 '希腊语字符
                loadSign(PnlXL, xlSigns)

        End Select
    End Sub

#Region "常用"

    ''' <summary>
    ''' All eight Paint handlers draw the shared bitmap at the origin. This is why the bitmap must
    ''' be rebuilt for the tab being shown.
    ''' </summary>
    Private Sub PnlOften_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlOften.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub

    Private Sub PnlOften_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlOften.MouseMove
        ' Each MouseMove handler passes its own panel and array, so hit-testing uses the same
        ' array that loadSign drew.
        mosMove(PnlOften, oftenSigns, e.Location)
    End Sub

#End Region

#Region "轴标注"
    Private Sub PnlZhou_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlZhou.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub

    Private Sub PnlZhou_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlZhou.MouseMove
        mosMove(PnlZhou, zhouSigns, e.Location)
    End Sub
#End Region

#Region "数字序号"

    Private Sub PnlNum_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlNum.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
    Private Sub PnlNum_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlNum.MouseMove
        mosMove(PnlNum, numSigns, e.Location)
    End Sub

#End Region

#Region "计量单位"
    Private Sub PnlDw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlDw.MouseMove
        mosMove(PnlDw, dwSigns, e.Location)
    End Sub

    Private Sub PnlDw_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlDw.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
#End Region

#Region "特殊符号"
    Private Sub PnlTs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlTs.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
    Private Sub PnlTs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlTs.MouseMove
        mosMove(PnlTs, tsSigns, e.Location)
    End Sub

#End Region

#Region "数学符号"
    Private Sub PnlMath_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlMath.MouseMove
        mosMove(PnlMath, mathSigns, e.Location)
    End Sub
    Private Sub PnlMath_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlMath.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
#End Region

#Region "标点符号"
    Private Sub PnlBd_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlBd.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
    Private Sub PnlBd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlBd.MouseMove
        mosMove(PnlBd, bdSigns, e.Location)
    End Sub
#End Region

#Region "希腊语字符"
    Private Sub PnlXL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlXL.MouseMove
        mosMove(PnlXL, xlSigns, e.Location)
    End Sub
    Private Sub PnlXL_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlXL.Paint
        If Not bmp Is Nothing Then
            e.Graphics.DrawImage(bmp, 0, 0)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The bitmap is sized from PnlOften whatever panel is passed, so every panel is expected to be
    ''' the same size. Symbol n goes to row Int(n/12) and column n Mod 12. For example, n = 13 is
    ''' drawn in the 40x30 rectangle at (40,30).
    ''' </summary>
    Private Sub loadSign(ByVal pnl As Panel, ByVal signs As String())
        If signs Is Nothing Then Exit Sub
        If Not g Is Nothing Then g.Dispose()
        If Not bmp Is Nothing Then bmp.Dispose()
        bmp = New Bitmap(PnlOften.Width, PnlOften.Height)
        g = Graphics.FromImage(bmp)

        Dim f As New Font("宋体", 10, FontStyle.Regular)
        Dim sf As New StringFormat

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        ' The first Refresh repaints the panel while the new bitmap is still blank, and the second
        ' shows the drawn symbols.
        pnl.Refresh()


        Dim i As Integer = 0
        For index As Integer = 0 To signs.Length - 1
            i = CInt(Int(index / 12))
            Dim rec As New Rectangle(New Point((index Mod 12) * btn.Width, i * btn.Height), New Size(btn.Width, btn.Height))
            g.DrawString(signs(index), f, Brushes.Black, rec, sf)
        Next

        pnl.Refresh()
        f.Dispose()
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Maps the pointer to a cell with the same 12-column layout. For example, pt (95,40) gives x =
    ''' Int(95/40) = 2 and y = Int(40/30) = 1, so the index is 1*12+2 = 14. Only indexes within the
    ''' array move the button, and the y &lt; 12 test limits reachable symbols to 144.
    ''' </summary>
    Private Sub mosMove(ByVal pnl As Panel, ByVal signs As String(), ByVal pt As Point)
        Dim x As Integer = CInt(Int(pt.X / btn.Width))
        Dim y As Integer = CInt(Int(pt.Y / btn.Height))
        If Not signs Is Nothing Then
            If signs.Length = 0 Then Exit Sub
            If x < 12 AndAlso y < 12 And (y * 12 + x) < signs.Length Then
                btn.Location = New Point(x * btn.Width, y * btn.Height)
                btn.Text = signs(y * 12 + x)
                ' Adding the button to this panel's Controls moves it off whichever panel held it
                ' before.
                If Not pnl.Controls.Contains(btn) Then pnl.Controls.Add(btn)
                btn.Visible = True
            End If
            ' This runs even when the pointer is past the last symbol, so the box keeps showing
            ' the last symbol hovered.
            TBoxLook.Text = btn.Text
        End If

    End Sub

    ''' <summary>
    ''' Replaces the current selection in the edit text with the button's symbol, writes the result
    ''' to the current cell, and reopens editing with the caret after the insert. For example,
    ''' "abcd" with index 2 and length 0 plus "°" gives "ab°cd" with the caret at 3.
    ''' </summary>
    Private Sub btn_mouseclick()
        If list.CellEdit Is Nothing Then Exit Sub
        If list.CellEdit.EditingControlDataGridView.EditingControl Is Nothing Then Exit Sub

        Dim index As Integer = list.CellEdit.SelectionStart
        Dim leng As Integer = list.CellEdit.SelectionLength
        ' When list.Text is Nothing the cell text is replaced outright. Otherwise the symbol is
        ' spliced in at the selection.
        If list.Text Is Nothing Then
            list.CellEdit.Text = btn.Text
        Else
            list.CellEdit.Text = list.CellEdit.Text.Remove(index, leng).Insert(index, btn.Text)
        End If
        list.CellEdit.EditingControlDataGridView.CurrentCell.Value = list.CellEdit.Text
        ' BeginEdit(False) reopens editing without selecting all the text, so the caret can be
        ' placed. The cast assumes the cell uses a text-box editing control.
        list.CellEdit.EditingControlDataGridView.BeginEdit(False)
        CType(list.CellEdit.EditingControlDataGridView.EditingControl,  _
            DataGridViewTextBoxEditingControl).SelectionStart = index + btn.Text.Length ' 当前光标放在输入内容的右边
    End Sub

    ''' <summary>
    ''' Only closes the form. The bitmap and Graphics are left as they are.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
