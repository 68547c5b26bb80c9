' Builds structural schedule tables for columns, concrete walls, coupling beams and doors/windows.
' It draws them as detail lines and text notes, and it also makes a line-only preview inside a
' small annotation family that the user then places. Execute runs as a Revit external event: it
' picks the data dictionary matching gettypeName, redraws the preview family with the matching
' Preview method scaled by the active view's scale, saves and reloads that family, and asks Revit
' to start placing it. The full Draw methods take the same row data but write lines and text into
' a view of the document held in the doc field, using the text types collected by
' SetCharacterList. Every drawer splits its rows into tables of at most getRow rows, widens
' columns from the longest text in each table, and lays the tables side by side along +X from the
' start point.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports ProjectXmlAndImge
Imports RevitLibIxreVik
Imports System.Windows
Imports System.IO
Imports SqlDbOperating
Imports System.Data.SqlClient
''' <summary>
''' Callers fill the public fields before raising the external event. Execute and the drawing
''' helpers read them instead of taking everything as arguments.
''' </summary>
Public Class DrawTABLE
    Implements IExternalEventHandler

    Public TableForm As CreateTable = Nothing
    ''' <summary>
    ''' Execute resets this to Nothing on each run. The Draw methods use their own ppoint parameter,
    ''' which shadows this field inside them.
    ''' </summary>
    Public ppoint As XYZ
    ''' <summary>
    ''' Column rows grouped by key. Execute's 柱表 case previews each non-empty group in turn.
    ''' </summary>
    Public getInfo As Dictionary(Of String, List(Of ColDataClass))
    ''' <summary>
    ''' Wall rows grouped by key, read by Execute's 砼墙表 case.
    ''' </summary>
    Public getInfo1 As Dictionary(Of String, List(Of WallNameClass))
    ''' <summary>
    ''' Coupling-beam rows grouped by key, read by Execute's 连梁表 case.
    ''' </summary>
    Public getInfo2 As Dictionary(Of String, List(Of BeamNameClass))
    ''' <summary>
    ''' Door/window tables grouped by key, read by Execute's 门窗表 case. Groups with no rows are
    ''' skipped.
    ''' </summary>
    Public getInfo3 As Dictionary(Of String, DataTable)
    ''' <summary>
    ''' Labels for the door/window quantity sub-columns. Both door/window drawers read it for the
    ''' sub-header text and for the widest label, so it must be filled before they run.
    ''' </summary>
    Public TempList As List(Of String)
    ''' <summary>
    ''' Document that DrawText, DrawVerticalLine, DrawHorizontalLine and DrawTableTitle write into
    ''' through doc.Create, whatever doc argument is passed to the Draw methods. Execute also reads
    ''' the view scale and opens the preview family through it.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Maximum data rows per table. Every drawer takes a Mod by it, so a value of 0 throws
    ''' DivideByZeroException.
    ''' </summary>
    Public getRow As Integer
    ''' <summary>
    ''' Must equal one of the four Case labels in Execute. Any other value skips the redraw, yet the
    ''' family is still reloaded and placement is still requested.
    ''' </summary>
    Public gettypeName As String '区分表格类型
    Public isSingle As Boolean '据此决定是单层还是多层
    Public fontStyle As List(Of TextNoteType)
    ''' <summary>
    ''' Filled by GetClassRuleKey: type name mapped to its list of keywords.
    ''' </summary>
    Public ClassRuleKeyDic As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Opens the preview family from disk and rewrites its lines once for each non-empty group,
    ''' saving after each. It then deletes the project's copy of the family, loads the saved file
    ''' and posts a placement request for its first type. Every non-empty group clears and redraws
    ''' the same family view, so the file that is loaded shows the last non-empty group.
    ''' </summary>
    Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        Dim t As New Transaction(doc)
        Dim listind As New List(Of TextNoteType)
        ppoint = Nothing
        Dim curColumnType As Element = Nothing '当前选择的表格族
        Dim TableTitle As String = "CX-预览框"

        ' Reads the active view's scale parameter by name as an integer such as 100. The preview
        ' divides all its sizes by this value. The view must have a parameter of that name,
        ' because element (0) is taken without a check.
        t.Start("获取试图比例")
        Dim sleV As Integer = CType(doc.ActiveView, Element).GetParameters("视图比例")(0).AsInteger
        t.Commit()

        ' Resolves to RFA\<Revit version number>\CX-预览框.rfa beside the running assembly, so a copy
        ' of the family has to exist for each Revit version that runs this code.
        Dim filePath_One As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) & "\RFA\" & doc.Application.VersionNumber & "\" & TableTitle & ".rfa"
        Dim ddocWrap As Document = doc.Application.OpenDocumentFile(filePath_One)

        ' One transaction object is reused for every group. Each Start is matched by a Commit or,
        ' inside the Catch, a RollBack.
        Dim t_Wrap As New Transaction(ddocWrap)
        Select Case gettypeName
            Case "柱表"
                '存在族对象不存在包含构件的情况
                Dim nullNum As Integer = 0
                ' Each group runs in its own Try, so a failure in one group is shown and the loop
                ' goes on with the next one.
                For Each entry In getInfo
                    Try
                        Dim Key As String = entry.Key
                        Dim FreeAnnotationDatas As List(Of ColDataClass) = entry.Value

                        ' Empty groups are only counted. If every group is empty, the family is
                        ' closed unsaved and nothing is placed.
                        If FreeAnnotationDatas.Count = 0 Then
                            nullNum += 1
                            Continue For
                        Else
                            ' Collects every detail line in the family. The owner view of the
                            ' first line is where the new preview is drawn, so the family must
                            ' keep at least one line; otherwise views(0) throws and the message
                            ' box reports it.
                            Dim views = New FilteredElementCollector(ddocWrap).OfCategory(BuiltInCategory.OST_Lines).ToList.Select(Function(e) e.Id).ToList
                            Dim newView As View = ddocWrap.GetElement(ddocWrap.GetElement(views(0)).OwnerViewId)
                            '修改
                            t_Wrap.Start("修改预览族")
                            ' All old lines are deleted first so the previous group's drawing does
                            ' not remain under the new one. The new lines then become the set
                            ' found on the next pass.
                            ddocWrap.Delete(views)
                            ' Drawn from the family origin (0,0,0). Sizes are divided by the scale
                            ' read above.
                            DrawTablePreview(FreeAnnotationDatas, New XYZ(0, 0, 0), getRow, ddocWrap, newView, sleV)
                            t_Wrap.Commit()
                            ' Saves over the same .rfa path, which is the file LoadFamily reads
                            ' later in this method.
                            ddocWrap.Save()
                        End If
                    Catch ex As Exception
                        ' Rolls back only when the failure came between Start and Commit. An error
                        ' in views(0) or GetElement happens before Start, and no transaction is
                        ' open then.
                        If t_Wrap.GetStatus() = TransactionStatus.Started Then
                            t_Wrap.RollBack()
                        End If
                        MsgBox(ex.Message + ex.StackTrace)
                    End Try
                Next
                ' An empty dictionary also gives 0 = 0 and ends the command here.
                If nullNum = getInfo.Count Then
                    '都是空的
                    ddocWrap.Close(False)
                    BatchCreateTable.RestoreFatherForms()
                    Exit Sub
                End If

            Case "砼墙表"
                Dim nullNum As Integer = 0
                For Each entry In getInfo1
                    ' The wall and beam cases hand this instance to AnnotationUpdater before every
                    ' group, including empty ones. The column case only does so after the family
                    ' reload.
                    AnnotationUpdater.dataClass = Me
                    Try
                        Dim Key As String = entry.Key
                        Dim FreeAnnotationDatas As List(Of WallNameClass) = entry.Value
                        If FreeAnnotationDatas.Count = 0 Then
                            nullNum += 1
                            Continue For
                        Else
                            Dim views = New FilteredElementCollector(ddocWrap).OfCategory(BuiltInCategory.OST_Lines).ToList.Select(Function(e) e.Id).ToList
                            Dim newView As View = ddocWrap.GetElement(ddocWrap.GetElement(views(0)).OwnerViewId)
                            '修改
                            t_Wrap.Start("修改预览族")
                            ddocWrap.Delete(views)
                            ' Same per-group sequence as the column case: delete all lines, draw
                            ' the wall preview, commit, save.
                            DrawWallTablePreview(FreeAnnotationDatas, New XYZ(0, 0, 0), getRow, ddocWrap, newView, sleV)
                            t_Wrap.Commit()
                            ddocWrap.Save()

                        End If

                    Catch ex As Exception
                        If t_Wrap.GetStatus() = TransactionStatus.Started Then
                            t_Wrap.RollBack()
                        End If
                        MsgBox(ex.Message + ex.StackTrace)
                    End Try
                Next
                ' Every wall group was empty: close without saving, restore the parent forms and
                ' stop.
                If nullNum = getInfo1.Count Then
                    '都是空的
                    ddocWrap.Close(False)
                    BatchCreateTable.RestoreFatherForms()
                    Exit Sub
                End If


            Case "连梁表"
                Dim nullNum As Integer = 0
                For Each entry In getInfo2
                    AnnotationUpdater.dataClass = Me
                    Try
                        Dim Key As String = entry.Key
                        Dim FreeAnnotationDatas As List(Of BeamNameClass) = entry.Value

                        If FreeAnnotationDatas.Count = 0 Then
                            nullNum += 1
                            Continue For
                        Else
                            Dim views = New FilteredElementCollector(ddocWrap).OfCategory(BuiltInCategory.OST_Lines).ToList.Select(Function(e) e.Id).ToList
                            Dim newView As View = ddocWrap.GetElement(ddocWrap.GetElement(views(0)).OwnerViewId)
                            '修改
                            t_Wrap.Start("修改预览族")
                            ddocWrap.Delete(views)
                            ' Same per-group sequence, with the beam preview.
                            DrawBeamTablePreview(FreeAnnotationDatas, New XYZ(0, 0, 0), getRow, ddocWrap, newView, sleV)
                            t_Wrap.Commit()
                            ddocWrap.Save()

                        End If

                    Catch ex As Exception
                        If t_Wrap.GetStatus() = TransactionStatus.Started Then
                            t_Wrap.RollBack()
                        End If
                        MsgBox(ex.Message + ex.StackTrace)
                    End Try
                Next
                ' Every beam group was empty: close without saving, restore the parent forms and
                ' stop.
                If nullNum = getInfo2.Count Then
                    '都是空的
                    ddocWrap.Close(False)
                    BatchCreateTable.RestoreFatherForms()
                    Exit Sub
                End If

            Case "门窗表"
                ' Door/window groups test Rows.Count instead of counting empties, and there is no
                ' all-empty exit. With no rows at all, the unchanged family is still reloaded and
                ' placed.
                For Each entry In getInfo3
                    Try
                        Dim Key As String = entry.Key
                        Dim FreeAnnotationDatas As DataTable = entry.Value
                        If FreeAnnotationDatas.Rows.Count < 1 Then
                            Continue For
                        Else
                            Dim views = New FilteredElementCollector(ddocWrap).OfCategory(BuiltInCategory.OST_Lines).ToList.Select(Function(e) e.Id).ToList
                            Dim newView As View = ddocWrap.GetElement(ddocWrap.GetElement(views(0)).OwnerViewId)
                            '修改
                            t_Wrap.Start("修改预览族")
                            ddocWrap.Delete(views)
                            DrawMCDTablePreview(FreeAnnotationDatas, New XYZ(0, 0, 0), getRow, ddocWrap, newView, sleV)
                            t_Wrap.Commit()
                            ddocWrap.Save()

                        End If

                    Catch ex As Exception
                        If t_Wrap.GetStatus() = TransactionStatus.Started Then
                            t_Wrap.RollBack()
                        End If
                        MsgBox(ex.Message + ex.StackTrace)
                    End Try
                Next

        End Select

        ' The family document is closed before it is loaded into the project.
        ddocWrap.Close()
        '加载预览族
        Try

            t.Start("表格预览")
            ' Deletes the project's existing copy of the family, found by its name, so that
            ' LoadFamily brings in the file just saved. fa is cleared so it can receive the newly
            ' loaded family.
            Dim fa As Family = CreateDetailElement.GetFamily(doc, TableTitle)  '表格族
            doc.Delete(fa.Id)
            fa = Nothing
            doc.LoadFamily(filePath_One, fa)
            ' The first type of the loaded family becomes the element type to place.
            Dim fas As List(Of Element) = RevitVersionClass.GetFamilySymbols(fa)
            curColumnType = fas(0)
            t.Commit()
            AnnotationUpdater.dataClass = Me
        Catch ex As Exception
            ' Any failure in deleting or loading undoes the project transaction, shows the
            ' message, restores the parent forms and returns without placing.
            t.RollBack()
            MsgBox(ex.Message + ex.StackTrace)
            BatchCreateTable.RestoreFatherForms()
            Exit Sub
        End Try
        ' Revit starts interactive placement of curColumnType after this handler returns.
        app.ActiveUIDocument.PostRequestForElementTypePlacement(curColumnType)
    End Sub
    ''' <summary>
    ''' 设置字符类型列表
    ''' </summary>
    ''' <param name="typeList"></param>
    ''' <remarks></remarks>
    Public Sub SetCharacterList(ByRef typeList As List(Of TextNoteType))
        Dim type1 As TextNoteType = Nothing
        Dim type2 As TextNoteType = Nothing
        Dim type3 As TextNoteType = Nothing
        Dim type4 As Element = Nothing '用其他标注样式复制生成所需的标注样式
        ' Scans every text note type in doc. Types with the three wanted names are reconfigured
        ' through PlanDrawPublicClass.SetCharacter, and 仿宋_3.5mm is kept as the source for
        ' duplicates. The number 0.000984251968503937 is 0.3 mm expressed in feet.
        Dim InitTextType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList
        For Each textType As Element In InitTextType
            If textType.Name = "RomanS_cx" Then
                PlanDrawPublicClass.SetCharacter("3.5", 1, "RomanS_cx", "0.7", 0.000984251968503937, 1, textType)
                type2 = textType
            End If
            If textType.Name = "仿宋_3.5mm" Then
                type4 = textType
            End If
            If textType.Name = "仿宋_cx_3.5" Then
                PlanDrawPublicClass.SetCharacter("3.5", 1, "仿宋_cx", "0.7", 0.000984251968503937, 0, textType)
                type1 = textType
            End If
            If textType.Name = "仿宋_cx_4.5" Then
                PlanDrawPublicClass.SetCharacter("4.5", 1, "仿宋_cx", "0.7", 0.000984251968503937, 0, textType)
                type3 = textType
            End If

        Next
        ' Without 仿宋_3.5mm, the first text type found is used as the source. This needs at least
        ' one text type in the document.
        If type4 Is Nothing Then
            type4 = InitTextType(0)
        End If
        ' Any wanted type that was not found is made by duplicating the source and configuring it
        ' like an existing one. Duplicate and the edits change the document, so the caller must
        ' have a transaction open.
        If type2 Is Nothing AndAlso InitTextType.Count > 0 Then
            type2 = CType(type4, TextNoteType).Duplicate("RomanS_cx")
            PlanDrawPublicClass.SetCharacter("3.5", 1, "RomanS_cx", "0.7", 0.000984251968503937, 1, type2)
        End If
        If type1 Is Nothing AndAlso InitTextType.Count > 0 Then
            type1 = CType(type4, TextNoteType).Duplicate("仿宋_cx_3.5")
            PlanDrawPublicClass.SetCharacter("3.5", 1, "仿宋_cx", "0.7", 0.000984251968503937, 0, type1)
        End If
        If type3 Is Nothing AndAlso InitTextType.Count > 0 Then
            type3 = CType(type4, TextNoteType).Duplicate("仿宋_cx_4.5")
            PlanDrawPublicClass.SetCharacter("4.5", 1, "仿宋_cx", "0.7", 0.000984251968503937, 0, type3)
        End If
        ' The order is relied on by the drawers. Index 0 (仿宋_cx_3.5) is used for headers and the
        ' first two columns, index 1 (RomanS_cx) for the other data columns, and index 2
        ' (仿宋_cx_4.5) for table titles.
        typeList.Add(type1)
        typeList.Add(type2)
        typeList.Add(type3)
    End Sub

    ''' <summary>
    ''' Sets newView to the last view in viewplan whose Name equals getPicName. With no match,
    ''' newView keeps the value the caller passed in. Every element must be a View, or the For Each
    ''' cast throws.
    ''' </summary>
    Public Shared Sub GetView(getPicName As String, viewplan As List(Of Element), ByRef newView As View)
        For Each view As View In viewplan
            If view.Name = getPicName Then
                newView = view
            Else
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 绘制柱表
    ''' </summary>
    ''' <param name="getInfo"></param>
    ''' <param name="ppoint"></param>
    ''' <param name="textType"></param>
    ''' <param name="getRow"></param>
    ''' <param name="doc"></param>
    ''' <param name="newView"></param>
    ''' <remarks></remarks>
    Public Sub DrawTable(getInfo As List(Of ColDataClass), ppoint As XYZ, textType As List(Of TextNoteType), getRow As Integer, doc As Document, newView As View)
        ' Splits the rows into tables of getRow rows. For 25 rows with getRow 10, 25 Mod 10 = 5,
        ' so Ceiling(2.5) gives 3 tables of 10, 10 and 5 rows. Four rows give one table and getRow
        ' shrinks to 4. An empty list gives 0 Mod getRow = 0, so no table is drawn.
        Dim tableNum As Integer
        If getInfo.Count Mod getRow = 0 Then
            tableNum = getInfo.Count / getRow
        Else
            If getInfo.Count < getRow Then
                tableNum = 1
                getRow = getInfo.Count
            Else
                tableNum = Math.Ceiling(getInfo.Count / getRow)
            End If
        End If
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            ' Skip and Take pick table n's rows; the last table takes whatever remains.
            Dim getInfo1 As List(Of ColDataClass) = getInfo.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim GjLength As Integer = 0
            Dim BXHLength As Integer = 0
            Dim MaxColString As String = ""
            ' The longest Bxh, Gj and ColNum strings in this table decide how much those three
            ' columns widen.
            For Each ColData In getInfo1
                Dim bxhLength1 As Integer = ColData.Bxh.Length
                If bxhLength1 > BXHLength Then
                    BXHLength = bxhLength1
                End If
                Dim gjbgLength1 As Integer = ColData.Gj.Length
                If gjbgLength1 > GjLength Then
                    GjLength = gjbgLength1
                End If
                Dim colnumLength1 As Integer = ColData.ColNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.ColNum
                    ColNumLength = colnumLength1
                End If
            Next
            ' Estimated text width in mm is 360 per Han character and 240 per other character. For
            ' 框架柱KZ12 (3 Han and 4 other characters) that is 3*360 + 4*240 = 2040, so the number
            ' column widens by (2040 - 1200)/304.8 ≈ 2.76 ft.
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim gjbgLength As Double = GjLength * 265
            Dim bxhWidth As Double = BXHLength * 360
            ' A column only widens by the amount its estimate exceeds the base (3000, 2000 and
            ' 1200 mm), and that excess is converted from mm to feet, Revit's internal length
            ' unit. A Gj of 14 characters gives 3710 mm, so 710/304.8 ≈ 2.33 ft is added.
            If gjbgLength < 3000 Then
                gjbgLength = 0
            Else
                gjbgLength = (gjbgLength - 3000) / 304.8
            End If
            If bxhWidth < 2000 Then
                bxhWidth = 0
            Else
                bxhWidth = (bxhWidth - 2000) / 304.8
            End If
            If ZJLength < 1200 Then
                ZJLength = 0
            Else
                ZJLength = (ZJLength - 1200) / 304.8
            End If
            ' Base widths in feet equal to 3000, 2000 and 1500 mm.
            Dim height1 As Double = 9.84251968503937
            Dim height2 As Double = 6.561679790026247
            Dim height3 As Double = 4.921259842519685

            Dim strList As New List(Of String)
            strList.Add("柱号")
            strList.Add("标高")
            strList.Add("bxh")
            strList.Add("全部纵筋")
            strList.Add("角筋")
            strList.Add("b边一侧中部筋")
            strList.Add("h边一侧中部筋")
            strList.Add("箍筋类型")
            strList.Add("箍筋")
            strList.Add("节点核心区配筋")
            '设置长度列表
            Dim lengthList As New List(Of Double)
            ' Ten widths, one for each label in strList; index k of lengthList, strList and each
            ' row's values must refer to the same column. The first width is 1200 mm plus the
            ' number-column excess.
            lengthList.Add(3.9370078740157477 + ZJLength)
            lengthList.Add(height1)
            lengthList.Add(height2 + bxhWidth) '此处bxh 
            lengthList.Add(height3)
            lengthList.Add(height3)
            lengthList.Add(height1)
            lengthList.Add(height1)
            lengthList.Add(height3)
            lengthList.Add(height1 + gjbgLength) '箍筋
            lengthList.Add(height1)
            '设置标注样式
            Dim opts As New TextNoteOptions
            ' Header text and the first two columns use textType(0), and the other columns use
            ' textType(1). Both sets of notes are centred and turned by Math.PI, a half turn.
            opts.HorizontalAlignment = HorizontalTextAlignment.Center
            opts.TypeId = textType(0).Id
            opts.Rotation = Math.PI
            Dim opts2 As New TextNoteOptions
            opts2.HorizontalAlignment = HorizontalTextAlignment.Center
            opts2.TypeId = textType(1).Id
            opts2.Rotation = Math.PI
            Dim height As Double
            Dim length As Double
            Dim OFFset As Double
            Dim Offset1 As Double
            Dim row As Integer
            Dim Height12 As Double
            ' Row height is 1000 mm, row text sits 100 mm above each row's lower edge, and header
            ' text is lifted 150 mm. row counts the header plus one line per data row.
            height = 3.2808398950131235
            length = lengthList.Sum
            OFFset = 0.32808398950131235
            Offset1 = height
            row = getInfo1.Count + 1
            Height12 = 0.49212598425196846
            ' The first table starts at ppoint. Each later table starts where the previous one
            ' ended. A 1000 mm gap is added before every table, so all tables share ppoint.Y and
            ' run along +X.
            If n = 1 Then
                ppoint1 = ppoint
            End If

            Dim newXyz As XYZ = New XYZ(ppoint1.X + Offset1, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)
            ' Draws the top line, outer edges spanning the header plus row-1 data rows, the column
            ' dividers, the labels and the header's lower line. It returns the lower left corner
            ' of the header.
            Dim xyzhead As XYZ = DrawTableHead(xyz, length, height, -Height12, row - 1, height, 0, strList, lengthList, opts, newView, True, True)
            Dim i As Integer = 1
            ' xyzRow tracks each data row's lower edge. DrawRowText places the text relative to it
            ' and draws that edge as the row line.
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - height, 0)
            Dim textTypeOpts As New List(Of TextNoteOptions)
            textTypeOpts.Add(opts)
            textTypeOpts.Add(opts)
            ' Adds one option per remaining column so textTypeOpts has exactly as many entries as
            ' lengthList.
            For ii = 2 To lengthList.Count - 1
                textTypeOpts.Add(opts2)
            Next
            For Each ColData In getInfo1
                Dim titleList As New List(Of String) ' 设置每行的名称及数据，根据表格的不同行的数据源需要不同
                titleList.Add(ColData.ColNum)
                titleList.Add(ColData.Level)
                titleList.Add(ColData.Bxh)
                titleList.Add(ColData.Allzj)
                titleList.Add(ColData.Jj)
                titleList.Add(ColData.BCenter)
                titleList.Add(ColData.HCenter)
                titleList.Add(ColData.GjStyle)
                titleList.Add(ColData.Gj)
                titleList.Add(ColData.Mainj)
                Dim numList As Integer = titleList.Count - 1
                ' Empty values print as / so that no cell is left blank.
                For n1 As Integer = 0 To numList
                    If titleList(n1) = "" Then
                        titleList(n1) = "/"
                    End If
                Next

                DrawRowText(xyzRow, -OFFset, 0, titleList, lengthList, textTypeOpts, newView, True)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - height, 0)
                i += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' 预览时显示的柱表
    ''' </summary>
    ''' <param name="getInfo"></param>
    ''' <param name="ppoint"></param>
    ''' <param name="getRow"></param>
    ''' <param name="doc"></param>
    ''' <param name="newView"></param>
    ''' <remarks></remarks>
    Public Sub DrawTablePreview(getInfo As List(Of ColDataClass), ppoint As XYZ, getRow As Integer, doc As Document, newView As View,
                         sleV As Integer)

        ' Same table split as DrawTable. Only lines are produced, in the family document passed as
        ' doc.
        Dim tableNum As Integer
        If getInfo.Count Mod getRow = 0 Then
            tableNum = getInfo.Count / getRow
        Else
            If getInfo.Count < getRow Then
                tableNum = 1
                getRow = getInfo.Count
            Else
                tableNum = Math.Ceiling(getInfo.Count / getRow)
            End If
        End If

        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim getInfo1 As List(Of ColDataClass) = getInfo.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim GjLength As Integer = 0
            Dim BXHLength As Integer = 0
            Dim MaxColString As String = ""
            For Each ColData In getInfo1
                Dim bxhLength1 As Integer = ColData.Bxh.Length
                If bxhLength1 > BXHLength Then
                    BXHLength = bxhLength1
                End If
                Dim gjbgLength1 As Integer = ColData.Gj.Length
                If gjbgLength1 > GjLength Then
                    GjLength = gjbgLength1
                End If
                Dim colnumLength1 As Integer = ColData.ColNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.ColNum
                    ColNumLength = colnumLength1
                End If
            Next
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim bxhWidth As Double = BXHLength * 360
            Dim gjbgLength As Double = GjLength * 265
            ' JudgeNeedExpand1 returns the excess in mm, not feet. Each width below therefore
            ' divides by 304.8 itself, and then by the view scale.
            bxhWidth = JudgeNeedExpand1(bxhWidth, 2000)
            gjbgLength = JudgeNeedExpand1(gjbgLength, 3000)
            ZJLength = JudgeNeedExpand1(ZJLength, 1200)

            ' Dividing by sleV draws at sheet size. At scale 100, the 3000 mm width 9.8425 ft
            ' becomes about 0.098 ft.
            Dim height1 As Double = 9.84251968503937 / sleV
            Dim height2 As Double = 6.561679790026247 / sleV
            Dim height3 As Double = 4.921259842519685 / sleV
            '设置长度列表
            Dim lengthList As New List(Of Double)
            ' Writing the base as 1200 mm plus excess gives the same width as DrawTable before
            ' scaling.
            lengthList.Add((1200 + ZJLength) / 304.8 / sleV)
            lengthList.Add(height1)
            lengthList.Add(height2 + bxhWidth / 304.8 / sleV) '此处bxh 
            lengthList.Add(height3)
            lengthList.Add(height3)
            lengthList.Add(height1)
            lengthList.Add(height1)
            lengthList.Add(height3)
            lengthList.Add(height1 + gjbgLength / 304.8 / sleV) '箍筋
            lengthList.Add(height1)

            Dim height As Double = 3.2808398950131235 / sleV
            Dim length As Double = lengthList.Sum
            Dim Offset1 As Double = 3.2808398950131235 / sleV
            Dim row As Integer = getInfo1.Count + 1

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Offset1, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)
            ' Lines are drawn through doc.FamilyCreate into the family view, and no text is
            ' placed. The two True flags give the header a lower line and outer edges through all
            ' rows.
            Dim xyzhead As XYZ = DrawTableHeadPreview(doc, xyz, length, height, row - 1, height, lengthList, newView, True, True)
            Dim i As Integer = 1
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - height, 0)
            ' One horizontal line per data row at its lower edge, matching the row lines of the
            ' full table.
            For Each ColData In getInfo1
                DrawHorizontalLinePreview(doc, xyzRow, length, 0, newView)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - height, 0)
                i += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' 绘制剪力墙表格
    ''' </summary>
    ''' <param name="getInfo1"></param>
    ''' <param name="ppoint"></param>
    ''' <param name="textType"></param>
    ''' <param name="getRow"></param>
    ''' <param name="doc"></param>
    ''' <param name="newView"></param>
    ''' <remarks></remarks>
    Public Sub DrawWallTable(getInfo1 As List(Of WallNameClass), ppoint As XYZ, textType As List(Of TextNoteType), getRow As Integer, doc As Document, newView As View)
        ' Same table split as DrawTable, here over wall rows.
        Dim tableNum As Integer = 1
        If getInfo1.Count Mod getRow = 0 Then
            tableNum = getInfo1.Count / getRow
        Else
            If getInfo1.Count < getRow Then
                tableNum = 1
                getRow = getInfo1.Count
            Else
                tableNum = Math.Ceiling(getInfo1.Count / getRow)
            End If
        End If
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim FreeAnnotationDatas1 As List(Of WallNameClass) = getInfo1.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim LJLengths As Integer = 0
            Dim MaxColString As String = ""
            Dim HBJLengths As Integer = 0
            Dim VBJLengths As Integer = 0
            ' The longest WallNum, WallLj, Hfbj and Vfbj strings in this table drive the column
            ' widening.
            For Each ColData In FreeAnnotationDatas1
                Dim colnumLength1 As Integer = ColData.WallNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.WallNum
                    ColNumLength = colnumLength1
                End If
                Dim LjLengths1 As Integer = ColData.WallLj.Length
                If LjLengths1 > LJLengths Then
                    LJLengths = LjLengths1
                End If

                Dim HBJLengths1 As Integer = ColData.Hfbj.Length
                If HBJLengths1 > HBJLengths Then
                    HBJLengths = HBJLengths1
                End If
                Dim VBJLengths1 As Integer = ColData.Vfbj.Length
                If VBJLengths1 > VBJLengths Then
                    VBJLengths = VBJLengths1
                End If
            Next
            ' The number column uses the same Han and other-character estimate as the column
            ' table, but its base here is 1800 mm. The three bar columns cost 265 mm per character
            ' over a 2000 mm base.
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim LJsLength As Double = LJLengths * 265
            Dim HBJLength As Double = HBJLengths * 265
            Dim VBJLength As Double = VBJLengths * 265
            Dim lengthBxh = 0.6561679790026247
            ' JudgeNeedExpand changes each value in place and already converts the excess to feet.
            JudgeNeedExpand(LJsLength, 2000)
            JudgeNeedExpand(HBJLength, 2000)
            JudgeNeedExpand(VBJLength, 2000)
            If ZJLength < 1800 Then
                ZJLength = 0
            Else
                ZJLength = (ZJLength - 1800) / 304.8
            End If

            Dim strList As New List(Of String)
            strList.Add("编号")
            strList.Add("标高")
            strList.Add("墙厚")
            strList.Add("水平分布筋")
            strList.Add("垂直分布筋")
            strList.Add("拉筋")
            '设置长度列表
            Dim colWidth As Double = 6.561679790026247
            Dim lengthList As New List(Of Double)
            lengthList.Add(colWidth + ZJLength)
            lengthList.Add(colWidth * 2)
            lengthList.Add(3.9370078740157477)
            lengthList.Add(colWidth + HBJLength)
            lengthList.Add(colWidth + VBJLength)
            lengthList.Add(colWidth + LJsLength)

            ' The title band is 800 mm, header and data rows are 700 mm each, and text is lifted
            ' 60 mm. The gap between tables is 1000 mm.
            Dim height As Double = 2.6246719160104988
            Dim Height1 As Double = 2.2965879265091864
            Dim Height11 As Double = 0.19685039370078738
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235
            Dim row As Integer = FreeAnnotationDatas1.Count + 1

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)

            '标注表头
            Dim opts As New TextNoteOptions
            opts.HorizontalAlignment = HorizontalTextAlignment.Center
            opts.TypeId = textType(0).Id
            opts.Rotation = Math.PI
            '标注行
            Dim opts1 As New TextNoteOptions
            opts1.HorizontalAlignment = HorizontalTextAlignment.Center
            opts1.TypeId = textType(1).Id
            opts1.Rotation = Math.PI
            '标注标题
            Dim opts3 As New TextNoteOptions
            opts3.HorizontalAlignment = HorizontalTextAlignment.Center
            opts3.TypeId = textType(2).Id
            opts3.Rotation = Math.PI

            Dim getStr As String = "剪    力    墙    墙    身    表"
            ' The title draws the top line and both outer edges down through header and rows, so
            ' the header call passes False for its own side lines. The header starts at the
            ' title's lower left corner, which the title call returns.
            Dim xyzTitle As XYZ = DrawTableTitle(xyz, length, height, Height1, row - 1, Height1, getStr, opts3, newView, False)
            Dim xyzhead As XYZ = DrawTableHead(xyzTitle, length, Height1, -Height11, row - 1, Height1, 0, strList, lengthList, opts, newView, True, False)
            Dim i As Integer = 1
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            Dim textTypeOpts As New List(Of TextNoteOptions)
            textTypeOpts.Add(opts)
            textTypeOpts.Add(opts)
            For ii = 2 To lengthList.Count - 1
                textTypeOpts.Add(opts1)
            Next
            For Each ColData In FreeAnnotationDatas1
                Dim titleList As New List(Of String) ' 设置每行的名称及数据，根据表格的不同行的数据源需要不同
                titleList.Add(ColData.WallNum)
                titleList.Add(ColData.WallLevel)
                titleList.Add(ColData.WallH)
                titleList.Add(ColData.Hfbj)
                titleList.Add(ColData.Vfbj)
                titleList.Add(ColData.WallLj)
                Dim numList As Integer = titleList.Count - 1
                For n1 As Integer = 0 To numList
                    If titleList(n1) = "" Then
                        titleList(n1) = "/"
                    End If
                Next
                ' Row text sits 60 mm above each row's lower edge, and the edge itself is drawn as
                ' the row line.
                DrawRowText(xyzRow, -Height11, 0, titleList, lengthList, textTypeOpts, newView, True)

                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
                i += 1
            Next
        Next


    End Sub
    ''' <summary>
    ''' 绘制剪力墙预览
    ''' </summary>
    ''' <param name="getInfo1"></param>
    ''' <param name="ppoint"></param>
    ''' <param name="getRow"></param>
    ''' <param name="doc"></param>
    ''' <param name="newView"></param>
    ''' <remarks></remarks>
    Public Sub DrawWallTablePreview(getInfo1 As List(Of WallNameClass), ppoint As XYZ, getRow As Integer, doc As Document, newView As View,
                         sleV As Integer)
        ' Line-only wall preview for the family. All sizes are divided by sleV.
        Dim tableNum As Integer = 1
        If getInfo1.Count Mod getRow = 0 Then
            tableNum = getInfo1.Count / getRow
        Else
            If getInfo1.Count < getRow Then
                tableNum = 1
                getRow = getInfo1.Count
            Else
                tableNum = Math.Ceiling(getInfo1.Count / getRow)
            End If
        End If
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim FreeAnnotationDatas1 As List(Of WallNameClass) = getInfo1.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim LJLengths As Integer = 0
            Dim MaxColString As String = ""
            Dim HBJLengths As Integer = 0
            Dim VBJLengths As Integer = 0
            For Each ColData In FreeAnnotationDatas1
                Dim colnumLength1 As Integer = ColData.WallNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.WallNum
                    ColNumLength = colnumLength1
                End If
                Dim LjLengths1 As Integer = ColData.WallLj.Length
                If LjLengths1 > LJLengths Then
                    LJLengths = LjLengths1
                End If

                Dim HBJLengths1 As Integer = ColData.Hfbj.Length
                If HBJLengths1 > HBJLengths Then
                    HBJLengths = HBJLengths1
                End If
                Dim VBJLengths1 As Integer = ColData.Vfbj.Length
                If VBJLengths1 > VBJLengths Then
                    VBJLengths = VBJLengths1
                End If
            Next
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim LJsLength As Double = LJLengths * 265
            Dim HBJLength As Double = HBJLengths * 265
            Dim VBJLength As Double = VBJLengths * 265
            ' Same thresholds as DrawWallTable, but the excess stays in mm until each width below
            ' converts and scales it.
            LJsLength = JudgeNeedExpand1(LJsLength, 2000)
            HBJLength = JudgeNeedExpand1(HBJLength, 2000)
            VBJLength = JudgeNeedExpand1(VBJLength, 2000)

            ZJLength = JudgeNeedExpand1(ZJLength, 1800)
            '设置长度列表
            Dim colWidth As Double = 6.561679790026247 / sleV
            Dim lengthList As New List(Of Double)
            lengthList.Add(colWidth + ZJLength / 304.8 / sleV)
            lengthList.Add(colWidth * 2)
            lengthList.Add(3.9370078740157477 / sleV)
            lengthList.Add(colWidth + HBJLength / 304.8 / sleV)
            lengthList.Add(colWidth + VBJLength / 304.8 / sleV)
            lengthList.Add(colWidth + LJsLength / 304.8 / sleV)

            Dim height As Double = 2.6246719160104988 / sleV
            Dim Height1 As Double = 2.2965879265091864 / sleV
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235 / sleV
            Dim row As Integer = FreeAnnotationDatas1.Count + 1

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)

            ' Title and header lines only; the header again skips its own side lines because the
            ' title has drawn them.
            Dim xyzTitle As XYZ = DrawTableTitlePreview(doc, xyz, length, height, Height1, row - 1, Height1, newView, False)
            Dim xyzhead As XYZ = DrawTableHeadPreview(doc, xyzTitle, length, Height1, row - 1, Height1, lengthList, newView, True, False)
            Dim i As Integer = 1
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            For Each ColData In FreeAnnotationDatas1
                DrawHorizontalLinePreview(doc, xyzRow, length, 0, newView)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
                i += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the coupling-beam table: a title, an eight-column header and one text row per beam. It
    ''' is split into tables of getRow rows like the other drawers.
    ''' </summary>
    Public Sub DrawBeamTable(getInfo As List(Of BeamNameClass),
                            ppoint As XYZ, textType As List(Of TextNoteType), getRow As Integer,
                             doc As Document, newView As View)

        Dim tableNum As Integer = 1
        If getInfo.Count Mod getRow = 0 Then
            tableNum = getInfo.Count / getRow
        Else
            If getInfo.Count < getRow Then
                tableNum = 1
                getRow = getInfo.Count
            Else
                tableNum = Math.Ceiling(getInfo.Count / getRow)
            End If
        End If
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim FreeAnnotationDatas1 As List(Of BeamNameClass) = getInfo.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim MaxColString As String = ""
            Dim LJLengths As Integer = 0
            Dim HBJLengths As Integer = 0
            For Each ColData In FreeAnnotationDatas1
                Dim colnumLength1 As Integer = ColData.BeamNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.BeamNum
                    ColNumLength = colnumLength1
                End If
                ' Widening is driven by the longest BeamNum, BeamGj and BeamYj values.
                Dim LjLengths1 As Integer = ColData.BeamGj.Length
                If LjLengths1 > LJLengths Then
                    LJLengths = LjLengths1
                End If

                Dim HBJLengths1 As Integer = ColData.BeamYj.Length
                If HBJLengths1 > HBJLengths Then
                    HBJLengths = HBJLengths1
                End If
            Next
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim LJsLength As Double = LJLengths * 265
            Dim HBJLength As Double = HBJLengths * 265
            Dim lengthBxh = 0.6561679790026247

            ' The BeamGj and BeamYj columns start at 3000 mm and the number column at 1500 mm.
            ' Only text that is longer widens them, by its excess in feet.
            JudgeNeedExpand(LJsLength, 3000)
            JudgeNeedExpand(HBJLength, 3000)
            If ZJLength < 1500 Then
                ZJLength = 0
            Else
                ZJLength = (ZJLength - 1500) / 304.8
            End If
            Dim length1 As Double = ZJLength + LJsLength + HBJLength

            Dim strList As New List(Of String)
            strList.Add("编号")
            strList.Add("所在层号")
            strList.Add("相对标高差")
            strList.Add("梁截面bxh")
            strList.Add("上部纵筋")
            strList.Add("下部纵筋")
            strList.Add("箍筋")
            strList.Add("腰筋")
            '设置长度列表
            Dim colWidth As Double = 8.202099737532809
            ' Widths are 1500 mm plus excess, 1500, 2000, 2000, 2500 and 2500 mm, then 3000 mm
            ' plus excess twice. Their order follows strList and the row values below.
            Dim lengthList As New List(Of Double)
            lengthList.Add(4.921259842519685 + ZJLength)
            lengthList.Add(4.921259842519685)
            lengthList.Add(6.561679790026247)
            lengthList.Add(6.561679790026247)
            lengthList.Add(colWidth)
            lengthList.Add(colWidth)
            lengthList.Add(9.84251968503937 + LJsLength)
            lengthList.Add(9.84251968503937 + HBJLength)

            Dim height As Double = 2.6246719160104988
            Dim Height1 As Double = 2.2965879265091864
            Dim Height11 As Double = 0.19685039370078738
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235
            Dim row As Integer = FreeAnnotationDatas1.Count + 1

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)

            '标注表格
            Dim opts As New TextNoteOptions
            opts.HorizontalAlignment = HorizontalTextAlignment.Center
            opts.TypeId = textType(0).Id
            opts.Rotation = Math.PI
            '标注行
            Dim opts2 As New TextNoteOptions
            opts2.HorizontalAlignment = HorizontalTextAlignment.Center
            opts2.TypeId = textType(1).Id
            opts2.Rotation = Math.PI
            '标注标题
            Dim opts1 As New TextNoteOptions
            opts1.HorizontalAlignment = HorizontalTextAlignment.Center
            opts1.TypeId = textType(2).Id
            opts1.Rotation = Math.PI
            Dim getStr As String = "剪    力    墙    墙    梁    表"
            ' The title text is drawn with textType(2). Title, header and rows use the same 800,
            ' 700 and 60 mm sizes as the wall table.
            Dim xyzTitle As XYZ = DrawTableTitle(xyz, length, height, Height1, row - 1, Height1, getStr, opts1, newView, False)
            Dim xyzhead As XYZ = DrawTableHead(xyzTitle, length, Height1, -Height11, row - 1, Height1, 0, strList, lengthList, opts, newView, True, False)
            Dim i As Integer = 1
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            Dim textTypeOpts As New List(Of TextNoteOptions)
            textTypeOpts.Add(opts)
            textTypeOpts.Add(opts)
            For ii = 2 To lengthList.Count - 1
                textTypeOpts.Add(opts2)
            Next
            For Each ColData In FreeAnnotationDatas1
                Dim titleList As New List(Of String) ' 设置每行的名称及数据，根据表格的不同行的数据源需要不同
                titleList.Add(ColData.BeamNum)
                titleList.Add(ColData.BeamLevel)
                titleList.Add(ColData.BeamBgc)
                titleList.Add(ColData.BeamLjm)
                titleList.Add(ColData.Top)
                titleList.Add(ColData.Down)
                titleList.Add(ColData.BeamGj)
                titleList.Add(ColData.BeamYj)
                Dim numList As Integer = titleList.Count - 1
                For n1 As Integer = 0 To numList
                    If titleList(n1) = "" Then
                        titleList(n1) = "/"
                    End If
                Next
                ' Empty cells show /, and the text is lifted 60 mm above each row's lower line.
                DrawRowText(xyzRow, -Height11, 0, titleList, lengthList, textTypeOpts, newView, True)

                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
                i += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Line-only version of DrawBeamTable for the preview family. Widths are built in mm as (base +
    ''' excess)/304.8/sleV.
    ''' </summary>
    Public Sub DrawBeamTablePreview(getInfo As List(Of BeamNameClass), ppoint As XYZ, getRow As Integer, doc As Document, newView As View,
                         sleV As Integer)

        Dim tableNum As Integer = 1
        If getInfo.Count Mod getRow = 0 Then
            tableNum = getInfo.Count / getRow
        Else
            If getInfo.Count < getRow Then
                tableNum = 1
                getRow = getInfo.Count
            Else
                tableNum = Math.Ceiling(getInfo.Count / getRow)
            End If
        End If
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim FreeAnnotationDatas1 As List(Of BeamNameClass) = getInfo.Skip((n - 1) * getRow).Take(getRow).ToList
            Dim ColNumLength As Integer = 0
            Dim MaxColString As String = ""
            Dim LJLengths As Integer = 0
            Dim HBJLengths As Integer = 0
            For Each ColData In FreeAnnotationDatas1
                Dim colnumLength1 As Integer = ColData.BeamNum.Length
                If colnumLength1 > ColNumLength Then
                    MaxColString = ColData.BeamNum
                    ColNumLength = colnumLength1
                End If
                Dim LjLengths1 As Integer = ColData.BeamGj.Length
                If LjLengths1 > LJLengths Then
                    LJLengths = LjLengths1
                End If

                Dim HBJLengths1 As Integer = ColData.BeamYj.Length
                If HBJLengths1 > HBJLengths Then
                    HBJLengths = HBJLengths1
                End If
            Next
            Dim hanNum As Integer = GetHanNumFromString(MaxColString)
            Dim ZJLength As Double = hanNum * 360 + (ColNumLength - hanNum) * 240
            Dim LJsLength As Double = LJLengths * 265
            Dim HBJLength As Double = HBJLengths * 265
            LJsLength = JudgeNeedExpand1(LJsLength, 3000)
            HBJLength = JudgeNeedExpand1(HBJLength, 3000)
            ZJLength = JudgeNeedExpand1(ZJLength, 1500)
            Dim length1 As Double = ZJLength + LJsLength + HBJLength

            '设置长度列表
            Dim colWidth As Double = 8.202099737532809 / sleV
            Dim lengthList As New List(Of Double)
            ' Adding the 1500 mm base back to the mm excess gives the same width as DrawBeamTable
            ' before scaling.
            lengthList.Add((1500 + ZJLength) / 304.8 / sleV)
            lengthList.Add(4.921259842519685 / sleV)
            lengthList.Add(6.561679790026247 / sleV)
            lengthList.Add(6.561679790026247 / sleV)
            lengthList.Add(colWidth)
            lengthList.Add(colWidth)
            lengthList.Add((3000 + LJsLength) / 304.8 / sleV)
            lengthList.Add((3000 + HBJLength) / 304.8 / sleV)

            Dim height As Double = 2.6246719160104988 / sleV
            Dim Height1 As Double = 2.2965879265091864 / sleV
            Dim Height11 As Double = 0.19685039370078738 / sleV
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235 / sleV
            Dim row As Integer = FreeAnnotationDatas1.Count + 1

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)

            Dim xyzTitle As XYZ = DrawTableTitlePreview(doc, xyz, length, height, Height1, row - 1, Height1, newView, False)
            Dim xyzhead As XYZ = DrawTableHeadPreview(doc, xyzTitle, length, Height1, row - 1, Height1, lengthList, newView, True, False)
            Dim i As Integer = 1
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            For Each ColData In FreeAnnotationDatas1
                DrawHorizontalLinePreview(doc, xyzRow, length, 0, newView)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
                i += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the door/window table from a DataTable. It has fixed columns for category, number,
    ''' name and opening size, followed by a quantity block with one sub-column per remaining data
    ''' column, labelled from TempList.
    ''' </summary>
    Public Sub DrawMCDTable(getInfo As DataTable, ppoint As XYZ, textType As List(Of TextNoteType),
                            getRow As Integer, doc As Document, newView As View)
        If getInfo.Rows.Count < 1 Then
            Exit Sub
        End If
        ' The quantity block gets columnsCount - 4 sub-columns; a table with 8 columns gives
        ' columnsCount 7 and 3 sub-columns.
        Dim columnsCount As Integer = getInfo.Columns.Count - 1
        ' GetTableNum can lower getRow to the row count, so GetRows then asks only for rows that
        ' exist.
        Dim tableNum As Integer = GetTableNum(getInfo.Rows.Count, getRow)
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            ' Requests rows (n-1)*getRow through n*getRow-1; table 3 with getRow 10 asks for rows
            ' 20 to 29.
            Dim getInfo1 As DataTable = GetRows(getInfo, (n - 1) * getRow, n * getRow - 1)
            If getInfo1 Is Nothing Then
                Continue For
            End If
            Dim codeLength As Integer = 0
            Dim codeString As String = ""
            Dim nameLength As Integer = 0
            Dim dkcc1Length As Integer = 0
            Dim beizhuLength As Integer = 0
            For Each ColData As DataRow In getInfo1.Rows
                ' Widths use the byte count of each value under Text.Encoding.Default, so
                ' characters that take several bytes in that encoding widen more than ASCII. Items
                ' 2, 3 and 4 of each row are measured.
                Dim texLength0 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(2).ToString)
                If texLength0 > codeLength Then
                    codeString = ColData.Item(2).ToString
                    codeLength = texLength0
                End If
                Dim texLength1 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(3).ToString)
                If texLength1 > nameLength Then
                    nameLength = texLength1
                End If
                Dim texLength2 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(4).ToString)
                If texLength2 > dkcc1Length Then
                    dkcc1Length = texLength2
                End If
            Next
            ' The widest TempList label sets the width of every quantity sub-column.
            For Each Data In TempList
                Dim texLength4 As Integer = Text.Encoding.Default.GetByteCount(Data)
                If texLength4 > beizhuLength Then
                    beizhuLength = texLength4
                End If
            Next

            ' The excess over 2500, 2500, 3000 and 1030 mm stays in mm here. Values cost 265 mm
            ' per byte and sub-column labels 200 mm per byte.
            Dim lengthSe As Double = codeLength * 265
            Dim height01 As Double = JudgeNeedExpand1(lengthSe, 2500)

            lengthSe = nameLength * 265
            Dim height2 As Double = JudgeNeedExpand1(lengthSe, 2500)

            lengthSe = dkcc1Length * 265
            Dim height3 As Double = JudgeNeedExpand1(lengthSe, 3000)
            lengthSe = beizhuLength * 200
            Dim height4 As Double = JudgeNeedExpand1(lengthSe, 1030)

            Dim strList As New List(Of String)
            strList.Add("类别")
            strList.Add("编号")
            strList.Add("名称")
            strList.Add("洞口尺寸(宽x高)")
            strList.Add("门窗数量")
            '设置长度列表
            Dim lengthList As New List(Of Double)
            ' The first column is fixed at 1030 mm. The last entry is the whole quantity block:
            ' (columnsCount - 4) sub-columns of 1030 mm plus the label excess each.
            lengthList.Add(3.379265091863517)
            lengthList.Add((2500 + height01) / 304.8)
            lengthList.Add((2500 + height2) / 304.8)
            lengthList.Add((3000 + height3) / 304.8)
            lengthList.Add(((columnsCount - 4) * (1030 + height4)) / 304.8)

            Dim height As Double = 2.6246719160104988
            Dim Height1 As Double = 2.2965879265091864
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235

            '标注表头
            Dim opts As New TextNoteOptions
            opts.HorizontalAlignment = HorizontalTextAlignment.Center
            opts.TypeId = textType(0).Id
            opts.Rotation = Math.PI
            '标注行
            Dim opts2 As New TextNoteOptions
            opts2.HorizontalAlignment = HorizontalTextAlignment.Center
            opts2.TypeId = textType(1).Id
            opts2.Rotation = Math.PI

            '标注标题
            Dim opts3 As New TextNoteOptions
            opts3.HorizontalAlignment = HorizontalTextAlignment.Center
            opts3.TypeId = textType(2).Id
            opts3.Rotation = Math.PI

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)
            Dim getStr As String = "门    窗    表"
            ' Title band 800 mm, header 1450 mm, rows 700 mm. The title's outer edges run through
            ' the header and all getInfo1.Rows.Count rows.
            Dim xyzTitle As XYZ = DrawTableTitle(xyz, length, height, 4.757217847769029, getInfo1.Rows.Count, Height1, getStr, opts3, newView, False)
            ' Per-column text lifts: the four fixed labels sit 375 mm above the header's lower
            ' edge, and the quantity label sits 700 mm above it, leaving the lower 700 mm band for
            ' the sub-header.
            Dim xyzhead As XYZ = DrawTableHead(xyzTitle, length, 4.757217847769029, New List(Of Double) From {-1.2303149606299213, -1.2303149606299213,
                                               -1.2303149606299213, -1.2303149606299213, -2.2965879265091864}, getInfo1.Rows.Count, Height1, 0, strList, lengthList, opts, newView, True, False)

            Dim lengthList2 = New List(Of Double)
            For entry = 1 To columnsCount - 4 Step 1

                lengthList2.Add((1030 + height4) / 304.8)
            Next
            ' xyz2 is the left edge of the quantity block, 700 mm above the header's lower edge.
            ' The sub-header call draws a line across the block, its dividers and the TempList
            ' labels. TempList must have no more entries than lengthList2, because each label
            ' looks up its width by index.
            Dim xyz2 = New XYZ(xyzhead.X + length - (columnsCount - 4) * (1030 + height4) / 304.8, xyzhead.Y + 2.2965879265091864, 0)
            DrawTableHead(xyz2, (columnsCount - 4) * (1030 + height4) / 304.8, 2.2965879265091864, 0, getInfo1.Rows.Count, Height1, 0, TempList, lengthList2, opts, newView, True, False)

            ' Replaces the single block width with the sub-column widths, so lengthList holds one
            ' width per cell in a data row.
            lengthList.RemoveAt(lengthList.Count - 1)
            lengthList.AddRange(lengthList2)
            Dim textTypeOpts As New List(Of TextNoteOptions)
            For ii = 0 To lengthList.Count - 1
                textTypeOpts.Add(opts)
            Next
            Dim height32 = 2.4606299212598426
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            For Each ColData As DataRow In getInfo1.Rows
                Dim titleList As New List(Of String)

                ' Cells are columns 1 to the last in order except column 5, which is moved to the
                ' end; column 0 is not shown. That gives Columns.Count - 1 values, the same as the
                ' number of widths.
                For ss = 1 To ColData.ItemArray.Count - 1
                    If ss = 5 Then Continue For
                    titleList.Add(ColData.Item(ss).ToString)
                Next
                titleList.Add(ColData.Item(5).ToString)
                ' Offset and lift are both 0, so text is centred in each cell and anchored on the
                ' row's lower line.
                DrawRowText(xyzRow, 0, 0, titleList, lengthList, textTypeOpts, newView, True)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Line-only door/window preview. It has no empty-table check, and Execute only calls it for
    ''' tables that have rows.
    ''' </summary>
    Public Sub DrawMCDTablePreview(getInfo As DataTable, ppoint As XYZ, getRow As Integer, doc As Document, newView As View,
                         sleV As Integer)
        Dim columnsCount As Integer = getInfo.Columns.Count - 1
        Dim tableNum As Integer = GetTableNum(getInfo.Rows.Count, getRow)
        Dim ppoint1 As New XYZ
        For n As Integer = 1 To tableNum
            Dim getInfo1 As DataTable = GetRows(getInfo, (n - 1) * getRow, n * getRow - 1)
            Dim codeLength As Integer = 0
            Dim codeString As String = ""
            Dim nameLength As Integer = 0
            Dim dkcc1Length As Integer = 0
            Dim beizhuLength As Integer = 0
            For Each ColData As DataRow In getInfo1.Rows
                Dim texLength0 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(2).ToString)
                If texLength0 > codeLength Then
                    codeString = ColData.Item(2).ToString
                    codeLength = texLength0
                End If
                Dim texLength1 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(3).ToString)
                If texLength1 > nameLength Then
                    nameLength = texLength1
                End If
                Dim texLength2 As Integer = Text.Encoding.Default.GetByteCount(ColData.Item(4).ToString)
                If texLength2 > dkcc1Length Then
                    dkcc1Length = texLength2
                End If
            Next

            For Each Data In TempList
                Dim texLength4 As Integer = Text.Encoding.Default.GetByteCount(Data)
                If texLength4 > beizhuLength Then
                    beizhuLength = texLength4
                End If
            Next

            Dim lengthSe As Double = codeLength * 265
            Dim height01 As Double = JudgeNeedExpand1(lengthSe, 2500)

            lengthSe = nameLength * 265
            Dim height2 As Double = JudgeNeedExpand1(lengthSe, 2500)

            lengthSe = dkcc1Length * 265
            Dim height3 As Double = JudgeNeedExpand1(lengthSe, 3000)

            lengthSe = beizhuLength * 200
            Dim height4 As Double = JudgeNeedExpand1(lengthSe, 1030)


            '设置长度列表
            Dim lengthList As New List(Of Double)
            lengthList.Add(3.379265091863517 / sleV)
            lengthList.Add((2500 + height01) / 304.8 / sleV)
            lengthList.Add((2500 + height2) / 304.8 / sleV)
            lengthList.Add((3000 + height3) / 304.8 / sleV)
            lengthList.Add(((columnsCount - 4) * (1030 + height4)) / 304.8 / sleV)

            Dim height As Double = 2.6246719160104988 / sleV
            Dim Height1 As Double = 2.2965879265091864 / sleV
            Dim length As Double = lengthList.Sum
            Dim Height12 As Double = 3.2808398950131235 / sleV

            If n = 1 Then
                ppoint1 = ppoint
            End If
            Dim newXyz As XYZ = New XYZ(ppoint1.X + Height12, ppoint.Y, 0)  '此处为每个表格的右上角角点
            ppoint1 = New XYZ(newXyz.X + length, ppoint.Y, 0) '生成每个表格的右上角角点
            Dim xyz As New XYZ(newXyz.X, newXyz.Y, 0)
            ' The title and header lines use the same 800, 1450 and 700 mm sizes as DrawMCDTable,
            ' divided by the view scale.
            Dim xyzTitle As XYZ = DrawTableTitlePreview(doc, xyz, length, height, 4.757217847769029 / sleV, getInfo1.Rows.Count, Height1, newView, False)
            Dim xyzhead As XYZ = DrawTableHeadPreview(doc, xyzTitle, length, 4.757217847769029 / sleV, getInfo1.Rows.Count, Height1, lengthList, newView, True, False)

            Dim lengthList2 = New List(Of Double)
            For entry = 1 To columnsCount - 4 Step 1

                lengthList2.Add((1030 + height4) / 304.8 / sleV)
            Next
            Dim xyz2 = New XYZ(xyzhead.X + length - (columnsCount - 4) * (1030 + height4) / 304.8 / sleV, xyzhead.Y + 2.2965879265091864 / sleV, 0)
            ' Draws the sub-header lines for the quantity block in the lower 700 mm band of the
            ' header.
            DrawTableHeadPreview(doc, xyz2, (columnsCount - 4) * (1030 + height4) / 304.8 / sleV, 2.2965879265091864 / sleV, getInfo1.Rows.Count, Height1, lengthList2, newView, True, False)

            ' Drops the block width and appends the sub-column widths, as DrawMCDTable does. The
            ' total, and so the row-line length, stays the same.
            lengthList.Remove(lengthList.Last)
            lengthList.AddRange(lengthList2)
            Dim height32 = 2.4606299212598426 / sleV
            Dim xyzRow As XYZ = New XYZ(xyzhead.X, xyzhead.Y - Height1, 0)
            For Each ColData As DataRow In getInfo1.Rows
                DrawHorizontalLinePreview(doc, xyzRow, lengthList.Sum, 0, newView)
                xyzRow = New XYZ(xyzRow.X, xyzRow.Y - Height1, 0)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 获取Table的行
    ''' </summary>
    ''' <param name="getInfo"></param>
    ''' <param name="RowStartNum"></param>
    ''' <param name="RowEndNum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRows(getInfo As DataTable, RowStartNum As Integer, RowEndNum As Integer) As DataTable
        ' Builds a new table with the same captions and copies rows RowStartNum to RowEndNum by
        ' their item arrays. Columns are added by name only, so they take the default String type.
        ' The end is capped at Rows.Count, and the index equal to Rows.Count has no row; its
        ' exception is absorbed by the inner Try. So 25 rows asked for 20 to 29 yield rows 20 to
        ' 24.
        Try
            Dim newTable As New DataTable
            For n As Integer = 0 To getInfo.Columns.Count - 1
                newTable.Columns.Add(getInfo.Columns(n).Caption)
            Next
            If RowEndNum > getInfo.Rows.Count Then
                RowEndNum = getInfo.Rows.Count
            End If
            For i As Integer = RowStartNum To RowEndNum
                Try
                    Dim rr As DataRow = getInfo.Rows(i)
                    newTable.Rows.Add(rr.ItemArray)
                Catch ex As Exception
                End Try
            Next

            Return newTable
        Catch ex As Exception
            ' Nothing is returned only if building the table itself fails, after the message is
            ' shown.
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same split rule as the list drawers. It returns the table count and writes a reduced getRow
    ''' back through ByRef when there are fewer rows than getRow.
    ''' </summary>
    Private Function GetTableNum(getInfoCount As Integer, ByRef getRow As Integer) As Integer
        Dim tableNum As Integer = 1
        If getInfoCount Mod getRow = 0 Then
            tableNum = getInfoCount / getRow
        Else
            If getInfoCount < getRow Then
                tableNum = 1
                getRow = getInfoCount
            Else
                tableNum = Math.Ceiling(getInfoCount / getRow)
            End If
        End If
        Return tableNum
    End Function

    Private Function DrawTableTitle(xyz As XYZ, length As Double, Height As Double,
                                    HeadHeight As Double, row As Integer, RowHeight As Double,
                                    title As String, opts2 As TextNoteOptions, newView As View, Optional IsDrawButtonLine As Boolean = False) As XYZ
        ' Draws a top line and two outer edges of Height + HeadHeight + row*RowHeight, so the
        ' edges enclose the title, header and every row. The title text is centred at the band's
        ' lower edge and shifted 100 mm right. The return value is the title's lower left corner,
        ' where the header begins.
        Dim xyz1 As XYZ = DrawHorizontalLine(xyz, length, 0, newView)  '此处为逆时针绘制
        Dim xyz2 As XYZ = DrawVerticalLine(xyz, Height + HeadHeight + row * RowHeight, 0, newView)  '画纵线
        Dim xyz3 As XYZ = DrawVerticalLine(xyz1, Height + HeadHeight + row * RowHeight, 0, newView)  '画纵线
        DrawText(xyz, length, 0.32808398950131235, Height, title, opts2, newView)
        ' The optional line joins the lower ends of the two edges and closes the table's bottom.
        If IsDrawButtonLine Then
            doc.Create.NewDetailCurve(newView, Line.CreateBound(xyz2, xyz3))
        End If
        Return New XYZ(xyz.X, xyz.Y - Height, 0)
    End Function
    Private Function DrawTableTitlePreview(doc As Document, xyz As XYZ, length As Double, Height As Double,
                                    HeadHeight As Double, row As Integer, RowHeight As Double,
                                    newView As View, Optional IsDrawButtonLine As Boolean = False) As XYZ
        ' Same outline as DrawTableTitle, drawn into the family document, with no text.
        Dim xyz1 As XYZ = DrawHorizontalLinePreview(doc, xyz, length, 0, newView)  '此处为逆时针绘制
        Dim xyz2 As XYZ = DrawVerticalLinePreview(doc, xyz, Height + HeadHeight + row * RowHeight, 0, newView)  '画纵线
        Dim xyz3 As XYZ = DrawVerticalLinePreview(doc, xyz1, Height + HeadHeight + row * RowHeight, 0, newView)  '画纵线
        If IsDrawButtonLine Then
            doc.FamilyCreate.NewDetailCurve(newView, Line.CreateBound(xyz2, xyz3))
        End If
        Return New XYZ(xyz.X, xyz.Y - Height, 0)
    End Function
    Private Function DrawTableHead(xyz As XYZ, length As Double, Height As Double, StrList As List(Of String), WidthList As List(Of Integer), opts As TextNoteOptions,
                           newView As View, Optional IsDrawButtonLine As Boolean = False) As XYZ
        ' Integer-width variant. It draws a divider at every running width total, including the
        ' last one on the right edge, and returns the lower end of the left edge. After the first
        ' label, each label spans WidthList(n-1) + WidthList(n).
        Dim xyz1 As XYZ = DrawHorizontalLine(xyz, length, 0, newView)
        Dim xyz2 As XYZ = DrawVerticalLine(xyz, Height, 0, newView)
        Dim xyz3 As XYZ = DrawVerticalLine(xyz1, Height, 0, newView)
        Dim length1 As Integer = 0
        For Each length0 As Integer In WidthList
            length1 += length0
            DrawVerticalLine(xyz, Height, length1, newView)
        Next
        Dim xyTex As XYZ = xyz
        For n As Integer = 0 To StrList.Count - 1
            If n > 0 Then
                length1 = WidthList(n - 1) + WidthList(n)
            Else
                length1 = WidthList(n)
            End If
            Dim str1 = StrList(n)
            xyTex = DrawText(xyTex, length1, 0.32808398950131235, 0, str1, opts, newView)
        Next
        If IsDrawButtonLine Then
            doc.Create.NewDetailCurve(newView, Line.CreateBound(xyz2, xyz3))
        End If
        Return xyz2
    End Function
    Private Function DrawTableHead(xyz As XYZ, length As Double, Height As Double, HeadUp As Double, row As Integer, Height1 As Double, offset As Double, StrList As List(Of String), WidthList As List(Of Double), opts As TextNoteOptions,
                           newView As View, Optional IsDrawHeadButtonLine As Boolean = False, Optional IsDrawTwoSideLine As Boolean = False) As XYZ
        ' The top line is drawn first. Its right end becomes the top of the right edge when outer
        ' edges are requested, and both edges span the header plus row rows of Height1.
        Dim xyz1 As XYZ = DrawHorizontalLine(xyz, length, 0, newView)  '先画直线
        If IsDrawTwoSideLine Then
            Dim xyz2 As XYZ = DrawVerticalLine(xyz, Height + Height1 * row, 0, newView)  '画纵线
            Dim xyz3 As XYZ = DrawVerticalLine(xyz1, Height + Height1 * row, 0, newView)  '画纵线
        End If
        Dim length1 As Double = 0
        ' Dividers fall at the running width totals, except after the last column, where the right
        ' edge already is. Widths 1, 2 and 3 give dividers at 1 and 3.
        For n As Integer = 0 To WidthList.Count - 2
            length1 += WidthList(n)
            DrawVerticalLine(xyz, Height + Height1 * row, length1, newView)
        Next
        ' Labels are placed from the header's lower edge, each centred in its column. A negative
        ' HeadUp raises the text.
        Dim xyTex As XYZ = New XYZ(xyz.X, xyz.Y - Height, 0)
        For n As Integer = 0 To StrList.Count - 1
            Dim str1 = StrList(n)
            ' A label of the form a&b prints a 410 mm above the lower edge and b 100 mm below it.
            ' Only the second call advances the cursor, so both parts stay in the same column.
            If str1.Contains("&") Then
                Dim str2 = Split(str1, "&")
                DrawText(xyTex, WidthList(n), offset, -1.3451443569553805, str2(0), opts, newView)
                xyTex = DrawText(xyTex, WidthList(n), offset, 0.32808398950131235, str2(1), opts, newView)
            Else
                xyTex = DrawText(xyTex, WidthList(n), offset, HeadUp, str1, opts, newView)
            End If
        Next
        Dim xyRow As New XYZ(xyz.X, xyz.Y - Height, 0)
        If IsDrawHeadButtonLine Then
            DrawHorizontalLine(xyRow, length, 0, newView)
        End If
        Return xyRow
    End Function

    Private Function DrawTableHeadPreview(doc As Document, xyz As XYZ, length As Double, Height As Double, row As Integer, Height1 As Double, WidthList As List(Of Double), newView As View, Optional IsDrawHeadButtonLine As Boolean = False, Optional IsDrawTwoSideLine As Boolean = False) As XYZ
        ' Same lines as the Double-lift DrawTableHead, drawn into the family document through
        ' doc.FamilyCreate, with no labels.
        Dim xyz1 As XYZ = DrawHorizontalLinePreview(doc, xyz, length, 0, newView)  '先画直线
        If IsDrawTwoSideLine Then
            Dim xyz2 As XYZ = DrawVerticalLinePreview(doc, xyz, Height + Height1 * row, 0, newView)  '画纵线
            Dim xyz3 As XYZ = DrawVerticalLinePreview(doc, xyz1, Height + Height1 * row, 0, newView)  '画纵线
        End If
        Dim length1 As Double = 0
        For n As Integer = 0 To WidthList.Count - 2
            length1 += WidthList(n)
            DrawVerticalLinePreview(doc, xyz, Height + Height1 * row, length1, newView)
        Next
        Dim xyRow As New XYZ(xyz.X, xyz.Y - Height, 0)
        If IsDrawHeadButtonLine Then
            DrawHorizontalLinePreview(doc, xyRow, length, 0, newView)
        End If
        Return xyRow
    End Function
    ''' <summary>
    ''' Same as the Double-lift version, but label n uses HeadUp(n), so HeadUp needs an entry for
    ''' every label.
    ''' </summary>
    Private Function DrawTableHead(xyz As XYZ, length As Double, Height As Double, HeadUp As List(Of Double), row As Integer, Height1 As Double, offset As Double, StrList As List(Of String), WidthList As List(Of Double), opts As TextNoteOptions,
                           newView As View, Optional IsDrawHeadButtonLine As Boolean = False, Optional IsDrawTwoSideLine As Boolean = False) As XYZ
        Dim xyz1 As XYZ = DrawHorizontalLine(xyz, length, 0, newView)  '先画直线
        If IsDrawTwoSideLine Then
            Dim xyz2 As XYZ = DrawVerticalLine(xyz, Height + Height1 * row, 0, newView)  '画纵线
            Dim xyz3 As XYZ = DrawVerticalLine(xyz1, Height + Height1 * row, 0, newView)  '画纵线
        End If
        Dim length1 As Double = 0
        For n As Integer = 0 To WidthList.Count - 2
            length1 += WidthList(n)
            DrawVerticalLine(xyz, Height + Height1 * row, length1, newView)
        Next
        Dim xyTex As XYZ = New XYZ(xyz.X, xyz.Y - Height, 0)
        For n As Integer = 0 To StrList.Count - 1
            Dim str1 = StrList(n)
            If str1.Contains("&") Then
                Dim str2 = Split(str1, "&")
                DrawText(xyTex, WidthList(n), offset, -1.3451443569553805, str2(0), opts, newView)
                xyTex = DrawText(xyTex, WidthList(n), offset, 0.32808398950131235, str2(1), opts, newView)
            Else
                xyTex = DrawText(xyTex, WidthList(n), offset, HeadUp(n), str1, opts, newView)
            End If
        Next
        Dim xyRow As New XYZ(xyz.X, xyz.Y - Height, 0)
        If IsDrawHeadButtonLine Then
            DrawHorizontalLine(xyRow, length, 0, newView)
        End If
        Return xyRow
    End Function

    ''' <summary>
    ''' 在行里绘制文字
    ''' </summary>
    ''' <param name="xyz"></param>
    ''' <param name="Height"></param>
    ''' <param name="offset"></param>
    ''' <param name="StrList"></param>
    ''' <param name="WidthList"></param>
    ''' <param name="optList"></param>
    ''' <param name="newView"></param>
    ''' <param name="IsDrawButtonLine"></param>
    ''' <remarks></remarks>
    Private Sub DrawRowText(xyz As XYZ, Height As Double, offset As Double,
                            StrList As List(Of String), WidthList As List(Of Double),
                            optList As List(Of TextNoteOptions),
                            newView As View, Optional IsDrawButtonLine As Boolean = False)
        ' Places StrList(n) in column n with optList(n), moving right by each width. WidthList and
        ' optList need at least as many entries as StrList.
        Dim xyz1 As XYZ = xyz
        For n As Integer = 0 To StrList.Count - 1
            Dim s As String = StrList(n)
            xyz1 = DrawText(xyz1, WidthList(n), offset, Height, s, optList(n), newView)
        Next
        ' The row line starts at the row's own left edge and spans the full WidthList.Sum.
        If IsDrawButtonLine Then
            DrawHorizontalLine(xyz, WidthList.Sum, 0, newView)
        End If
    End Sub
    Private Function DrawText(xyz As XYZ, length As Double, offset As Double, Height As Double, title As String, opts2 As TextNoteOptions, newView As View) As XYZ
        ' Anchors text at the cell's centre plus offset in X, and Height below xyz in Y, so a
        ' negative Height raises it. Returns the next cell's left edge. The note goes into the doc
        ' field, not into any doc parameter of the caller.
        Dim xyzPos As New XYZ(xyz.X + length / 2 + offset, xyz.Y - Height, 0)
        TextNote.Create(doc, newView.Id, xyzPos, title, opts2)
        Dim xyz1 As XYZ = New XYZ(xyz.X + length, xyz.Y, 0)
        Return xyz1
    End Function
    Private Function DrawVerticalLine(xyz1 As XYZ, length As Double, Height As Double, newView As View) As XYZ
        ' Height is an X offset here: the line starts Height to the right of xyz1 and runs down by
        ' length. The lower end is returned.
        Dim xyz01 As XYZ = New XYZ(xyz1.X + Height, xyz1.Y, 0)
        Dim xyz0 As XYZ = New XYZ(xyz01.X, xyz01.Y - length, 0)
        doc.Create.NewDetailCurve(newView, Line.CreateBound(xyz01, xyz0))
        Return xyz0
    End Function
    Private Function DrawVerticalLinePreview(doc As Document, xyz1 As XYZ, length As Double, Height As Double, newView As View) As XYZ
        ' Same downward line as DrawVerticalLine, drawn through FamilyCreate into the given family
        ' document.
        Dim xyz01 As XYZ = New XYZ(xyz1.X + Height, xyz1.Y, 0)
        Dim xyz0 As XYZ = New XYZ(xyz01.X, xyz01.Y - length, 0)
        doc.FamilyCreate.NewDetailCurve(newView, Line.CreateBound(xyz01, xyz0))
        Return xyz0
    End Function
    Private Function DrawHorizontalLine(xyz1 As XYZ, length As Double, Height As Double, newView As View) As XYZ
        ' Starts Height below xyz1 and runs right by length. The right end is returned, which
        ' callers use as the table's other top corner.
        Dim xyz01 As XYZ = New XYZ(xyz1.X, xyz1.Y - Height, 0)
        Dim xyz0 As XYZ = New XYZ(xyz01.X + length, xyz01.Y, 0)
        doc.Create.NewDetailCurve(newView, Line.CreateBound(xyz01, xyz0))
        Return xyz0
    End Function
    Private Function DrawHorizontalLinePreview(doc As Document, xyz1 As XYZ, length As Double, Height As Double, newView As View) As XYZ
        ' Same rightward line as DrawHorizontalLine, drawn through FamilyCreate into the given
        ' family document.
        Dim xyz01 As XYZ = New XYZ(xyz1.X, xyz1.Y - Height, 0)
        Dim xyz0 As XYZ = New XYZ(xyz01.X + length, xyz01.Y, 0)
        doc.FamilyCreate.NewDetailCurve(newView, Line.CreateBound(xyz01, xyz0))
        Return xyz0
    End Function

    Public Sub GetClassRuleKey()
        ' Starts from a new dictionary each call, so earlier entries are dropped.
        ClassRuleKeyDic = New Dictionary(Of String, List(Of String))
        ' Joins component classes with their rule keywords and parent types, excludes two type ids
        ' and a fixed list of class ids, and orders by parent id.
        Dim sqlStr = "select a.id,a.typename,b.keyword,c.cpttype from pub_cpt_class as a left join pub_cpt_Rule as b " +
                    "on a.id=b.id left join pub_cpt_type as c " +
                    "on c.id=a.pid  where c.id<>7 and c.id<>6 and a.id not in(106,52,53,54,57,70,35,37,80,79,78,98,99,100,101,102,103,104,106,107,97,28,74) " +
                    "order by a.pid"
        Dim ds As New DataSet
        SqlPublicModule.g_db.QueryInterfacePara(sqlStr, ds, "")
        ' With no result set the dictionary stays empty.
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then
            Exit Sub
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim cpttype As String = dr("typename").ToString
            ' Only the first row for each typename is kept. A missing keyword gives a list holding
            ' one empty string, because DBNull.ToString returns an empty string.
            If ClassRuleKeyDic.ContainsKey(cpttype) Then
                Continue For
            End If
            Dim keyStr As String = dr("KeyWord").ToString
            ' Splitting on commas keeps surrounding spaces and empty entries as they are.
            Dim keyList As List(Of String) = keyStr.Split(",").ToList
            ClassRuleKeyDic.Add(cpttype, keyList)
        Next
    End Sub
    ''' <summary>
    ''' Works in place. Below width the value becomes 0; otherwise it becomes the excess over width
    ''' converted from mm to feet, so 3710 with 3000 gives 710/304.8 ≈ 2.33.
    ''' </summary>
    Private Sub JudgeNeedExpand(ByRef expandLjWidth As Double, ByVal width As Double)
        If expandLjWidth < width Then
            expandLjWidth = 0
        Else
            expandLjWidth = (expandLjWidth - width) / 304.8
        End If
    End Sub

    ''' <summary>
    ''' Returns the excess in mm and leaves the ByRef argument unchanged; callers convert to feet
    ''' themselves. For example, 3710 with 3000 returns 710, and 1500 with 3000 returns 0.
    ''' </summary>
    Private Function JudgeNeedExpand1(ByRef expandLjWidth As Double, ByVal width As Double) As Double
        If expandLjWidth < width Then
            Return 0
        Else
            Return (expandLjWidth - width)
        End If
    End Function
    ''' <summary>
    ''' 返回汉字字符的数量
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHanNumFromString(ByVal str As String) As Integer
        ' Tests each character on its own against the range U+4E00 to U+9FA5 and counts matches,
        ' so 框架柱KZ12 gives 3. A null string throws on Length.
        Dim count As Integer = 0
        Const regexstr As String = "^[\u4E00-\u9FA5]{0,}$"
        Dim regex As New System.Text.RegularExpressions.Regex(regexstr)
        For i As Integer = 0 To str.Length - 1
            If regex.IsMatch(str.Chars(i).ToString()) Then
                count += 1
            End If
        Next
        Return count
    End Function
    ''' <summary>
    ''' Name Revit shows for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
