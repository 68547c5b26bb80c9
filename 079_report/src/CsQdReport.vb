' Prints and exports a five-column report of a tree of rows read from a TreeListView, drawing each
' page on a PrintDocument and optionally writing the same rows to an .xls workbook. Init hooks the
' print events and the export button, and Clear unhooks them. During printing, BeginPrint resets
' the traversal cursor and fonts, PrintPage lays out caption, header, column titles and data rows,
' and EndPrint frees the fonts. Both printing and export walk the tree depth-first through the
' shared curItem and itemIdx cursor, and each row is styled according to its tree level.
Imports System.Drawing.Printing

Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Public Class CsQdReport
  Inherits ReportBaseClass

  ''' <summary>
  ''' True when the page now being laid out is one the user asked for; when False, the page is
  ''' measured and the cursor advanced, but nothing is drawn.
  ''' </summary>
  Private needPrint As Boolean
  ''' <summary>
  ''' Count of pages actually emitted in this print job, compared with allowPages.Count to stop the
  ''' job early.
  ''' </summary>
  Private printed As Integer = 0

  ''' <summary>
  ''' Keeps the margin setup in BeginPrint to the first print job, so the same margins are not
  ''' reassigned on later jobs.
  ''' </summary>
  Private isfirst As Boolean = False

  ''' <summary>
  ''' Returns False without hooking anything when the tree is empty, so that later code reading
  ''' data.Items(0) always has a first row to start from.
  ''' </summary>
  Public Overloads Function Init(ByRef data As TreeListView, ByRef docPrint As PrintDocument, ByVal levelnum As Integer) As Boolean
    If data.Items.Count = 0 Then
      Return False
    End If
    MyBase.Init(data, docPrint, levelnum)
    ' Each handler added here has a matching RemoveHandler in Clear; calling Init twice without
    ' Clear would attach the handlers twice and draw each page twice.
    AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
    AddHandler print.docPrint.EndPrint, AddressOf EndPrint
    AddHandler print.docPrint.PrintPage, AddressOf PrintPage
    AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
    AddHandler print.btnExpExcel.Click, AddressOf ExpExcel

    SetFields()

    Return True
  End Function

  ''' <summary>
  ''' Must be paired with a successful Init; it detaches exactly the five handlers Init attached.
  ''' </summary>
  Public Overloads Sub Clear()
    RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
    RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
    RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
    RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
    RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel
  End Sub

  ''' <summary>
  ''' Defines the five printed columns. Their widths of 40, 150, 40, 80 and 357 add up to 667, and
  ''' PrintPage later overwrites the last width to fill whatever margin width the page really has.
  ''' </summary>
  Private Sub SetFields()
    ReDim fields(4)

    fields(0) = New PrintField
    fields(0).title = "序号"
    fields(0).width = 40
    fields(0).AutoWrap = True

    fields(1) = New PrintField
    fields(1).title = "项目名称/构件位置"
    fields(1).width = 150
    fields(1).AutoWrap = True

    fields(2) = New PrintField
    fields(2).title = "单位"
    fields(2).width = 40
    fields(2).AutoWrap = True

    fields(3) = New PrintField
    fields(3).title = "工程量"
    fields(3).width = 80
    fields(3).AutoWrap = True

    fields(4) = New PrintField
    fields(4).title = "计算式子"
    fields(4).width = 357
    fields(4).AutoWrap = True
  End Sub

  ''' <summary>
  ''' Runs once per print job before any page. It recreates the fonts that EndPrint disposes, puts
  ''' the traversal back at the first root item, and sets needCalcHeight so that line heights and
  ''' the page list are recomputed for this printer.
  ''' </summary>
  Protected Overloads Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
    fontCaption = New Font("宋体", 18, FontStyle.Bold)
    fontTitle = New Font("宋体", 11, FontStyle.Bold)
    fontHead = New Font("宋体", 9)
    fontTail = New Font("宋体", 9)
    fontData = New Font("宋体", 9)
    fbFont = New Font("宋体", 9, FontStyle.Bold)
    boldPen = New Pen(Color.Black, 1)

    curItem = data.Items(0)
    itemIdx(curItem.Level) = 0


    ' The 80 side margins and 100 top and bottom margins are in hundredths of an inch, so on an
    ' 827-wide A4 page the printable width is 827 - 160 = 667, which matches the default column
    ' widths.
    If isfirst = False Then '设置页边距，实现在纸张中间打印
      print.docPrint.DefaultPageSettings.Margins.Right = 80 '设置页面的右边边距
      print.docPrint.DefaultPageSettings.Margins.Left = 80 '设置页面的左边边距
      print.docPrint.DefaultPageSettings.Margins.Top = 100  '设置页面的上边边距
      print.docPrint.DefaultPageSettings.Margins.Bottom = 100  '设置页面的下边边距
      isfirst = True
    End If

    needCalcHeight = True

    thisPage = 1

    printed = 0
  End Sub

  ''' <summary>
  ''' Disposes the objects created in BeginPrint, so BeginPrint must run again before another
  ''' PrintPage.
  ''' </summary>
  Protected Overloads Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
    fontCaption.Dispose()
    fontTitle.Dispose()
    fontHead.Dispose()
    fontTail.Dispose()
    fontData.Dispose()
    fbFont.Dispose()
    boldPen.Dispose()
  End Sub

  ''' <summary>
  ''' Handles one PrintPage event. It may lay out several pages silently to skip ones the user did
  ''' not select, and then draws one selected page.
  ''' </summary>
  Protected Overloads Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
    Dim gdi As Graphics = e.Graphics

    curX = e.MarginBounds.Left
    curY = e.MarginBounds.Top

    margin = e.MarginBounds

    measureSize.Height = margin.Height

    ' The last column takes the leftover width. For example, a margin width of 690 gives 690 - 310
    ' = 380.
    fields(4).width = margin.Width - fields(0).width - fields(1).width - fields(2).width - fields(3).width

    ' Line heights depend on the printer's Graphics, so they are measured on the first page of
    ' each job. GetAllpages runs once with them before any data is drawn.
    If needCalcHeight Then
      iCaption = fontCaption.GetHeight(gdi)
      iTitle = fontTitle.GetHeight(gdi) + 2
      iHead = fontHead.GetHeight(gdi) + 2
      iTail = fontTail.GetHeight(gdi) + 2
      iData = fontData.GetHeight(gdi)

      iTailY = e.MarginBounds.Bottom

      GetAllpages(gdi)

      needCalcHeight = False
    End If


    ' Each pass lays out one page number. Passes for pages that were not selected draw nothing but
    ' still advance curItem and thisPage. The loop ends after a drawn page, or when the data runs
    ' out.
    While True
      curX = e.MarginBounds.Left
      curY = e.MarginBounds.Top
      ' An empty allowPages means that every page is printed.
      needPrint = If(allowPages.Count = 0 OrElse allowPages.Contains(thisPage), True, False)

      PrintCaption(gdi)

      PrintHead(gdi)

      ' Remembers the top of the column-title band so that the vertical grid lines can be drawn
      ' from there down to the last data row once PrintData has moved curY.
      Dim jj As Integer = curY
      PrintTitle(gdi)

      e.HasMorePages = PrintData(e)

      If needPrint Then
        gdi.DrawLine(boldPen, margin.Left, jj, margin.Left, curY)
        gdi.DrawLine(boldPen, margin.Right, jj, margin.Right, curY)
        Dim xxx As Integer = curX
        ' Draws thin inner lines at the four boundaries between the five columns; the outer edges
        ' were already drawn with the bold pen.
        For i As Integer = 0 To fields.Length - 2
          xxx += fields(i).width
          gdi.DrawLine(Pens.Black, xxx, jj, xxx, curY)
        Next
        ' Only the final page gets a closing bold bottom border; the other pages end on the thin
        ' separator of their last row.
        If e.HasMorePages = False Then
          gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
        End If
      End If
      thisPage += 1
      If needPrint Then
        Exit While
      Else
        If e.HasMorePages = False Then
          Exit While
        End If
      End If
    End While

    ' Example: with allowPages {2, 3}, the first event silently lays out page 1 and draws page 2,
    ' and the second event draws page 3. At that point printed = 2 equals the count, so the job
    ' stops even if data remains.
    printed += 1
    If printed = allowPages.Count Then
      e.HasMorePages = False
    End If

    MyBase.PrintPage(sender, e)
  End Sub

  Protected Overloads Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)

  End Sub

  ''' <summary>
  ''' Draws the report title centred across the full margin width in the caption font, and moves
  ''' curY down by one caption height.
  ''' </summary>
  Private Sub PrintCaption(ByRef gdi As Graphics)
    rect.X = curX
    rect.Y = curY
    rect.Width = margin.Width
    rect.Height = iCaption

    fmt.FormatFlags = Nothing
    fmt.Alignment = StringAlignment.Center
    fmt.LineAlignment = StringAlignment.Center

    If needPrint Then gdi.DrawString("措施清单工程量计算式", fontCaption, Brushes.Black, rect, fmt)

    curY += iCaption
  End Sub

  ''' <summary>
  ''' Writes the header line: the project name, left-aligned in the first four fifths of the width,
  ''' and "page X of Y", right-aligned in the last fifth. Y is print.pages.
  ''' </summary>
  Private Sub PrintHead(ByRef gdi As Graphics)
    rect.X = curX
    rect.Y = curY
    rect.Width = margin.Width * 4 / 5
    rect.Height = iHead

    fmt.FormatFlags = Nothing
    fmt.Alignment = StringAlignment.Near
    fmt.LineAlignment = StringAlignment.Center

    Dim prjname As String = ""
    PubJssClass.GetPrjName(prjname)
    If needPrint Then gdi.DrawString("工程名称:" + prjname, fontHead, Brushes.Black, rect, fmt)

    rect.X = curX + rect.Width
    rect.Y = curY

    fmt.Alignment = StringAlignment.Far
    fmt.LineAlignment = StringAlignment.Center

    rect.Width = margin.Width / 5
    rect.Height = iHead

    ' thisPage has not yet been incremented for this pass, so it is the number of the page being
    ' laid out.
    If needPrint Then gdi.DrawString("第" & thisPage & "页，共" & print.pages & "页", fontHead, Brushes.Black, rect, fmt)

    curY += iHead
  End Sub

  ''' <summary>
  ''' Draws the column-title band between two bold rules. In total it moves curY down by 2 + iTitle
  ''' + 4, which leaves room below the lower rule at curY + iTitle + 1.
  ''' </summary>
  Private Sub PrintTitle(ByRef gdi As Graphics)
    If needPrint Then gdi.DrawLine(boldPen, curX, curY, margin.Right, curY)
    If needPrint Then gdi.DrawLine(boldPen, curX, curY + iTitle + 1, margin.Right, curY + iTitle + 1)
    curY += 2

    Dim x As Single = curX

    rect.Y = curY
    rect.Height = iTitle

    fmt.FormatFlags = Nothing
    fmt.Alignment = StringAlignment.Center
    fmt.LineAlignment = StringAlignment.Center

    For i As Integer = 0 To fields.Length - 1
      rect.X = x
      rect.Width = fields(i).width

      If needPrint Then gdi.DrawString(fields(i).title, fontTitle, Brushes.Black, rect, fmt)

      x += fields(i).width
    Next

    curY += iTitle + 4
  End Sub

  ''' <summary>
  ''' Writes a right-aligned footer just below the bottom margin, at iTailY + 2, using the current
  ''' page number.
  ''' </summary>
  Private Sub PrintTail(ByRef gdi As Graphics)
    rect.X = curX
    rect.Y = iTailY + 2
    rect.Width = margin.Width
    rect.Height = iTail

    fmt.FormatFlags = Nothing
    fmt.Alignment = StringAlignment.Far
    fmt.LineAlignment = StringAlignment.Center

    gdi.DrawString("页脚" & thisPage, fontTail, Brushes.Black, rect, fmt)
  End Sub

  ''' <summary>
  ''' Lays out data rows from the current cursor until one does not fit. Returns True (more pages)
  ''' when a row-level printer returns False, and returns False once the last root item and all its
  ''' descendants are done.
  ''' </summary>
  Private Function PrintData(ByVal e As PrintPageEventArgs) As Boolean
    Dim ret As Boolean = False

    While True
      ' Levels above 4 use the level-2 layout.
      Select Case curItem.Level
        Case 0
          ret = PrintLevel0(e.Graphics)
        Case 1
          ret = PrintLevel1(e.Graphics)
        Case 2
          ret = PrintLevel2(e.Graphics)
        Case 3
          ret = PrintLevel3(e.Graphics)
        Case 4
          ret = PrintLevel4(e.Graphics)
        Case Else
          ret = PrintLevel2(e.Graphics)
      End Select

      If ret Then
        ' Descends to the first child before moving to siblings, so the traversal is depth-first
        ' pre-order. Children of rows hidden by the level limit are still visited.
        If curItem.ChildrenCount > 0 Then
          curItem = curItem.Items(0)
          itemIdx(curItem.Level) = 0
          Continue While
        Else
          Dim parent As TreeListViewItem = curItem.Parent
          ' Climbs up until it finds an ancestor that still has a next sibling, using
          ' itemIdx(level) as that level's position. At level 0, the next root is taken from
          ' data.Items; if there is none, the walk is finished.
          While True
            If curItem.Level = 0 Then
              If itemIdx(0) = data.Items.Count - 1 Then
                Return False
              Else
                itemIdx(0) += 1
                curItem = data.Items(itemIdx(0))
                Exit While
              End If
            Else
              If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                curItem = parent
                parent = curItem.Parent
              Else
                itemIdx(curItem.Level) += 1
                curItem = parent.Items(itemIdx(curItem.Level))
                Exit While
              End If
            End If
          End While
        End If
      Else
        Return True
      End If
    End While
  End Function

  '大项目名称  stickstring, font12,bold
  Private Function PrintLevel0(ByRef gdi As Graphics) As Boolean
    ' Measuring comes first. When CalcDataHeight fails, the row is not drawn and curItem stays on
    ' it, so the next page starts with this same row.
    If CalcDataHeight(gdi) = False Then
      Return False
    End If
    Dim i As Integer

    ' Rows deeper than the chosen level count as handled but take no space.
    If curItem.Level > level Then
      Return True
    End If

    Dim x As Integer = curX

    If needPrint Then
      For i = 0 To fields.Length - 1
        ' Missing or empty cells draw nothing, but x still advances so that later cells stay
        ' aligned with their columns.
        If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
          x += fields(i).width
        Else
          If fields(i).AutoWrap Then
            fmt.FormatFlags = StringFormatFlags.LineLimit
          Else
            fmt.FormatFlags = StringFormatFlags.NoWrap
          End If
          ' Level-0 rows centre the serial number and unit columns, right-align the quantity
          ' column, and left-align the name and formula columns, all in the bold font.
          Select Case i
            Case 0, 2
              fmt.Alignment = StringAlignment.Center
            Case 3
              fmt.Alignment = StringAlignment.Far
            Case 1, 4
              fmt.Alignment = StringAlignment.Near
          End Select
          fmt.LineAlignment = fields(i).LineAlignment
          rect.X = x
          rect.Y = curY
          rect.Width = fields(i).width
          ' Each cell uses its own measured height, while curY below advances by the row-wide
          ' actualHeight. The extra 1 leaves room for the separator line.
          rect.Height = fields(i).actualHeight
          gdi.DrawString(curItem.SubItems(i).Text, fbFont, Brushes.Black, rect, fmt)
          x += fields(i).width
        End If
      Next
    End If
    curY += actualHeight
    If needPrint Then
      gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
    End If
    curY += 1
    Return True
  End Function

  Private Function PrintLevel1(ByRef gdi As Graphics) As Boolean
    If CalcDataHeight(gdi) = False Then
      Return False
    End If
    Dim i As Integer

    If curItem.Level > level Then
      Return True
    End If

    Dim x As Integer = curX

    ' Level-1 rows first fill the whole row width with the PubJssClass.bbKCol brush, and then draw
    ' their text over it in the normal data font.
    If needPrint Then
      rect.X = curX
      rect.Y = curY
      rect.Width = 0
      rect.Height = actualHeight
      For i = 0 To fields.Length - 1
        rect.Width += fields(i).width
      Next
      gdi.FillRectangle(PubJssClass.bbKCol, rect)
      For i = 0 To fields.Length - 1
        If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
          x += fields(i).width
        Else
          If fields(i).AutoWrap Then
            fmt.FormatFlags = StringFormatFlags.LineLimit
          Else
            fmt.FormatFlags = StringFormatFlags.NoWrap
          End If
          Select Case i
            Case 0, 2
              fmt.Alignment = StringAlignment.Center
            Case 3
              fmt.Alignment = StringAlignment.Far
            Case 1, 4
              fmt.Alignment = StringAlignment.Near
          End Select
          fmt.LineAlignment = fields(i).LineAlignment
          rect.X = x
          rect.Y = curY
          rect.Width = fields(i).width
          rect.Height = fields(i).actualHeight
          gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
          x += fields(i).width
        End If
      Next
    End If
    curY += actualHeight
    If needPrint Then
      gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
    End If
    curY += 1
    Return True
  End Function

  ''' <summary>
  ''' Level-2 rows use the same column alignment as level 0, but in the normal data font and with no
  ''' background.
  ''' </summary>
  Private Function PrintLevel2(ByRef gdi As Graphics) As Boolean
    If CalcDataHeight(gdi) = False Then
      Return False
    End If
    Dim i As Integer

    If curItem.Level > level Then
      Return True
    End If

    Dim x As Integer = curX

    If needPrint Then
      For i = 0 To fields.Length - 1
        If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
          x += fields(i).width
        Else
          If fields(i).AutoWrap Then
            fmt.FormatFlags = StringFormatFlags.LineLimit
          Else
            fmt.FormatFlags = StringFormatFlags.NoWrap
          End If
          Select Case i
            Case 0, 2
              fmt.Alignment = StringAlignment.Center
            Case 3
              fmt.Alignment = StringAlignment.Far
            Case 1, 4
              fmt.Alignment = StringAlignment.Near
          End Select
          fmt.LineAlignment = fields(i).LineAlignment
          rect.X = x
          rect.Y = curY
          rect.Width = fields(i).width
          rect.Height = fields(i).actualHeight
          gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
          x += fields(i).width
        End If
      Next
    End If
    curY += actualHeight
    If needPrint Then
      gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
    End If
    curY += 1
    Return True
  End Function

  ''' <summary>
  ''' Level-3 rows differ from level 2 only in centring column 1.
  ''' </summary>
  Private Function PrintLevel3(ByRef gdi As Graphics) As Boolean
    If CalcDataHeight(gdi) = False Then
      Return False
    End If
    Dim i As Integer

    If curItem.Level > level Then
      Return True
    End If

    Dim x As Integer = curX

    If needPrint Then
      For i = 0 To fields.Length - 1
        If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
          x += fields(i).width
        Else
          If fields(i).AutoWrap Then
            fmt.FormatFlags = StringFormatFlags.LineLimit
          Else
            fmt.FormatFlags = StringFormatFlags.NoWrap
          End If
          Select Case i
            Case 0, 1, 2
              fmt.Alignment = StringAlignment.Center
            Case 3
              fmt.Alignment = StringAlignment.Far
            Case 4
              fmt.Alignment = StringAlignment.Near
          End Select
          fmt.LineAlignment = fields(i).LineAlignment
          rect.X = x
          rect.Y = curY
          rect.Width = fields(i).width
          rect.Height = fields(i).actualHeight
          gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
          x += fields(i).width
        End If
      Next
    End If
    curY += actualHeight
    If needPrint Then
      gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
    End If
    curY += 1
    Return True
  End Function

  ''' <summary>
  ''' Level-4 rows right-align column 1 as well as the quantity column.
  ''' </summary>
  Private Function PrintLevel4(ByRef gdi As Graphics) As Boolean
    If CalcDataHeight(gdi) = False Then
      Return False
    End If
    Dim i As Integer

    If curItem.Level > level Then
      Return True
    End If

    Dim x As Integer = curX

    If needPrint Then
      For i = 0 To fields.Length - 1
        If curItem.SubItems.Count <= i OrElse curItem.SubItems(i).Text = "" Then
          x += fields(i).width
        Else
          If fields(i).AutoWrap Then
            fmt.FormatFlags = StringFormatFlags.LineLimit
          Else
            fmt.FormatFlags = StringFormatFlags.NoWrap
          End If
          Select Case i
            Case 0, 2
              fmt.Alignment = StringAlignment.Center
            Case 1, 3
              fmt.Alignment = StringAlignment.Far
            Case 4
              fmt.Alignment = StringAlignment.Near
          End Select
          fmt.LineAlignment = fields(i).LineAlignment
          rect.X = x
          rect.Y = curY
          rect.Width = fields(i).width
          rect.Height = fields(i).actualHeight
          gdi.DrawString(curItem.SubItems(i).Text, fontData, Brushes.Black, rect, fmt)
          x += fields(i).width
        End If
      Next
    End If
    curY += actualHeight
    If needPrint Then
      gdi.DrawLine(Pens.Black, curX, curY, margin.Right, curY)
    End If
    curY += 1
    Return True
  End Function

  ''' <summary>
  ''' Exports every row up to the chosen level into an .xls workbook. It walks the tree the same way
  ''' PrintData does, but with no page breaks. It reuses the shared curItem and itemIdx cursor, so
  ''' it must not run while a print job is laying out pages.
  ''' </summary>
  Private Sub ExpExcel(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If isStudy() = True Then  '屏蔽功能
      Exit Sub
    End If
    Dim dlg As New SaveFileDialog
    dlg.Filter = "计算式(*.xls)|*.xls"
    dlg.DefaultExt = "xls"
    dlg.Title = "导出Excel"
    dlg.FileName = "措施清单工程量计算式"
    If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
    Dim fileName As String = dlg.FileName

    Dim hssfbook As New HSSFWorkbook
    Dim hssfsheet As HSSFSheet = hssfbook.CreateSheet("列表1")
    Dim page As Integer = 2
    ExcelHead(hssfbook, hssfsheet, "措施清单工程量计算式")

    ' The cell styles assigned in ExpLevel0–4 come from SetStyle, so the export stops if SetStyle
    ' fails.
    If SetStyle(hssfbook) = False Then
      Exit Sub
    End If

    curItem = data.Items(0)
    itemIdx(curItem.Level) = 0

    ' Data rows start at index 3, below the rows written by ExcelHead.
    Dim rowindx As Integer = 3
    Dim hssfrow As HSSFRow
    Dim backbutton As Boolean = False
    While True
      ' Only rows up to the chosen level get a spreadsheet row, but deeper items are still walked
      ' so that their visible descendants are reached.
      If curItem.Level <= level Then
        hssfrow = hssfsheet.CreateRow(rowindx)
        Select Case curItem.Level
          Case 0
            ExpLevel0(hssfrow)
          Case 1
            ExpLevel1(hssfrow)
          Case 2
            ExpLevel2(hssfrow)
          Case 3
            ExpLevel3(hssfrow)
          Case 4
            ExpLevel4(hssfrow)
        End Select
        rowindx += 1
      End If

      If curItem.ChildrenCount > 0 Then
        curItem = curItem.Items(0)
        itemIdx(curItem.Level) = 0
      Else
        Dim parent As TreeListViewItem = curItem.Parent
        While True
          If curItem.Level = 0 Then
            If itemIdx(0) = data.Items.Count - 1 Then
              backbutton = True
              Exit While
            Else
              itemIdx(0) += 1
              curItem = data.Items(itemIdx(0))
              Exit While
            End If
          Else
            If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
              curItem = parent
              parent = curItem.Parent
            Else
              itemIdx(curItem.Level) += 1
              curItem = parent.Items(itemIdx(curItem.Level))
              Exit While
            End If
          End If
        End While
      End If
      ' backbutton marks that the last root item has been fully walked; it is needed because the
      ' inner loop's Exit While only leaves that inner loop.
      If backbutton = True Then
        Exit While
      End If
      ' An .xls sheet holds row indices 0–65535, so once that is used up a new sheet is started
      ' with its own header. page starts at 2 because the first sheet is already named with 1.
      If rowindx > 65535 Then
        hssfsheet = hssfbook.CreateSheet("列表" & page)
        ExcelHead(hssfbook, hssfsheet, "措施清单工程量计算式")
        page = page + 1
        rowindx = 3
      End If
    End While
    ' An IOException while creating or writing the file is reported as the file being open
    ' elsewhere, and the export returns without the success message.
    Try
      Dim file As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
      Try
        hssfbook.Write(file)
      Finally
        file.Close()
      End Try
      file.Dispose()
      file = Nothing
    Catch ex As IO.IOException
      MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
      Exit Sub
    End Try
    hssfbook.Dispose()
    hssfbook = Nothing
    hssfsheet = Nothing
    MsgBox("导出报表成功", MsgBoxStyle.OkOnly)
  End Sub

  ''' <summary>
  ''' Writes one cell per subitem with column styles that match the printed alignment. It then pads
  ''' the row up to five cells with empty style1 cells; for example, 3 subitems gives empty cells at
  ''' columns 3 and 4.
  ''' </summary>
  Private Sub ExpLevel0(ByRef row As HSSFRow)
    If curItem.Level > level Then
      Exit Sub
    End If
    Dim cell As HSSFCell
    For j As Integer = 0 To curItem.SubItems.Count - 1
      cell = row.CreateCell(j)
      cell.SetCellValue(curItem.SubItems(j).Text)
      Select Case j
        Case 1, 4
          cell.CellStyle = style2
        Case 0, 2
          cell.CellStyle = style1
        Case 3
          cell.CellStyle = style3
      End Select
    Next
    If curItem.SubItems.Count < 5 Then  '添加3后面的空格
      For i As Integer = curItem.SubItems.Count To 4
        cell = row.CreateCell(i)
        cell.SetCellValue("")
        cell.CellStyle = style1
      Next
    End If
  End Sub

  Private Sub ExpLevel1(ByRef row As HSSFRow)
    If curItem.Level > level Then
      Exit Sub
    End If
    Dim cell As HSSFCell
    For j As Integer = 0 To curItem.SubItems.Count - 1
      cell = row.CreateCell(j)
      cell.SetCellValue(curItem.SubItems(j).Text)
      Select Case j
        Case 1, 4
          cell.CellStyle = style2
        Case 0, 2
          cell.CellStyle = style1
        Case 3
          cell.CellStyle = style3
      End Select
    Next
    If curItem.SubItems.Count < 5 Then  '添加3后面的空格
      For i As Integer = curItem.SubItems.Count To 4
        cell = row.CreateCell(i)
        cell.SetCellValue("")
        cell.CellStyle = style1
      Next
    End If
  End Sub

  Private Sub ExpLevel2(ByRef row As HSSFRow)
    If curItem.Level > level Then
      Exit Sub
    End If
    Dim cell As HSSFCell
    For j As Integer = 0 To curItem.SubItems.Count - 1
      cell = row.CreateCell(j)
      cell.SetCellValue(curItem.SubItems(j).Text)
      Select Case j
        Case 1, 4
          cell.CellStyle = style2
        Case 0, 2
          cell.CellStyle = style1
        Case 3
          cell.CellStyle = style3
      End Select
    Next
    If curItem.SubItems.Count < 5 Then  '添加3后面的空格
      For i As Integer = curItem.SubItems.Count To 4
        cell = row.CreateCell(i)
        cell.SetCellValue("")
        cell.CellStyle = style1
      Next
    End If
  End Sub

  ''' <summary>
  ''' Level-3 export puts column 1 in style1, as print centres it.
  ''' </summary>
  Private Sub ExpLevel3(ByRef row As HSSFRow)
    If curItem.Level > level Then
      Exit Sub
    End If
    Dim cell As HSSFCell
    For j As Integer = 0 To curItem.SubItems.Count - 1
      cell = row.CreateCell(j)
      cell.SetCellValue(curItem.SubItems(j).Text)
      Select Case j
        Case 4
          cell.CellStyle = style2
        Case 0, 1, 2
          cell.CellStyle = style1
        Case 3
          cell.CellStyle = style3
      End Select
    Next
    If curItem.SubItems.Count < 5 Then  '添加3后面的空格
      For i As Integer = curItem.SubItems.Count To 4
        cell = row.CreateCell(i)
        cell.SetCellValue("")
        cell.CellStyle = style1
      Next
    End If
  End Sub

  ''' <summary>
  ''' Level-4 export puts column 1 in style3, the same as the quantity column, matching its right
  ''' alignment in print.
  ''' </summary>
  Private Sub ExpLevel4(ByRef row As HSSFRow)
    If curItem.Level > level Then
      Exit Sub
    End If
    Dim cell As HSSFCell
    For j As Integer = 0 To curItem.SubItems.Count - 1
      cell = row.CreateCell(j)
      cell.SetCellValue(curItem.SubItems(j).Text)
      Select Case j
        Case 4
          cell.CellStyle = style2
        Case 0, 2
          cell.CellStyle = style1
        Case 1, 3
          cell.CellStyle = style3
      End Select
    Next
    If curItem.SubItems.Count < 5 Then  '添加3后面的空格
      For i As Integer = curItem.SubItems.Count To 4
        cell = row.CreateCell(i)
        cell.SetCellValue("")
        cell.CellStyle = style1
      Next
    End If
  End Sub

End Class
