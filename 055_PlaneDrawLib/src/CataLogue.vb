' Builds, previews and refreshes a drawing catalogue table in Revit. It works as an external event
' handler whose Execute branches on the `state` field, which is set before the event is raised: 1
' opens Sheet Manager, 2 edits the headers, 3 loads a family, 4 previews, 5 refreshes. The
' DevExpress grid in `sheetGrid` is the shared data source. Column 0 of its table holds a
' "True"/"False" include flag, column 1 holds the sheet element id, and every later column is one
' header, in the same order as `fontstyle.listHeader` and the text-type dictionary built by
' SetCharacterList. Results are saved per sheet as properties ("文字", "排序" and one per caption) and
' as header rows in SQL. RefreshText later finds the drawn text notes again through the
' "header:text:id," entries that DrawText writes.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADIntoLibIxreVik
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports RevitLibIxreVik
Imports System
Imports SqlDbOperating

''' <summary>
''' External event handler. Revit calls Execute in a valid API context, so document changes and
''' posted commands are made there rather than directly from the form.
''' </summary>
Public Class CataLogue
    Implements IExternalEventHandler

    Public uiapp As UIApplication
    Public command As ExternalCommandData
    Public sheetGrid As GridView
    ''' <summary>
    ''' Chooses the Execute branch (1 to 5); any other value only saves the grid to the sheets.
    ''' </summary>
    Public state As Integer
    Public doc As Document
    Public sheetData As List(Of CatalogueClass)
    ''' <summary>
    ''' Header list and text settings shared by every instance. HeaderSetShow replaces it. Drawing
    ''' and SQL saving read it, so it must be set before states 4 and 5 and before DrawTableCata.
    ''' </summary>
    Public Shared fontstyle As FontStyle
    ''' <summary>
    ''' Form used as the owner of the header dialog; its SortSheetEle is also called on the sheet
    ''' list in RefreshText.
    ''' </summary>
    Public SheetCatalogue As SheetCatalogue
    Public point As XYZ
    ''' <summary>
    ''' View into which DrawTableCata places lines and text notes.
    ''' </summary>
    Public orview As Autodesk.Revit.DB.View
    ''' <summary>
    ''' Shared path. LoadFamilyRfa sets it (to empty on cancel) and state 2 passes it to
    ''' DrawingsCatalogueTable.
    ''' </summary>
    Public Shared path As String
    Public tempDoc As Document

    Public Sub New()
    End Sub

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        If state = 1 Then
            ' PostCommand only queues the command; it runs after this handler returns.
            Dim cmdId = RevitCommandId.LookupPostableCommandId(PostableCommand.SheetManager)
            uiapp.PostCommand(cmdId)
        ElseIf state = 2 Then
            Dim cata As New DrawingsCatalogueTable
            cata.path = path
            ' InitTableForm fills NameDic with the header names; when it is empty, no header
            ' dialog is shown.
            cata.InitTableForm(doc, command)
            If (cata.NameDic.Count = 0) Then
                Return
            Else
                HeaderSetShow(cata)
            End If
        ElseIf state = 3 Then
            ' LoadFamily and Activate change the document, so they need an open transaction. On
            ' any exception it is rolled back, `fs` stays Nothing and no placement is requested.
            Dim t As New Transaction(doc, "load")
            Dim fs As FamilySymbol = Nothing
            Try
                t.Start()
                fs = LoadFamilyRfa()
                t.Commit()
            Catch ex As Exception
                t.RollBack()
            End Try
            If fs IsNot Nothing Then
                ' Requested after Commit, because placement runs interactively outside this
                ' transaction.
                uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(fs)
            End If
        ElseIf state = 4 Then
            '预览
            Dim sleV As Integer = 1
            ' Scale divisor for the preview: 100 on a sheet, otherwise the integer value of the
            ' active view's first "视图比例" parameter.
            Dim namePre As String = "CX-预览框"
            If TypeOf doc.ActiveView Is ViewSheet Then
                sleV = 100.0
            Else
                sleV = doc.ActiveView.GetParameters("视图比例")(0).AsInteger
            End If
            ' Template path: the add-in assembly folder, then RFA, then the running application's
            ' version number, then "CX-预览框.rfa", so each version has its own template file.
            Dim rfaPath = IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\" & namePre & ".rfa"
            tempDoc = doc.Application.OpenDocumentFile(rfaPath)
            Dim trans As New Transaction(tempDoc)
            ' The template must contain at least one detail component. The owner view of the first
            ' one becomes the view that the new lines are drawn in, and all of them are deleted
            ' first so only the redrawn grid remains.
            Dim del As List(Of ElementId) = (From x As Element In New FilteredElementCollector(tempDoc).OfCategory(BuiltInCategory.OST_DetailComponents) Select x.Id).ToList
            Dim newView = CType(tempDoc.GetElement(tempDoc.GetElement(del(0)).OwnerViewId), Autodesk.Revit.DB.View)
            trans.Start("修改预览族")
            tempDoc.Delete(del)
            DrawTablePreview(sleV, newView, tempDoc)
            trans.Commit()
            ' Writes the edited family back to its file so the LoadFamily call below reads the new
            ' grid.
            tempDoc.Save()
            Dim trans2 As New Transaction(doc)
            Dim ins As Element = Nothing
            Try
                trans2.Start("表格预览")
                ' Deletes the family of the same name already in the project, then loads it again
                ' from the saved file so the project gets the redrawn version. On any exception
                ' the transaction is rolled back, the message is shown and `ins` stays Nothing.
                Dim fa2 As Family = CreateDetailElement.GetFamily(doc, namePre)
                doc.Delete(fa2.Id)
                fa2 = Nothing
                doc.LoadFamily(rfaPath, fa2)
                Dim f2sy2 As List(Of Element) = RevitVersionClass.GetFamilySymbols(fa2)
                ins = f2sy2(0)
                trans2.Commit()
            Catch ex As Exception
                trans2.RollBack()
                MsgBox(ex.Message & ex.StackTrace)
            End Try
            ' Gives AnnotationUpdater this instance before the placement starts.
            AnnotationUpdater.CataLogueClass = Me
            app.ActiveUIDocument.PostRequestForElementTypePlacement(ins)
            ' Grid values and headers are persisted after the placement request has been posted.
            SaveToExtendedAttributes()
            SaveHeaderToSql(fontstyle)
        ElseIf state = 5 Then
            '刷新
            ApplyToGridControl(fontstyle.listHeader, sheetGrid, sheetData, False)
            Dim ids = New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Select(Function(e) e.Id).ToList()
            Dim t As New Transaction(doc, "Delete")
            t.Start()
            ' SetCharacterList creates or updates one text type per header inside this open
            ' transaction. RefreshText then rewrites every recorded text note from the grid.
            Dim TextNoteTypeList = New Dictionary(Of String, TextNoteType)()
            SetCharacterList(TextNoteTypeList)
            Try
                RefreshText(TextNoteTypeList, doc)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            t.Commit()
            SaveToExtendedAttributes()
        Else
            SaveToExtendedAttributes()
        End If
    End Sub
    ''' <summary>
    ''' 刷新文字
    ''' </summary>
    ''' <param name="typeList"></param>
    ''' <param name="doc"></param>
    Private Sub RefreshText(ByVal typeList As Dictionary(Of String, TextNoteType), ByVal doc As Document)
        ' For each sheet, re-sets the text of every note listed in its "文字" property, using the
        ' sheet's grid row, and gives the note its header's current text type.
        Dim sheetList = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        Dim datarow As New List(Of DataRow)
        ' Only rows whose include flag is not "False" are searched, so notes of excluded sheets
        ' are cleared to "".
        GetDataRow(sheetGrid, datarow)
        SheetCatalogue.SortSheetEle(sheetList)
        For Each sh As Element In sheetList '遍历所有图纸
            Dim shptyDic = RevitDBOClass.GetPropertyDic(sh, doc)
            If shptyDic.Count = 0 Then
                Continue For
            End If
            If shptyDic.ContainsKey("文字") Then
                ' Each entry has the form "header:text:id" and is ended by a comma. The empty
                ' piece after the last comma, and any entry whose text itself contains ":", do not
                ' split into three parts and are skipped.
                Dim strList = shptyDic("文字").Split(",").ToList()
                For Each str1 In strList
                    Dim strList1 As List(Of String) = str1.Split(":").ToList()
                    If strList1.Count <> 3 Then
                    Else
                        Dim datavalue As String = ""
                        ' Keys(i) follows insertion order, which is the header order, so the grid
                        ' cell is at i + 2 after the flag and id columns. For example, the header
                        ' at index 1 reads row column 3. If no key or row matches, the note is set
                        ' to "".
                        For i = 0 To typeList.Count - 1 '所有文字标注
                            If typeList.Keys(i) = strList1(0) Then
                                For Each row1 In datarow
                                    If row1(1).ToString = sh.Id.ToString Then
                                        datavalue = row1(i + 2)
                                    End If
                                Next
                            End If
                        Next
                        Try
                            ' The third part is the note's element id; a value that is not numeric
                            ' throws and is reported by the Catch below.
                            Dim textsingle = TryCast(doc.GetElement(New ElementId(CInt(strList1(2)))), TextNote)
                            If textsingle Is Nothing Then
                            Else
                                If typeList.ContainsKey(strList1(0)) Then
                                    textsingle.ChangeTypeId(typeList(strList1(0)).Id)
                                End If
                                textsingle.Text = datavalue
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try

                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' 保存表头设置到Sql
    ''' </summary>
    ''' <param name="fontstyle"></param>
    Public Shared Sub SaveHeaderToSql(ByVal fontstyle As FontStyle)
        ' Nothing leaves the table untouched. Otherwise every stored row is deleted and one row is
        ' inserted per header.
        If (fontstyle Is Nothing) Then
            Return
        End If

        Dim strSql As String = "delete from pub_cpt_class_HeaderSetting"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

        Try
            For Each header As HeaderClass In fontstyle.listHeader
                ' Nine positional parameters: five per-header values, then the same four font
                ' settings repeated on every row.
                strSql = "insert into pub_cpt_class_HeaderSetting values(?,?,?,?,?,?,?,?,?)"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(header.OrderId, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(header.CataHeader, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(header.TitleMessage, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(header.ColumnWidth, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(header.WidthScale, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fontstyle.textStyle, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fontstyle.textSize, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fontstyle.columnHeight, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(fontstyle.MaxRow, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes every grid row onto its sheet element in its own transaction, so it must not run
    ''' while another transaction on `doc` is open.
    ''' </summary>
    Private Sub SaveToExtendedAttributes()
        Dim trans As New Transaction(doc, "Create Family")
        trans.Start()
        Dim columnlength As New List(Of Integer)
        Dim columnCaption As New Dictionary(Of Integer, String)
        For Each column As DevExpress.XtraGrid.Columns.GridColumn In sheetGrid.Columns
            ' Keyed by visible index, in the order of the grid's Columns, which is also the order
            ' used by Values(j) below.
            columnCaption.Add(column.VisibleIndex, column.Caption)
        Next
        For i As Integer = 0 To sheetGrid.DataRowCount - 1
            Dim se As Element = doc.GetElement(New ElementId(CInt(sheetGrid.GetDataRow(i)(1))))
            ' Attaches the "图纸设置" entity before values are written, so SetPropertyValue has a
            ' target.
            RevitDBOClass.AddProperty(se, RevitDBOClass.GetEntity("图纸设置", doc, Nothing, ""))
            Dim newstr As String = ""
            ' j starts at 2 to skip SelectBox and SheetId; a column's cell is at its visible index + 1 (after the hidden SheetId).
            For j As Integer = 2 To columnCaption.Count - 1
                RevitDBOClass.SetPropertyValue(se, columnCaption.Values(j), sheetGrid.GetDataRow(i)(columnCaption.Keys(j) + 1), doc)
                newstr &= columnCaption.Values(j) & "∷"
            Next
            ' Saves the caption order as one string, each caption followed by "∷": captions A and
            ' B give "A∷B∷".
            RevitDBOClass.SetPropertyValue(se, "排序", newstr, doc)
        Next
        trans.Commit()
    End Sub
    ''' <summary>
    ''' 加载族
    ''' </summary>
    Private Function LoadFamilyRfa()
        '选择文件
        Dim openFileDlg As New OpenFileDialog()
        openFileDlg.Title = "Rfa文件"
        openFileDlg.FileName = ""
        openFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        openFileDlg.Filter = "Rfa文件(*.rfa)|*.rfa"
        openFileDlg.ValidateNames = True
        openFileDlg.CheckFileExists = True
        openFileDlg.CheckPathExists = True
        Dim sFileName As String = String.Empty
        Dim fName As String = "目录族"
        If (openFileDlg.ShowDialog() = DialogResult.OK) Then
            sFileName = openFileDlg.FileName
            ' The family name is the file name up to its first dot, so "A.B.rfa" is matched as
            ' "A".
            fName = openFileDlg.SafeFileName.Split(".")(0)
        End If
        path = sFileName
        If (sFileName = "") Then
            MsgBox("没有选择族文件！无法进行导入", MsgBoxStyle.Information, "提示")
            Return Nothing
        Else
            Dim filename As String = openFileDlg.FileName
            Dim fam As Family = Nothing

            Dim collector As New FilteredElementCollector(doc)
            collector.OfClass(GetType(Family))
            Dim elements As IList(Of Element) = collector.ToElements
            If (elements IsNot Nothing) AndAlso (elements.Count <> 0) Then
                For Each element As Element In elements
                    If element.Name = fName Then
                        fam = CType(element, Family)
                        Exit For
                    End If
                Next
            End If
            If (fam Is Nothing) Then
                doc.LoadFamily(filename, fam)
            End If
            ' Takes the first type of the family and activates it if needed, because an inactive
            ' type cannot be placed.
            Dim fms As List(Of Element) = RevitVersionClass.GetFamilySymbols(fam)
            Dim f2sy As FamilySymbol = CType(fms(0), FamilySymbol)
            If (Not f2sy.IsActive) Then
                f2sy.Activate()
            End If
            Return f2sy
        End If
    End Function
    ''' <summary>
    ''' 预览
    ''' </summary>
    ''' <param name="sleV"></param>
    Private Sub DrawTablePreview(ByVal sleV As Integer, ByVal viewL As Autodesk.Revit.DB.View, ByVal tempDoc As Document)
        ' Draws only grid lines, without text, into the template family view for each page of
        ' included rows.
        Dim AllNum As Integer
        '插入点，每行数量，每列数量
        Dim insertPoint As New XYZ(0, 0, 0)
        Dim rowMax As Integer = fontstyle.MaxRow '每列图纸最大行数
        Dim cpoint As XYZ, newpoint As New XYZ
        Dim sheetList As DataTable = CType(sheetGrid.DataSource, DataView).Table
        Dim sheetListData As New List(Of DataRow)
        For Each da As DataRow In sheetList.Rows
            ' Rows flagged "False" are left out of the catalogue.
            If da(0) = "False" Then

            Else
                sheetListData.Add(da)
            End If
        Next
        Dim len As Integer = sheetListData.Count
        ' Page count. For 25 rows with MaxRow 10: 25 Mod 10 = 5 and 25 is not below 10, so
        ' Ceiling(2.5) = 3 pages. For 4 rows: 1 page, with rowMax reduced to 4. For 0 rows: 0
        ' pages. MaxRow must be non-zero for Mod.
        If (len Mod rowMax = 0) Then
            AllNum = CInt(len / rowMax)
        ElseIf len < rowMax Then
            AllNum = 1
            rowMax = len
        Else
            AllNum = CInt(Math.Ceiling(len / rowMax))
        End If
        For page = 1 To AllNum '每页
            Dim widthList As New List(Of Double)
            For Each head As HeaderClass In fontstyle.listHeader
                ' Widths are in millimetres: dividing by 304.8 gives feet, and dividing by the
                ' scale shrinks them. For example, 20 mm at scale 100 is about 0.000656 ft.
                widthList.Add(CDbl(head.ColumnWidth) / 304.8 / sleV)
            Next
            Dim sheetForRow = sheetListData.Skip((page - 1) * rowMax).Take(rowMax).ToList
            Dim AllLength As Double = widthList.Sum
            Dim AllHeight As Double = CDbl(fontstyle.columnHeight) / 304.8 / sleV
            ' Each page after the first starts 1000 mm (scaled) to the right of the previous
            ' page's right edge. The first page starts at the origin with no gap.
            Dim secondLine As Double = 1000 / 304.8 / sleV
            If page = 1 Then
                newpoint = insertPoint
                secondLine = 0
            End If
            '第一列
            Dim linepoint As New XYZ(newpoint.X + secondLine, insertPoint.Y, 0)
            '横线第二点
            newpoint = New XYZ(linepoint.X + AllLength, insertPoint.Y, 0)
            cpoint = New XYZ(linepoint.X, linepoint.Y, 0)
            Dim depthrow As Integer = 1
            ' Loops from 0 to Count inclusive, giving Count + 1 horizontal lines one row height
            ' apart, so every row is closed top and bottom.
            For depth = 0 To sheetForRow.Count
                DrawHorizontalLinePreview(tempDoc, cpoint, AllLength, 0, viewL)
                cpoint = New XYZ(cpoint.X, cpoint.Y - AllHeight, 0)
                depthrow += 1
            Next
            '第一列
            Dim oneColumn As XYZ = DrawVerticalLinePreview(tempDoc, linepoint, AllHeight * sheetForRow.Count, 0, viewL)
            '第二列到倒数第二列
            Dim twoColumn As XYZ = DrawVerticalLinePreview(tempDoc, newpoint, AllHeight * sheetForRow.Count, 0, viewL)
            '画所有竖线
            Dim len1 As Double = 0
            ' The left and right borders are drawn above. This loop adds the Count - 1 inner
            ' dividers at the running total of column widths.
            For ColumnNum = 0 To widthList.Count - 2
                len1 += widthList(ColumnNum)
                DrawVerticalLinePreview(tempDoc, linepoint, AllHeight * sheetForRow.Count, len1, viewL)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 画竖线
    ''' </summary>
    ''' <param name="xyz1"></param>
    ''' <param name="length"></param>
    ''' <param name="Height"></param>
    ''' <returns></returns>
    Private Function DrawVerticalLinePreview(ByVal doc As Document, ByVal xyz1 As XYZ, ByVal length As Double, ByVal Height As Double, newView As Autodesk.Revit.DB.View) As XYZ
        ' `Height` shifts the line to the right along X. The line runs down by `length`, and its
        ' bottom end is returned. FamilyCreate is used because the target is a family document.
        Dim pt1 As New XYZ(xyz1.X + Height, xyz1.Y, 0)
        Dim pt2 As New XYZ(pt1.X, pt1.Y - length, 0)
        Dim curve As Curve = Line.CreateBound(pt1, pt2)
        Dim acLine As DetailCurve = doc.FamilyCreate.NewDetailCurve(newView, curve)
        Return pt2
    End Function

    ''' <summary>
    ''' 画水平线
    ''' </summary>
    ''' <param name="xyz1"></param>
    ''' <param name="length"></param>
    ''' <param name="Height"></param>
    ''' <returns></returns>
    Private Function DrawHorizontalLinePreview(ByVal doc As Document, ByVal xyz1 As XYZ, ByVal length As Double, ByVal Height As Double, newView As Autodesk.Revit.DB.View)
        ' `Height` lowers the start point. The line runs right by `length`, and its right end is
        ' returned. FamilyCreate is used because the target is a family document.
        Dim pt1 As New XYZ(xyz1.X, xyz1.Y - Height, 0)
        Dim pt2 As New XYZ(pt1.X + length, pt1.Y, 0)
        Dim curve As Curve = Line.CreateBound(pt1, pt2)
        Dim acLine As DetailCurve = doc.FamilyCreate.NewDetailCurve(newView, curve)
        Return pt2
    End Function
    ''' <summary>
    ''' 显示表头设置
    ''' </summary>
    ''' <param name="cata"></param>
    Private Sub HeaderSetShow(ByVal cata As DrawingsCatalogueTable)
        ' Builds one HeaderClass per NameDic entry in dictionary order, with its index, name, the
        ' type guessed by GetDrop, the dictionary value and a fixed 0.7. It then shows the header
        ' dialog.
        Dim dicname = cata.NameDic
        Dim Heigh As Double = cata.Heigh
        Dim listHeader As New List(Of HeaderClass)
        Dim drop As String
        For i = 0 To dicname.Count - 1
            Dim k = dicname.Keys(i)
            drop = GetDrop(k)
            listHeader.Add(New HeaderClass(i, k, drop, dicname(k), 0.7))
        Next
        Dim heads As New HeaderSet
        heads.colHeight = cata.Heigh
        heads.dataList = listHeader
        heads.Owner = SheetCatalogue
        ' Only OK changes anything. Then the grid is rebuilt, the shared fontstyle is replaced,
        ' and headers and grid values are saved.
        If (heads.ShowDialog() = DialogResult.OK) Then
            ApplyToGridControl(heads.fontstyle.listHeader, sheetGrid, sheetData, False)
            fontstyle = heads.fontstyle
            SaveHeaderToSql(fontstyle)
            SaveToExtendedAttributes()
        End If
    End Sub
    ''' <summary>
    ''' 应用表格填充
    ''' </summary>
    ''' <param name="header"></param>
    ''' <param name="sheetGrid"></param>
    ''' <param name="sheetData"></param>
    Public Shared Sub ApplyToGridControl(ByVal header As List(Of HeaderClass), ByVal sheetGrid As GridView, ByVal sheetData As List(Of CatalogueClass), Optional ByVal isAdd As Boolean = False)
        ' The old table is taken before the grid is detached, so values in free columns can be
        ' copied into the new table.
        Dim sheetList As DataTable = CType(sheetGrid.DataSource, DataView).Table
        sheetGrid.GridControl.DataSource = Nothing
        Dim lisC As New List(Of DevExpress.XtraGrid.Columns.GridColumn)
        For Each co As DevExpress.XtraGrid.Columns.GridColumn In sheetGrid.Columns
            ' Keeps the "图纸ID" column and the SelectBox column. Every other column is removed and
            ' kept in lisC for the value lookup.
            If co.Caption = "图纸ID" Then
            ElseIf co.FieldName = "SelectBox" Then
            Else
                lisC.Add(co)
            End If
        Next
        For Each co As DevExpress.XtraGrid.Columns.GridColumn In lisC
            sheetGrid.Columns.Remove(co)
        Next

        Dim sheet As DataTable = New DataTable()
        sheet.Columns.Add("SelectBox")
        sheet.Columns.Add("SheetId")
        ' Columns whose TitleMessage is one of these are filled from sheet data, so they are
        ' read-only, as is a column captioned "序号".
        Dim isvalid As New List(Of String) From {"序号", "图纸编号", "图别", "图号", "图纸名称", "图纸发布日期", "图框大小", "图幅"}
        For Each h As HeaderClass In header
            ' The include header gets no column in the grid or the table, and no value in the rows
            ' below, which keeps each row the same length as the table.
            If h.CataHeader = "是否添加到" & vbLf & "图纸目录" Then

            Else
                Dim column As DevExpress.XtraGrid.Columns.GridColumn = New DevExpress.XtraGrid.Columns.GridColumn
                column.Caption = h.CataHeader
                column.Visible = True
                column.FieldName = h.CataHeader
                column.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                If (isvalid.Contains(h.TitleMessage)) Then
                    column.OptionsColumn.AllowEdit = False
                End If
                If (h.CataHeader = "序号") Then
                    column.OptionsColumn.AllowEdit = False
                End If
                sheetGrid.Columns.Add(column)
                sheet.Columns.Add(h.CataHeader)
            End If
        Next

        Try
            For num = 0 To sheetData.Count - 1
                '行数据
                Dim st = sheetData(num)
                Dim datalist As New List(Of Object)
                ' Every rebuilt row is flagged "True", so all sheets are included again after a
                ' rebuild.
                datalist.Add("True")
                datalist.Add(st._sheetId)
                For Each h1 As HeaderClass In header
                    ' A free column's old value is found through its column's caption: a list opened
                    ' for the first time names its fields in English.
                    Dim oldColumn = lisC.Find(Function(c) c.Caption = h1.CataHeader AndAlso sheetList.Columns.Contains(c.FieldName))
                    If h1.CataHeader = "是否添加到" & vbLf & "图纸目录" Then
                    ElseIf h1.CataHeader.Contains("序号") Then
                        datalist.Add(num + 1)
                    ElseIf h1.TitleMessage = "图别" Then
                        datalist.Add(st._figure)
                    ElseIf h1.TitleMessage = "图号" Then
                        datalist.Add(st._sheetNumber)
                    ElseIf h1.TitleMessage = "图纸编号" Then
                        datalist.Add(st._sheetAll)
                    ElseIf h1.TitleMessage = "图纸名称" Then
                        datalist.Add(st._sheetName)
                    ElseIf h1.TitleMessage = "图框大小" Then
                        datalist.Add(st._sheetTitle)
                    ElseIf h1.TitleMessage = "图纸发布日期" Then
                        datalist.Add(st._versionDate)
                    ElseIf h1.TitleMessage = "图框族名称" Then
                        datalist.Add(st._sheetFamTitle)
                    ElseIf h1.TitleMessage = "图框族类型" Then
                        datalist.Add(st._sheetFamsymbolTitle)
                    ElseIf h1.TitleMessage Is Nothing Then
                        datalist.Add("")
                    ElseIf h1.TitleMessage = "" And isAdd = True Then
                        datalist.Add("")
                    ElseIf oldColumn IsNot Nothing Then
                        ' Copies from the old row with the same index, which assumes sheetData is
                        ' in the same order as the old table.
                        datalist.Add(sheetList.Rows(num)(oldColumn.FieldName))
                    Else
                        datalist.Add("")
                    End If
                Next
                Dim objectList = datalist.ToArray
                sheet.Rows.Add(objectList)
            Next
        Catch ex As Exception
        End Try
        sheetGrid.GridControl.DataSource = sheet
        sheetGrid.BestFitColumns()
        sheetGrid.SelectAll()
    End Sub
    ''' <summary>
    ''' 获得类型
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function GetDrop(ByVal dic As String) As String
        ' Later tests override earlier ones. "图纸编号" first matches 图+号 ("图号"), then 编+号 ("图纸编号"). A
        ' name with 日期 always ends as "图纸发布日期". No match returns "".
        Dim type As String = ""
        If dic.Contains("图") AndAlso dic.Contains("号") Then
            type = "图号"
        End If
        If dic.Contains("编") AndAlso dic.Contains("号") Then
            type = "图纸编号"
        End If
        If dic.Contains("图") AndAlso dic.Contains("别") Then
            type = "图别"
        End If
        If dic.Contains("图") AndAlso dic.Contains("名") Then
            type = "图纸名称"
        End If
        If dic.Contains("日期") Then
            type = "图纸发布日期"
        End If
        Return type
    End Function
    ''' <summary>
    ''' 设置文字类型
    ''' </summary>
    ''' <param name="typeList"></param>
    Public Sub SetCharacterList(ByRef typeList As Dictionary(Of String, TextNoteType))
        ' Must run inside an open transaction. Keys are the original captions, in header order,
        ' which DrawTableCata and RefreshText rely on by index. A repeated caption makes Add
        ' throw.
        For Each head As HeaderClass In fontstyle.listHeader
            Dim singletype As TextNoteType = Nothing
            Dim lasttype As Element = Nothing
            Dim textSingleType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList
            For Each textty As Element In textSingleType
                ' Type names are captions with spaces, tabs and line breaks removed. Matching
                ' types get the current font settings, and the last match is used.
                If textty.Name = head.CataHeader.Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "") Then
                    PlanDrawPublicClass.SetCharacter(fontstyle.textSize, 1, fontstyle.textStyle, head.WidthScale, 0.000984251968503937 * 2 / 2.0, 0, textty)
                    singletype = CType(textty, TextNoteType)
                End If
            Next
            lasttype = textSingleType(0)
            If singletype Is Nothing AndAlso textSingleType.Count > 0 Then
                ' Without a match, the first text type in the document is duplicated under the
                ' stripped name and given the settings.
                singletype = CType(lasttype, TextNoteType).Duplicate(head.CataHeader.Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, ""))
                PlanDrawPublicClass.SetCharacter(fontstyle.textSize, 1, fontstyle.textStyle, head.WidthScale, 0.000984251968503937 * 2 / 2.0, 0, singletype)
            End If
            typeList.Add(head.CataHeader, singletype)
        Next
    End Sub


    ''' <summary>
    ''' 画表格
    ''' </summary>
    ''' <param name="typeList"></param>
    ''' <param name="ppoint"></param>
    ''' <param name="sheetData"></param>
    ''' <param name="doc"></param>
    Friend Sub DrawTableCata(ByVal typeList As Dictionary(Of String, TextNoteType), ppoint As XYZ, ByVal sheetData As List(Of CatalogueClass), ByVal doc As Document)
        ' Draws the real table, with lines and text notes in `orview`, at `ppoint` in `doc`. It
        ' uses scale 100 on a sheet and 1 elsewhere, whatever the view scale is.
        Dim scaleNun As Integer = 1
        If TypeOf doc.ActiveView Is ViewSheet Then
            scaleNun = 100
        End If
        Dim AllNum As Integer
        '插入点，每行数量，每列数量
        Dim rowMax As Integer = fontstyle.MaxRow '每列图纸最大行数
        Dim cpoint As XYZ, newpoint As New XYZ
        Dim datarow As New List(Of DataRow)
        GetDataRow(sheetGrid, datarow)
        Dim indexColumn As Integer = 0
        Dim isAdd As Boolean = False
        ' Finds the index of the "序号" column. isAdd tells whether such a column exists. At least
        ' one included row is needed, because the columns are read from datarow(0).
        For col = 0 To datarow(0).Table.Columns.Count - 1
            Dim dataColumn As DataColumn = datarow(0).Table.Columns(col)
            If dataColumn.ColumnName = "序号" Then
                isAdd = True
                indexColumn = col
            End If
        Next
        Dim len As Integer = datarow.Count
        ' Same paging as DrawTablePreview: rows are split into pages of at most MaxRow, placed
        ' side by side.
        If (len Mod rowMax = 0) Then
            AllNum = CInt(len / rowMax)
        ElseIf len < rowMax Then
            AllNum = 1
            rowMax = len
        Else
            AllNum = CInt(Math.Ceiling(len / rowMax))
        End If
        For page = 1 To AllNum '每页
            Dim widthList As New List(Of Double)
            For Each head As HeaderClass In fontstyle.listHeader
                widthList.Add(CDbl(head.ColumnWidth) / 304.8 / scaleNun)
            Next
            Dim sheetForRow = datarow.Skip((page - 1) * rowMax).Take(rowMax).ToList
            Dim AllLength As Double = widthList.Sum
            Dim AllHeight As Double = CDbl(fontstyle.columnHeight) / 304.8 / scaleNun
            Dim secondLine As Double = 1000 / 304.8 / scaleNun
            If page = 1 Then
                newpoint = ppoint
                secondLine = 0
            End If
            '第一列
            Dim listTextTyle As New List(Of TextNoteOptions)
            ' One option set per text type, in header order. Each is centred and rotated by
            ' 180/180 × π, which is π radians.
            For Each dic In typeList.Values
                Dim optsOneCell2 As New TextNoteOptions()
                optsOneCell2.HorizontalAlignment = HorizontalTextAlignment.Center
                optsOneCell2.TypeId = dic.Id
                optsOneCell2.Rotation = 180 / 180 * Math.PI
                listTextTyle.Add(optsOneCell2)
            Next
            Dim linepoint As New XYZ(newpoint.X + secondLine, ppoint.Y, 0)
            '横线第二点
            newpoint = New XYZ(linepoint.X + AllLength, ppoint.Y, 0)
            cpoint = New XYZ(linepoint.X, linepoint.Y, 0)
            Dim depthrow As Integer = 1
            Try
                For depthrow = 0 To sheetForRow.Count
                    DrawHorizontalLinePreviewRevit(doc, cpoint, AllLength, 0, orview)
                    cpoint = New XYZ(cpoint.X, cpoint.Y - AllHeight, 0)
                Next
                '第一列
                Dim oneColumn As XYZ = DrawVerticalLinePreviewRevit(doc, linepoint, AllHeight * sheetForRow.Count, 0, orview)
                '第二列到倒数第二列
                Dim twoColumn As XYZ = DrawVerticalLinePreviewRevit(doc, newpoint, AllHeight * sheetForRow.Count, 0, orview)
                '画所有竖线
                Dim len1 As Double = 0
                For depthrow = 0 To widthList.Count - 2
                    len1 += widthList(depthrow)
                    DrawVerticalLinePreviewRevit(doc, linepoint, AllHeight * sheetForRow.Count, len1, orview)
                Next
                Dim rowC As Integer = 1
                Dim countNum As Integer = 1
                For Each row As DataRow In sheetForRow
                    Dim listrow As New List(Of String)
                    Dim sheet As Element = doc.GetElement(New ElementId(CInt(row(1))))
                    Dim ptydic As IDictionary(Of String, String) = RevitDBOClass.GetPropertyDic(sheet, doc)
                    If ptydic.ContainsKey("文字") Then
                        ' Clears the sheet's recorded notes, so DrawText's appended entries
                        ' describe only this drawing.
                        RevitDBOClass.SetPropertyValue(sheet, "文字", "", doc)
                    End If
                    Dim len2 As Double = 0
                    ' Cells from column 2 on. With a "序号" column, the first cell is replaced by
                    ' countNum, which restarts at 1 on every page.
                    For j = 2 To row.ItemArray.Length - 1
                        If IsDBNull(row(j)) Then
                            listrow.Add("")
                        Else
                            If j = 2 And isAdd = True Then
                                listrow.Add(CStr(countNum))
                            Else
                                listrow.Add(CStr(row(j)))
                            End If
                        End If
                    Next
                    countNum += 1
                    Dim ppoint1 As XYZ = linepoint
                    For m = 0 To listrow.Count - 1
                        Dim value = listrow(m)
                        ' The "序号" cell is renumbered across pages. With rowMax 10, the second row
                        ' of page 2 gets 2 + 10 = 12. Without such a column, indexColumn is 0, so
                        ' -2 never matches.
                        If m = indexColumn - 2 Then
                            value = CStr(rowC + (page - 1) * rowMax)
                            rowC += 1
                        End If
                        Dim textTy = CType(doc.GetElement(listTextTyle(m).TypeId), TextNoteType)
                        ' X offset is 20 times the text size (in feet), divided by the scale. For
                        ' 3.5 mm text at scale 100: 0.011483 × 20 / 100 ≈ 0.0023 ft.
                        Dim sigleW As Double = textTy.GetParameters("文字大小")(0).AsDouble * 20 / scaleNun
                        ' For 3.5 mm text, cW = 300 + 2.5 × 135 = 637.5. With an 800 mm row at
                        ' scale 100, the text sits |0.02625 - 0.02092| / 2 + 0.02092 ≈ 0.0236 ft
                        ' below the row line.
                        Dim cW As Double = 300 + (textTy.GetParameters("文字大小")(0).AsDouble * 304.8 - 1) * 135
                        ppoint1 = DrawText(doc, ppoint1, widthList(m), sigleW, (Math.Abs(AllHeight - cW / 304.8 / scaleNun) / 2 + cW / 304.8 / scaleNun), value, listTextTyle(m), orview, sheet, typeList.Keys(m))
                    Next
                    linepoint = New XYZ(linepoint.X, linepoint.Y - AllHeight, 0)
                Next
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Appends every grid row whose include flag is not "False", in grid table order.
    ''' </summary>
    Private Sub GetDataRow(ByVal sheetGrid As GridView, ByRef datarow As List(Of DataRow))
        Dim sheetList As DataTable = CType(sheetGrid.DataSource, DataView).Table
        For Each da As DataRow In sheetList.Rows
            If da(0) = "False" Then
            Else
                datarow.Add(da)
            End If
        Next
    End Sub
    Private Function DrawVerticalLinePreviewRevit(ByVal doc As Document, ByVal xyz1 As XYZ, ByVal length As Double, ByVal Height As Double, newView As Autodesk.Revit.DB.View) As XYZ
        Dim pt1 As New XYZ(xyz1.X + Height, xyz1.Y, 0)
        Dim pt2 As New XYZ(pt1.X, pt1.Y - length, 0)
        Dim curve As Curve = Line.CreateBound(pt1, pt2)
        ' Same geometry as DrawVerticalLinePreview, but built with doc.Create, which is used for
        ' project documents.
        Dim acLine As DetailCurve = doc.Create.NewDetailCurve(newView, curve)
        Return pt2
    End Function
    Private Function DrawHorizontalLinePreviewRevit(ByVal doc As Document, ByVal xyz1 As XYZ, ByVal length As Double, ByVal Height As Double, newView As Autodesk.Revit.DB.View)
        Dim pt1 As New XYZ(xyz1.X, xyz1.Y - Height, 0)
        Dim pt2 As New XYZ(pt1.X + length, pt1.Y, 0)
        Dim curve As Curve = Line.CreateBound(pt1, pt2)
        ' Same geometry as DrawHorizontalLinePreview, but built with doc.Create, which is used for
        ' project documents.
        Dim acLine As DetailCurve = doc.Create.NewDetailCurve(newView, curve)
        Return pt2
    End Function

    Private Function DrawText(ByVal doc As Document, ByVal xyz As XYZ, ByVal length As Double, ByVal offset As Double, ByVal Height As Double, title As String, opts2 As TextNoteOptions, newView As Autodesk.Revit.DB.View, sheet As Element, ByVal v As String) As XYZ

        ' The note is placed `offset` right of and `Height` below the cell's top-left corner.
        Dim pt1 As New XYZ(xyz.X + offset, xyz.Y - Height, 0)
        Dim CurveText As TextNote = Nothing
        Dim offsetwidth As Double = 3.5 / 304.8
        CurveText = TextNote.Create(doc, newView.Id, pt1, title, opts2)
        If CurveText Is Nothing Then

        Else
            Dim ptydic = RevitDBOClass.GetPropertyDic(sheet, doc)
            ' Records "header:text:id," before any existing entries, in the form RefreshText
            ' parses.
            Dim str As String = v & ":" & title & ":" & CurveText.Id.ToString() & ","
            If (ptydic.ContainsKey("文字")) Then
                str &= ptydic("文字")
            End If
            RevitDBOClass.SetPropertyValue(sheet, "文字", str, doc)
        End If
        ' Returns the top-left corner of the next cell, `length` to the right.
        Return New XYZ(xyz.X + length, xyz.Y, 0)
    End Function



    ''' <summary>
    ''' Same as DrawHorizontalLinePreviewRevit, but uses the class field `doc`.
    ''' </summary>
    Private Function DrawHorizontalLine(ByVal xyz1 As XYZ, ByVal length As Double, ByVal Height As Double, newView As Autodesk.Revit.DB.View) As XYZ
        Dim pt1 As New XYZ(xyz1.X, xyz1.Y - Height, 0)
        Dim pt2 As New XYZ(pt1.X + length, pt1.Y, 0)
        Dim curve As Curve = Line.CreateBound(pt1, pt2)
        Dim acLine As DetailCurve = doc.Create.NewDetailCurve(newView, curve)
        Return pt2
    End Function

    ''' <summary>
    ''' Fixed name reported to Revit for this handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function

End Class
