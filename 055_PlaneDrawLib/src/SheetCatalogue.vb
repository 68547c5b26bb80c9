' Lists the sheets of the Revit document in a DevExpress grid as a drawing catalogue and passes
' catalogue work to a CataLogue external-event handler. Cinit builds the grid in one of two ways:
' from a column order stored in a sheet's extended properties, or from eight default columns. For
' each sheet it splits the sheet number with GetTbTh and reads title-block names grouped by
' GetViewTitle. The same per-sheet values are collected in sheetData, and the header layout lives
' in the shared fontstyle, which is loaded from the pub_cpt_class_HeaderSetting table or built
' from the grid columns. Each action button copies what the handler needs onto m_Handler, sets its
' state number and raises m_ExEvent, so the work runs when Revit executes the event.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data
Imports System.Text.RegularExpressions
Public Class SheetCatalogue
    ''' <summary>
    ''' Document the form reads. Load calls Cinit, which collects sheets from it, so it must be set
    ''' before the form is shown.
    ''' </summary>
    Public doc As Document
    Public uidoc As UIDocument
    Public uiapp As UIApplication
    Public command As ExternalCommandData
    ''' <summary>
    ''' One handler serves every button. The caller's fields and its state number are overwritten
    ''' before each Raise, so the last button pressed decides what the next run does.
    ''' </summary>
    Public m_Handler As New CataLogue
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>
    ''' One record per sheet, built alongside the grid rows. It is handed to m_Handler for
    ''' generating and refreshing the catalogue.
    ''' </summary>
    Public sheetData As New List(Of CatalogueClass)
    ''' <summary>
    ''' Shared, so header settings survive after this form closes and are seen by every instance. It
    ''' stays Nothing until the database or GetDefaultFontStyle fills it.
    ''' </summary>
    Public Shared fontstyle As FontStyle

    '指明是否在输入状态下不进行控件事件的触发
    Public noSet As String = "False"

    ''' <summary>
    ''' Cinit runs before GetDefaultFontStyle so that the default headers are derived from the
    ''' columns Cinit has just added. SelectAll then selects every row once the data is bound.
    ''' </summary>
    Private Sub SheetCatalogue_Load(sender As Object, e As EventArgs) Handles Me.Load

        NewUserControlProjectGongJinag.DevOperatingClass.SetGridViewAppearance(SheetGrid)
        SheetGrid.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
        SheetGrid.OptionsCustomization.AllowFilter = True
        SheetGrid.OptionsCustomization.AllowSort = True

        Cinit()
        GetDefaultFontStyle()


        SheetGrid.SelectAll()

    End Sub


    ''' <summary>
    ''' State 1 only needs the application, so only uiapp is passed before raising the event.
    ''' </summary>
    Private Sub LinkCadBtn_Click(sender As Object, e As EventArgs) Handles LinkCadBtn.Click

        '执行导入链接CAD目录图框
        m_Handler.uiapp = uiapp
        m_Handler.state = 1
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Builds the grid columns and the DataTable behind them. If any sheet carries extended
    ''' properties, SetExtendFromSheet supplies the columns and rows. Otherwise eight default
    ''' columns are created and one row is added per sheet. In both cases sheetData receives a
    ''' matching CatalogueClass for each row added.
    ''' </summary>
    Public Sub Cinit()
        '获取标题栏图框构件信息到字典
        Dim viewTitleBlocksDic As New Dictionary(Of ElementId, List(Of Element))
        ' Filled once here and reused for every sheet, so title blocks are not collected again per
        ' row.
        GetViewTitle(viewTitleBlocksDic)

        Dim listElement As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        Dim isHave As Boolean = False
        Dim navTable As New DataTable
        ' Sorting by sheet number fixes the row order, and so the running numbers given to the
        ' rows.
        SortSheetEle(listElement)

        '获取扩展属性表格
        navTable = SetExtendFromSheet(listElement, isHave, viewTitleBlocksDic)

        ' Default layout, used when no sheet has extended properties. The order of values in
        ' Rows.Add below must follow the column order set up here: SelectBox, SheetId, then
        ' listField.
        If isHave = False Then
            navTable.Columns.Add("SelectBox")
            navTable.Columns.Add("SheetId")
            Dim listHead As New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图幅", "版本", "图纸发布日期", "备注"}
            Dim listField As New List(Of String) From {"number", "sheetCatagory", "sheetNumber", "sheetName", "sheetSize", "version", "versionDate", "remark"}
            ' Captions in this list become read-only in the grid, because their values come from
            ' the model. Only 版本 and 备注 stay editable.
            Dim listBool As New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图幅", "图纸发布日期"}
            For m As Integer = 0 To listHead.Count - 1
                Dim column As New DevExpress.XtraGrid.Columns.GridColumn With {
                    .Caption = listHead.Item(m),
                    .Visible = True,
                    .FieldName = listField.Item(m)
                }
                column.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                If listBool.Contains(listHead.Item(m)) Then
                    column.OptionsColumn.AllowEdit = False
                End If
                SheetGrid.Columns.Add(column)
                '插入表格字段
                navTable.Columns.Add(listField.Item(m))
            Next


            Dim title As String = "V1.0"
            Dim Date1 As String
            Dim sheetNumber As String
            Dim remark As String = ""
            sheetData.Clear()
            Dim m_lv As Integer = 1
            For Each sheet As ViewSheet In listElement
                '项目版本,项目版本日期,备注
                Dim EleId As ElementId = sheet.Id
                ' Each sheet must have a parameter with this exact name. Item(0) takes the first
                ' match.
                Date1 = CType(sheet, ViewSheet).GetParameters("图纸发布日期").Item(0).AsString
                sheetNumber = CType(sheet, ViewSheet).SheetNumber
                Dim xx As String = sheetNumber
                Dim th As String = ""
                ' After this call xx holds the prefix and th holds the trailing number. For
                ' example, 建施-01 gives xx 建施 and th 01.
                GetTbTh(xx, th)
                Dim tuhao As String = xx
                Dim titleByTheLeft As String = GetTitleByTheLeft(sheet, viewTitleBlocksDic)
                Dim titleByTheLeft1 As String = GetTitleByTheLeft1(sheet, viewTitleBlocksDic)
                Dim titleByTheLeft2 As String = GetTitleByTheLeft2(sheet, viewTitleBlocksDic)

                ' The prefix is stored in the sheetCatagory field and the trailing number in the
                ' sheetNumber field. The version is always V1.0 and the remark is empty.
                navTable.Rows.Add("True", EleId, m_lv, tuhao, th, sheet.Name, titleByTheLeft, title, Date1, remark)
                Dim c As New CatalogueClass(EleId, sheetNumber, tuhao, th, sheet.Name, titleByTheLeft, titleByTheLeft1, titleByTheLeft2, Date1)
                sheetData.Add(c)
                m_lv += 1
            Next
        End If

        Dim isSQLFontStyle As Boolean = False
        ' Runs after the columns exist, so that grid columns missing from the stored header
        ' settings are appended to fontstyle.
        SetSqlToFontstyle(isSQLFontStyle)

        ' Adds sheets that have no extended properties when the grid was built from them. Such
        ' sheets got no row in SetExtendFromSheet, so the table has fewer rows than there are
        ' sheets.
        If isHave AndAlso listElement.Count > navTable.Rows.Count Then
            Dim title1 As String = "V1.0"
            Dim Date2 As String
            Dim remark1 As String = ""
            ' Numbering continues after the existing rows. With 12 rows already present, the first
            ' added sheet gets 13.
            Dim m_lv2 As Integer = navTable.Rows.Count + 1
            For Each sheet As Element In listElement
                Dim getIntsertView As Boolean = False
                For Each item As DataRow In navTable.Rows
                    ' Column 1 holds the sheet id, so ids are compared as strings to find sheets
                    ' that already have a row.
                    If item(1).ToString = sheet.Id.ToString Then
                        getIntsertView = True
                    End If
                Next
                If getIntsertView Then Continue For
                Dim EleId As ElementId = sheet.Id
                Date2 = CType(sheet, ViewSheet).GetParameters("图纸发布日期").Item(0).AsString
                Dim ss As String = CType(sheet, ViewSheet).SheetNumber
                Dim xx As String = ss
                Dim th As String = ""
                GetTbTh(xx, th)
                Dim titleByTheLeft As String = GetTitleByTheLeft(sheet, viewTitleBlocksDic)
                Dim titleByTheLeft1 As String = GetTitleByTheLeft1(sheet, viewTitleBlocksDic)
                Dim titleByTheLeft2 As String = GetTitleByTheLeft2(sheet, viewTitleBlocksDic)
                Dim vlist As New List(Of Object)
                vlist.Add("True")
                vlist.Add(EleId)
                ' Without header settings there is no column mapping, so no rows are added for the
                ' remaining sheets.
                If fontstyle Is Nothing Then Continue For
                ' Values are appended in listHeader order, so each header must line up with the
                ' table column at the same position. The 序号 header gets the running number,
                ' TitleMessage picks the sheet value, and any unknown title gets an empty string.
                For j As Integer = 0 To fontstyle.listHeader.Count - 1

                    If fontstyle.listHeader(j).CataHeader = "序号" Then
                        vlist.Add(m_lv2)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图纸编号" Then
                        vlist.Add(ss)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图号" Then
                        vlist.Add(th)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图别" Then
                        vlist.Add(xx)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图纸名称" Then
                        vlist.Add(sheet.Name)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图框大小" Then
                        vlist.Add(titleByTheLeft)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图框族名称" Then
                        vlist.Add(titleByTheLeft1)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图框族类型" Then
                        vlist.Add(titleByTheLeft2)
                    ElseIf fontstyle.listHeader(j).TitleMessage = "图纸发布日期" Then
                        vlist.Add(Date2)
                    Else
                        vlist.Add("")
                    End If

                Next
                Dim vnum As Object() = vlist.ToArray
                navTable.Rows.Add(vnum)
                Dim c1 As New CatalogueClass(EleId, ss, xx, th, sheet.Name, titleByTheLeft, titleByTheLeft1, titleByTheLeft2, Date2)
                sheetData.Add(c1)
                m_lv2 += 1
            Next
        End If

        GridControl1.DataSource = navTable
        SheetGrid.BestFitColumns()

    End Sub


    ''' <summary>
    ''' Loads header settings from the database into a new fontstyle and sets isSql when at least
    ''' one row exists. With no rows, fontstyle keeps its previous value, which may be Nothing.
    ''' </summary>
    Private Sub SetSqlToFontstyle(Optional ByRef isSql As Boolean = False)
        Dim PicTypeDics As New Dictionary(Of String, List(Of PlotSettingFrm.PicNameClass))
        Dim sql = "select * from pub_cpt_class_HeaderSetting"
        SqlDbOperating.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        SqlDbOperating.g_db.QueryInterfacePara(sql, ds, Nothing)
        Dim listHead As New List(Of HeaderClass)
        If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            fontstyle = New FontStyle
            ' Text style, size, column height and MaxRow are overwritten on every row, so the
            ' values from the last row are the ones kept.
            For Each item As DataRow In ds.Tables(0).Rows
                Dim vo As New HeaderClass(item("orderId"), item("cataHeader"), item("titleMessage"), item("columnWidth"), item("widthScale"))
                listHead.Add(vo)
                isSql = True
                fontstyle.textStyle = item("textStyle")
                fontstyle.textSize = item("textSizes")
                fontstyle.columnHeight = item("columnHeight")
                fontstyle.MaxRow = item("MaxRow")
            Next
            ' Grid columns that have no stored header are appended with width 1000 and scale 0.7.
            ' With 5 stored headers, the first missing column gets order id 6. The next gets 8,
            ' because both the count and orderIdPlus have grown by one.
            Dim orderIdPlus As Integer = 1
            For Each item1 As DevExpress.XtraGrid.Columns.GridColumn In SheetGrid.Columns
                If item1.Caption = "图纸ID" Then Continue For
                If item1.FieldName = "SelectBox" Then Continue For
                Dim getPlus As Boolean = True
                For Each item2 As HeaderClass In listHead
                    If item2.CataHeader = item1.Caption Then
                        getPlus = False
                    End If
                Next
                If getPlus Then
                    Dim vo As New HeaderClass(listHead.Count + orderIdPlus, item1.Caption, "", 1000, 0.7)
                    listHead.Add(vo)
                    orderIdPlus += 1
                End If
            Next
            fontstyle.listHeader = listHead
        End If
    End Sub

    ''' <summary>
    ''' Finds the first sheet whose extended-property dictionary is not empty and reads its 排序
    ''' value, split on ∷, as the column order. Every sheet with properties then gets one row;
    ''' sheets without properties get neither a row nor a sheetData entry. isHave reports whether
    ''' any sheet had properties.
    ''' </summary>
    Private Function SetExtendFromSheet(listElement As List(Of Element), ByRef isHave As Boolean, viewTitleBlocksDic As Dictionary(Of ElementId, List(Of Element))) As DataTable

        Dim listSort As New List(Of String)
        For Each sheet As ViewSheet In listElement

            Dim propertyDic As IDictionary(Of String, String) = RevitDBOClass.GetPropertyDic(sheet, doc)
            If propertyDic.Count = 0 Then
                Continue For
            End If
            listSort = propertyDic("排序").Split("∷"c).ToList
            isHave = True
            Exit For
        Next


        Dim navTable As New DataTable
        If isHave Then
            navTable.Columns.Add("SelectBox")
            navTable.Columns.Add("SheetId")
            For Each item In listSort
                ' Empty names come from separators with nothing between them and produce no
                ' column.
                If item = "" Then Continue For
                ' Columns whose values come from the model are read-only, as in the default
                ' layout.
                Dim listHead As New List(Of String) From {"序号", "图纸编号", "图别", "图号", "图纸名称", "图纸发布日期", "图框大小", "图幅"}
                Dim column As New DevExpress.XtraGrid.Columns.GridColumn With {
                    .Caption = item,
                    .Visible = True,
                    .FieldName = item
                }
                column.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                If listHead.Contains(item) Then
                    column.OptionsColumn.AllowEdit = False
                End If
                SheetGrid.Columns.Add(column)
                '插入表格字段
                navTable.Columns.Add(item)
            Next
        End If
        Dim Date1 As String
        Dim sheetNumber As String
        For Each sheet As ViewSheet In listElement

            Dim propertyDic As IDictionary(Of String, String) = RevitDBOClass.GetPropertyDic(sheet, doc)
            If propertyDic.Count = 0 Then
                Continue For
            End If
            isHave = True
            Dim vrowList As New List(Of Object)
            vrowList.Add("True")
            vrowList.Add(sheet.Id)

            ' Values follow listSort order. Values equal to True or False are left out, so they
            ' take no cell in the row.
            For i As Integer = 0 To listSort.Count - 1
                For j As Integer = 0 To propertyDic.Count - 1
                    If propertyDic.Keys(j) = listSort(i) Then
                        If propertyDic.Values(j) = "True" OrElse propertyDic.Values(j) = "False" Then Continue For
                        vrowList.Add(propertyDic.Values(j))
                    End If
                Next
            Next
            Dim EleId As ElementId = sheet.Id
            Date1 = CType(sheet, ViewSheet).GetParameters("图纸发布日期").Item(0).AsString
            sheetNumber = CType(sheet, ViewSheet).SheetNumber
            Dim xx As String = sheetNumber
            Dim th As String = ""
            GetTbTh(xx, th)
            Dim tuhao As String = xx
            Dim titleByTheLeft As String = GetTitleByTheLeft(sheet, viewTitleBlocksDic)
            Dim titleByTheLeft1 As String = GetTitleByTheLeft1(sheet, viewTitleBlocksDic)
            Dim titleByTheLeft2 As String = GetTitleByTheLeft2(sheet, viewTitleBlocksDic)
            Dim c As New CatalogueClass(EleId, sheetNumber, tuhao, th, sheet.Name, titleByTheLeft, titleByTheLeft1, titleByTheLeft2, Date1)
            sheetData.Add(c)
            Dim vnum As Object() = vrowList.ToArray
            navTable.Rows.Add(vnum)
        Next
        Return navTable
    End Function

    ''' <summary>
    ''' Rebuilds the list ordered by sheet number through a dictionary keyed by that number, so two
    ''' sheets with the same number would make Add throw. The order uses string comparison, so A-10
    ''' comes before A-2.
    ''' </summary>
    Public Shared Sub SortSheetEle(ByRef listElement As List(Of Element))
        Dim sheetDic As New Dictionary(Of String, Element)
        For Each item In listElement
            Dim sheet As ViewSheet = CType(item, ViewSheet)
            sheetDic.Add(sheet.SheetNumber, item)
        Next
        listElement = (From ele In sheetDic Order By ele.Key Select ele.Value).ToList
    End Sub
    ''' <summary>
    ''' Splits a sheet number into a trailing run of digits and Latin letters (returned in th) and
    ''' the rest (left in sheetNumber). The loop scans from the end and collects characters until a
    ''' non-alphanumeric character has been passed; the next alphanumeric character then stops the
    ''' loop. For JS-01 it collects 1 and 0, meets the dash and stops at S, giving th 01 and
    ''' sheetNumber JS.
    ''' </summary>
    Private Sub GetTbTh(ByRef sheetNumber As String, ByRef th As String)
        Dim temp As String = ""
        Dim isFirst As Boolean = True
        For i As Integer = sheetNumber.Count - 1 To 0 Step -1
            ' Chinese characters count as separators here because the pattern matches only Latin
            ' letters. So 建施01 gives th 01 and leaves 建施 after the replacement.
            If IsNumeric(sheetNumber(i)) OrElse Regex.IsMatch(sheetNumber(i), "[a-zA-Z]+") Then
                If isFirst Then
                    temp = temp & sheetNumber(i)
                    isFirst = True
                Else
                    Exit For
                End If
            Else
                isFirst = False
            End If
        Next
        ' The characters were collected from the end, so they are reversed to restore the original
        ' order.
        Dim listtemp = temp.Reverse.ToList
        For Each item In listtemp
            th = th & item
        Next
        If th = "" Then
            sheetNumber = sheetNumber
        Else
            ' Replace removes every occurrence of th and every dash, not only the trailing part. A
            ' number that is entirely alphanumeric, such as A101, is left empty.
            sheetNumber = sheetNumber.Replace(th, "").Replace("-", "")
        End If
    End Sub
    ''' <summary>
    ''' Groups title-block instances by the view that owns them, which for sheet title blocks is the
    ''' sheet. This lets each sheet's title blocks be looked up by its id.
    ''' </summary>
    Private Sub GetViewTitle(viewTitleBlocksDic As Dictionary(Of ElementId, List(Of Element)))

        Dim titleBlocks As List(Of Element) = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements()
        For i As Integer = 0 To titleBlocks.Count - 1
            Dim titleBlock As Element = titleBlocks(i)
            If titleBlock.OwnerViewId IsNot Nothing Then
                If viewTitleBlocksDic.ContainsKey(titleBlock.OwnerViewId) = False Then
                    viewTitleBlocksDic.Add(titleBlock.OwnerViewId, New List(Of Element)())
                End If
                viewTitleBlocksDic(titleBlock.OwnerViewId).Add(titleBlock)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns an empty string for a sheet with no title block and uses only the first title block
    ''' found. The result is the type name when it equals the family name, otherwise Family : Type.
    ''' For example, family 图框 with type A1 gives 图框 : A1.
    ''' </summary>
    Private Function GetTitleByTheLeft(sheet As Element, viewTitleBlocksDic As Dictionary(Of ElementId, List(Of Element)))
        Dim sheetSize As String = ""
        If viewTitleBlocksDic.ContainsKey(sheet.Id) = False Then
            Return sheetSize
        End If

        Dim titleBlocks As List(Of Element) = viewTitleBlocksDic(sheet.Id)
        If titleBlocks.Count > 0 Then
            Dim fsName As String = CType(doc.GetElement(titleBlocks(0).GetTypeId()), FamilySymbol).Name
            Dim fsFamilyName As String = CType(doc.GetElement(titleBlocks(0).GetTypeId()), FamilySymbol).FamilyName
            Dim titleStr As String = ""
            If fsName = fsFamilyName Then
                titleStr = fsName
            Else
                titleStr = fsFamilyName & " : " & fsName
            End If
            sheetSize = titleStr
        End If

        Return sheetSize
    End Function
    ''' <summary>
    ''' Same lookup as GetTitleByTheLeft, returning only the family name of the first title block.
    ''' </summary>
    Private Function GetTitleByTheLeft1(sheet As Element, viewTitleBlocksDic As Dictionary(Of ElementId, List(Of Element)))
        Dim sheetSize As String = ""
        If viewTitleBlocksDic.ContainsKey(sheet.Id) = False Then
            Return sheetSize
        End If

        Dim titleBlocks As List(Of Element) = viewTitleBlocksDic(sheet.Id)
        If titleBlocks.Count > 0 Then
            Dim fsFamilyName As String = CType(doc.GetElement(titleBlocks(0).GetTypeId()), FamilySymbol).FamilyName '族名称
            sheetSize = fsFamilyName
        End If

        Return sheetSize
    End Function
    ''' <summary>
    ''' Same lookup, returning only the type name of the first title block.
    ''' </summary>
    Private Function GetTitleByTheLeft2(sheet As Element, viewTitleBlocksDic As Dictionary(Of ElementId, List(Of Element)))
        Dim sheetSize As String = ""
        If viewTitleBlocksDic.ContainsKey(sheet.Id) = False Then
            Return sheetSize
        End If

        Dim titleBlocks As List(Of Element) = viewTitleBlocksDic(sheet.Id)
        If titleBlocks.Count > 0 Then
            Dim fsName As String = CType(doc.GetElement(titleBlocks(0).GetTypeId()), FamilySymbol).Name '族类型
            sheetSize = fsName
        End If

        Return sheetSize
    End Function
    Private Sub Replace_Click(sender As Object, e As EventArgs) Handles Replace.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' State 2 also receives the grid, the sheet records and this form, so the handler can read and
    ''' update them.
    ''' </summary>
    Private Sub RecognizeBtn_Click(sender As Object, e As EventArgs) Handles RecognizeBtn.Click
        m_Handler.command = command
        m_Handler.doc = doc
        m_Handler.sheetGrid = SheetGrid
        m_Handler.sheetData = sheetData
        m_Handler.SheetCatalogue = Me
        m_Handler.state = 2
        m_ExEvent.Raise()
    End Sub

    Private Sub RevitBtn_Click(sender As Object, e As EventArgs) Handles RevitBtn.Click
        m_Handler.uiapp = uiapp
        m_Handler.state = 3
        m_Handler.doc = doc
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Reloads header settings from the database first. If none are stored, a header list is built
    ''' from the current grid columns for the HeaderSet dialog to edit.
    ''' </summary>
    Private Sub HeaderSet_Click(sender As Object, e As EventArgs) Handles HeaderSet.Click
        Dim form = New HeaderSet()
        Dim isSQLFontStyle As Boolean = False
        SetSqlToFontstyle(isSQLFontStyle)

        If isSQLFontStyle Then
            form.dataList = fontstyle.listHeader
            form.colHeight = fontstyle.columnHeight
            form.Owner = Me
            form.oldfontstyle = fontstyle
        Else
            Dim listHead As New List(Of String) From {"图别", "图号", "图纸名称", "图纸发布日期", "图框大小"}
            Dim listHeader As New List(Of HeaderClass)
            ' Starts from the current fontstyle's height when one exists, so unsaved settings are
            ' kept.
            Dim columnHeigth As Integer = 1000
            If fontstyle IsNot Nothing Then
                columnHeigth = fontstyle.columnHeight
            End If
            Dim colWidth As Double = 1000.0
            Dim widthScale As Double = 0.7
            Dim listitemStr1 As New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图幅", "版本", "版本日期", "备注"}
            Dim listitemWidth As New List(Of String) From {"800", "2850", "2850", "9450", "1200", "1000", "1500", "2600"}
            Dim dicori As New Dictionary(Of String, String)
            For i As Integer = 0 To listitemStr1.Count - 1
                dicori.Add(listitemStr1(i), listitemWidth(i))
            Next
            '为了显示表格首行列头和很宽
            For i As Integer = 0 To SheetGrid.Columns.Count - 1
                Dim column As DevExpress.XtraGrid.Columns.GridColumn = SheetGrid.Columns(i)

                If column.Caption = "图纸ID" Then Continue For
                If column.FieldName = "SelectBox" Then Continue For

                Dim HeaderColName As String = ""
                If listHead.Contains(column.Caption) Then
                    HeaderColName = column.Caption
                End If
                ' The 图幅 column is titled 图框大小 in the header settings.
                If column.Caption = "图幅" Then
                    HeaderColName = "图框大小"
                End If


                If fontstyle IsNot Nothing Then
                    For Each itemHeader In fontstyle.listHeader
                        If itemHeader.CataHeader = column.Caption Then
                            '表头Item
                            HeaderColName = itemHeader.TitleMessage
                            colWidth = itemHeader.ColumnWidth
                            widthScale = itemHeader.WidthScale
                        End If
                    Next
                Else
                    If dicori.ContainsKey(column.Caption) Then
                        colWidth = dicori(column.Caption)
                    End If
                End If
                ' The order id is the grid column index, so skipped columns leave gaps in the
                ' numbering.
                listHeader.Add(New HeaderClass(i, column.Caption, HeaderColName, colWidth, widthScale))
            Next
            form.dataList = listHeader
            form.colHeight = columnHeigth
            form.Owner = Me
            form.oldfontstyle = fontstyle
        End If

        ' On OK the new headers are applied to the grid first, then stored as the shared fontstyle
        ' and saved to the database. Only after that is state 6 raised, so the handler sees the
        ' updated grid.
        If form.ShowDialog = DialogResult.OK Then
            CataLogue.ApplyToGridControl(form.fontstyle.listHeader, SheetGrid, sheetData, False)
            fontstyle = form.fontstyle
            CataLogue.SaveHeaderToSql(fontstyle)
            m_Handler.sheetGrid = Me.SheetGrid
            m_Handler.doc = doc
            m_Handler.state = 6
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless at least one row has SelectBox equal to True. Column 0 of the bound
    ''' table is SelectBox.
    ''' </summary>
    Private Sub GenerateDrawing_Click(sender As Object, e As EventArgs) Handles GenerateDrawing.Click
        Dim haveSelect As Boolean = False
        For i As Integer = 0 To SheetGrid.RowCount - 1
            If CType(SheetGrid.GetRow(i), DataRowView).Row.Item(0) = "True" Then
                haveSelect = True
                Exit For
            End If
        Next
        If haveSelect = False Then
            Return
        End If

        '如果当前视图不是平面视图，画不出详图索引，然后是要提示切换；前两个条件用于判定是否为平面视图和立面视图；
        Dim isCurrentPlanView As Boolean = TypeOf doc.ActiveView Is ViewPlan
        Dim isCurrentSheetView As Boolean = TypeOf doc.ActiveView Is ViewSheet
        Dim isCurrentLegendView As Boolean = (doc.ActiveView.ViewType = ViewType.Legend)
        ' Only plan, sheet and legend views are accepted as the active view. Any other view type
        ' shows a prompt and stops.
        If isCurrentPlanView = False AndAlso isCurrentSheetView = False AndAlso isCurrentLegendView = False Then

            MsgBox("当前视图无法生成，请切换至平面/图纸/图例视图", vbInformation, "提示")
            Return

        End If
        ' Ensures the handler always receives headers, falling back to the built-in defaults.
        If fontstyle Is Nothing Then
            GetDefaultFontStyle()
        End If
        m_Handler.sheetGrid = Me.SheetGrid
        m_Handler.state = 4
        m_Handler.doc = doc
        ' CataLogue.fontstyle is shared, so it is set on the class rather than on m_Handler.
        CataLogue.fontstyle = fontstyle
        m_Handler.sheetData = sheetData
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Builds default headers from the grid columns, but only when fontstyle is missing or has no
    ''' headers. Widths come from a fixed table keyed by caption, and the text is fixed at 3.5 仿宋
    ''' with 20 rows and height 1000.
    ''' </summary>
    Private Sub GetDefaultFontStyle()


        If fontstyle IsNot Nothing AndAlso fontstyle.listHeader.Count > 0 Then
            Exit Sub
        End If
        Dim columnHeigth As Integer = 1000
        Dim colWidth As Double = 1000.0
        Dim widthScale As Double = 0.7
        Dim listitemStr As New List(Of String) From {"图别", "图号", "图纸名称", "图纸发布日期", "图框大小"}
        Dim listitemStr1 As New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图幅", "版本", "版本日期", "备注"}
        Dim listitemWidth As New List(Of String) From {"800", "2850", "2850", "9450", "1200", "1000", "1500", "2600"}
        Dim dicori As New Dictionary(Of String, String)
        For i As Integer = 0 To listitemStr1.Count - 1
            dicori.Add(listitemStr1(i), listitemWidth(i))
        Next
        Dim listHeader As New List(Of HeaderClass)
        '为了显示表格首行列头和很宽
        For i As Integer = 0 To SheetGrid.Columns.Count - 1
            Dim column As DevExpress.XtraGrid.Columns.GridColumn = SheetGrid.Columns(i)

            If column.Caption = "图纸ID" Then Continue For
            If column.FieldName = "SelectBox" Then Continue For

            Dim HeaderColName As String = ""
            If listitemStr.Contains(column.Caption) Then
                HeaderColName = column.Caption
            End If
            If column.Caption = "图幅" Then
                HeaderColName = "图框大小"
            End If


            ' Widths are strings converted to Double. A caption not in the table keeps the
            ' previous column's width.
            If dicori.ContainsKey(column.Caption) Then
                colWidth = dicori(column.Caption)

            End If
            listHeader.Add(New HeaderClass(i, column.Caption, HeaderColName, colWidth, widthScale))
        Next
        fontstyle = New FontStyle With {
            .columnHeight = 1000,
            .MaxRow = 20,
            .textSize = 3.5,
            .textStyle = "仿宋",
            .listHeader = listHeader
        }
    End Sub

    ''' <summary>
    ''' Rebuilds sheetData from the model's current sheets, not from the grid rows, then raises
    ''' state 5 so the handler can update the catalogue. It needs at least one selected row and an
    ''' accepted active view, like GenerateDrawing.
    ''' </summary>
    Private Sub RefreshCata_Click(sender As Object, e As EventArgs) Handles RefreshCata.Click
        Dim title As String = "V1.0"
        Dim remark As String = ""
        Dim viewTitleBlocksDic As New Dictionary(Of ElementId, List(Of Element))
        Dim haveSelect As Boolean = False
        For i As Integer = 0 To SheetGrid.RowCount - 1
            If CType(SheetGrid.GetRow(i), DataRowView).Row.Item(0) = "True" Then
                haveSelect = True
                Exit For
            End If
        Next
        If haveSelect = False Then
            Return
        End If

        '如果当前视图不是平面视图，画不出详图索引，然后是要提示切换；前两个条件用于判定是否为平面视图和立面视图；
        Dim isCurrentPlanView As Boolean = TypeOf doc.ActiveView Is ViewPlan
        Dim isCurrentSheetView As Boolean = TypeOf doc.ActiveView Is ViewSheet
        Dim isCurrentLegendView As Boolean = (doc.ActiveView.ViewType = ViewType.Legend)
        If isCurrentPlanView = False AndAlso isCurrentSheetView = False AndAlso isCurrentLegendView = False Then

            MsgBox("当前视图无法生成，请切换至平面/图纸/图例视图", vbInformation, "提示")
            Return

        End If
        '获取标题栏图框构件信息到字典
        GetViewTitle(viewTitleBlocksDic)
        Dim Date1 As String
        Dim sheetNumber As String
        Dim listElement As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements()
        SortSheetEle(listElement)
        sheetData.Clear()
        For Each sheet As ViewSheet In listElement
            Dim EleId As ElementId = sheet.Id
            Date1 = CType(sheet, ViewSheet).GetParameters("图纸发布日期").Item(0).AsString
            sheetNumber = CType(sheet, ViewSheet).SheetNumber
            Dim xx As String = sheetNumber
            Dim titleByTheLeft As String = GetTitleByTheLeft(sheet, viewTitleBlocksDic)
            Dim titleByTheLeft1 As String = GetTitleByTheLeft1(sheet, viewTitleBlocksDic)
            Dim titleByTheLeft2 As String = GetTitleByTheLeft2(sheet, viewTitleBlocksDic)
            Dim th As String = ""
            GetTbTh(xx, th)
            Dim tuhao As String = xx
            Dim c As New CatalogueClass(EleId, sheetNumber, tuhao, th, sheet.Name, titleByTheLeft, titleByTheLeft1, titleByTheLeft2, Date1)
            sheetData.Add(c)
        Next

        m_Handler.sheetGrid = Me.SheetGrid
        m_Handler.state = 5
        m_Handler.doc = doc
        m_Handler.sheetData = sheetData
        CataLogue.fontstyle = fontstyle
        ' The handler fields are already set, but without header settings the event is not raised.
        If fontstyle Is Nothing Then
            MsgBox("请先进行表头设置", vbInformation, "提示")
            Return
        End If
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Replaces cells whose whole value equals the search text in editable columns. It skips the
    ''' read-only captions and any caption containing both 图 and 名, then reports the number of cells
    ''' changed.
    ''' </summary>
    Private Sub ReplaceValue_Click(sender As Object, e As EventArgs) Handles ReplaceValue.Click
        Dim listHead As New List(Of String) From {"序号", "图别", "图号", "图纸名称"}
        Dim form = New FindReplace
        If form.ShowDialog = DialogResult.OK Then
            Dim findValue As String = form.Text_Find.Text
            Dim replaceText As String = form.Replace_Find.Text
            Dim num As Integer = 0
            Dim listIndex As New List(Of Integer)
            '问题：老图框的关键字不能正好对应表头字段，有些不好替换
            For Each column As DevExpress.XtraGrid.Columns.GridColumn In SheetGrid.Columns
                If listHead.Contains(column.Caption) Then
                    Continue For
                End If
                ' The grid column's AbsoluteIndex is used directly as the DataRow column index
                ' below.
                If Not (column.Caption.Contains("图") AndAlso column.Caption.Contains("名")) AndAlso column.AbsoluteIndex <> -1 Then
                    listIndex.Add(column.AbsoluteIndex)
                End If
            Next
            For Each rowview As DataRowView In SheetGrid.DataSource
                For Each item In listIndex
                    If rowview.Row(item) = findValue Then
                        rowview.Row(item) = replaceText
                        num += 1
                    End If
                Next
            Next
            GridControl1.RefreshDataSource()
            MsgBox("全部完成。完成" & num & "处替换", vbInformation, "完成替换")
        End If
    End Sub

    ''' <summary>
    ''' Rejects values containing any of \ { } | &lt; &gt; [ ] ; ~ ` except in the 图纸编号, 图纸名称 and
    ''' 图纸发布日期 columns. Clearing the cell raises this event again with an empty value, which passes
    ''' the check.
    ''' </summary>
    Private Sub SheetGrid_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles SheetGrid.CellValueChanged
        Dim listHead As New List(Of String) From {"图纸编号", "图纸名称", "图纸发布日期"}
        If listHead.Contains(e.Column.Caption) Then Exit Sub
        Dim replceX As New Regex("(\\|\{|\}|\||\<|\>|\[|\]|\;|\~|\`)")
        If replceX.IsMatch(e.Value) Then
            MsgBox("名称不能包含下列任一字符： \ { } [ ] | ; < > ` ~等特殊符号,也不能包含任何不可打印的字符", vbInformation, "提示")
            SheetGrid.SetFocusedRowCellValue(e.Column, "")
        End If
    End Sub

    Private Sub CheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit.CheckedChanged
        Dim listRow = SheetGrid.GetSelectedRows.ToList
        Dim listCell = SheetGrid.GetSelectedCells
    End Sub

    ''' <summary>
    ''' Sets the string True on every row the view shows. This is the form the other handlers test.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        For i As Integer = 0 To SheetGrid.RowCount - 1
            SheetGrid.SetRowCellValue(i, "SelectBox", "True")
        Next
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        For i As Integer = 0 To SheetGrid.RowCount - 1
            SheetGrid.SetRowCellValue(i, "SelectBox", "False")
        Next
    End Sub

    ''' <summary>
    ''' Clicking a SelectBox cell sets every selected row to the opposite of the first selected
    ''' row's value. If the first row is False, all become True; anything else makes all False.
    ''' noSet converts from its string value, so this is skipped while Shift or Ctrl is held,
    ''' letting a multi-row selection grow without flipping boxes.
    ''' </summary>
    Private Sub SheetGrid_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles SheetGrid.RowCellClick
        If noSet Then Exit Sub

        If e.Column.FieldName = "SelectBox" Then
            Dim listIndex = SheetGrid.GetSelectedRows()
            Dim firstValue = SheetGrid.GetRow(listIndex(0))
            Dim fValue = "False"
            If TypeOf firstValue Is DataRowView Then
                fValue = CType(firstValue, DataRowView).Row(0)
            End If

            For Each item In listIndex
                Dim value = SheetGrid.GetRow(item)
                If TypeOf value Is DataRowView Then
                    If fValue = "False" Then
                        SheetGrid.SetRowCellValue(item, "SelectBox", "True")
                    Else
                        SheetGrid.SetRowCellValue(item, "SelectBox", "False")
                    End If
                End If

            Next
            '刷新行选择
            SheetGrid.RefreshData()
        End If
    End Sub


    ''' <summary>
    ''' Held Shift or Ctrl switches off the click toggle in SheetGrid_RowCellClick.
    ''' </summary>
    Private Sub SheetGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles SheetGrid.KeyDown
        If e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey Then
            noSet = "True"
        End If
    End Sub

    ''' <summary>
    ''' Wired to KeyUp despite its name. Releasing Shift or Ctrl turns the click toggle back on.
    ''' </summary>
    Private Sub SheetGrid_KeyPress(sender As Object, e As KeyEventArgs) Handles SheetGrid.KeyUp
        If e.KeyCode = Keys.ShiftKey OrElse e.KeyCode = Keys.ControlKey Then
            noSet = "False"
        End If
    End Sub
End Class
