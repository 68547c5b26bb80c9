' Runs inside Revit when an external event is raised, and the value of enumDwg picks what Execute
' does. Branches 0 and 1 write a new style into the "注释" parameter of rebars and rewrite the keys
' of the shared getBhList dictionaries. Branches 2 and 3 draw rebar tables as detail lines and
' text notes in new floor-plan views, then either export them to DWG and delete them (2) or keep
' them (3). Branch 4 refreshes the form's grid, and branches 5 to 8 write NPOI .xls workbooks
' through ExportExcel, ExportHZExcel or ExportLLExcel. The caller fills the public fields
' (listOfBh, setnewStyle, newGrid, getStyeList, titleList, RebarTableFrm) before raising the
' event, and rebar rows always come from BasePublicClass.GetReabrInfo over hosts in
' RebarTableFrm.HostRebarDic filtered by level name.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.[Structure]
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DevExpress.XtraEditors
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

''' <summary>
''' Execute is called by Revit in a valid API context when the matching ExternalEvent is raised,
''' which is why it can open transactions directly while the modeless form only sets fields.
''' </summary>
Public Class ExportDWGEventHandlerClass
    Implements IExternalEventHandler

    Public isChange As Integer
    Public newInfo As Dictionary(Of String, List(Of String)) 'New Infomation
    ''' <summary>
    ''' Read only by branch 1: its RebarStyle becomes the new "注释" value and its REbarID selects
    ''' which getBhList keys are rewritten.
    ''' </summary>
    Public newGrid As RebarDataClass
    ''' <summary>
    ''' Numbers compared in branch 0 against the first comma-separated part of each getBhList key.
    ''' </summary>
    Public listOfBh As New List(Of String)
    ''' <summary>
    ''' Shared, so every handler instance sees the same list. Each dictionary maps a comma-separated
    ''' key to rebar element IDs; part 0 of the key is the number that is matched and part 2 is the
    ''' style that gets replaced, so a matched key needs at least three parts or strList(2) throws.
    ''' </summary>
    Public Shared getBhList As New List(Of Dictionary(Of String, List(Of ElementId)))
    Public newGridList As List(Of RebarDataClass)
    Public Tablename As String
    ''' <summary>
    ''' Value written into the "注释" parameter and into key part 2 by branch 0.
    ''' </summary>
    Public setnewStyle As String
    ''' <summary>
    ''' Values 0 to 8 each select one branch of Execute; any other value makes Execute do nothing.
    ''' </summary>
    Public enumDwg As Integer '0 为 修改按钮 1为另存为 3导出所有钢筋表 
    ''' <summary>
    ''' Maps a level name to the class names to export; branches 2 and 3 loop over it floor by
    ''' floor.
    ''' </summary>
    Public getStyeList As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Passed as the ProjectName argument of ExportNewHZExcel and ExportNewLLExcel.
    ''' </summary>
    Public floorInfo As String = ""
    ''' <summary>
    ''' Overwritten with the current class name on each pass of the branch 2 and 3 loops, so after
    ''' Execute it holds the last class visited.
    ''' </summary>
    Public oneStyle As String = "" '一种钢筋类型
    ''' <summary>
    ''' Column captions for the drawn table; DrawTable makes one 25-unit column per entry and picks
    ''' each cell's content by caption text.
    ''' </summary>
    Public titleList As New List(Of String)
    ''' <summary>
    ''' Form that supplies HostRebarDic (hosts keyed by class name), the grid, the class combo box,
    ''' the floor map ComFloorCol and the type list used by the export dialogs.
    ''' </summary>
    Public RebarTableFrm As RebarTable
    Public RebarTableFrmj As RebarTable
    ''' <summary>
    ''' Every branch reads the state the form set beforehand; nothing is returned, and results reach
    ''' the user through message boxes, the form's grid, new views or saved files.
    ''' </summary>
    Public Sub Execute(app As UIApplication) _
    Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        ' One Transaction object is started and committed several times in turn, so each Start
        ' must follow a finished Commit or RollBack.
        Dim tans As New Transaction(doc, "Eventhingq")
        Dim IsRes As Integer = 0
        If enumDwg = 0 Then
            ' Distinct numbers that have already been relabelled; used with IsRes below to decide
            ' when the scan can stop.
            Dim matchedBh As New HashSet(Of String)
            For i = 0 To getBhList.Count - 1
                Dim dic = getBhList(i)
                ' Keys are copied to a list first because the loop removes and adds keys in the
                ' same dictionary, and changing a dictionary while enumerating its Keys directly
                ' would throw.
                Dim listOfKey As List(Of String) = dic.Keys.ToList
                For j = 0 To listOfKey.Count - 1
                    ' Example: key "B1,a,old" splits to ["B1","a","old"]; if "B1" is in listOfBh,
                    ' the rebars under it are relabelled and the key becomes "B1,a,<setnewStyle>".
                    Dim strList As List(Of String) = listOfKey(j).Split(",").ToList
                    Dim bh As String = strList(0)
                    For k = 0 To listOfBh.Count - 1
                        If bh = listOfBh(k) Then
                            Dim listOfElementId As List(Of ElementId) = dic(listOfKey(j))
                            For l = 0 To listOfElementId.Count - 1
                                Dim rbe As Rebar = doc.GetElement(listOfElementId(l))
                                ' Each element gets its own transaction, so when one Set fails the
                                ' open transaction is rolled back and the exception is rethrown
                                ' out of Execute, while elements already changed stay committed.
                                Try
                                    tans.Start()
                                    ' GetParameters returns every parameter with that name and
                                    ' only the first is set; a rebar without it is left unchanged
                                    ' but its ID still moves to the new key.
                                    If rbe.GetParameters("注释").Count > 0 Then
                                        rbe.GetParameters("注释")(0).Set(setnewStyle)
                                    End If
                                    tans.Commit()
                                Catch
                                    If tans.GetStatus() = TransactionStatus.Started Then
                                        tans.RollBack()
                                    End If
                                    Throw
                                End Try
                            Next
                            ' The old key is dropped before the new one is added; if the
                            ' relabelled key already exists, the IDs are appended to it, so two
                            ' groups that now share a style merge into one entry.
                            dic.Remove(listOfKey(j))
                            strList(2) = setnewStyle
                            Dim newKey As String = String.Join(",", strList)
                            If dic.ContainsKey(newKey) Then
                                dic(newKey).AddRange(listOfElementId)
                            Else
                                dic.Add(newKey, listOfElementId)
                            End If
                            IsRes = IsRes + 1
                            matchedBh.Add(bh)
                        End If
                    Next
                Next
                ' IsRes counts relabelled groups across all dictionaries. Scanning stops once it
                ' equals the number of requested numbers and every requested number has been matched.
                If IsRes = listOfBh.Count AndAlso matchedBh.SetEquals(listOfBh) Then
                    Exit For
                End If
            Next

            ' Shown whenever the loop ends without an exception, including when no key matched.
            MsgBox("修改成功", , "提示")
        ElseIf enumDwg = 1 Then '另存为
            '有some的情况
            Dim RebarInfo As RebarDataClass = newGrid

            ' Every rebar in the groups numbered bh gets nnnStyle in one transaction, unlike
            ' branch 0, which commits per element.
            Dim nnnStyle As String = RebarInfo.RebarStyle
            Dim bh As String = RebarInfo.REbarID

            Dim ts As New Transaction(doc, "Eventhing")
            Try
                ts.Start()
                ' Same key rewrite as branch 0, but for a single number. The dictionary edits are
                ' in memory, so a RollBack after an error undoes only the parameter changes, not
                ' the key changes already made.
                For i = 0 To getBhList.Count - 1
                    Dim dic = getBhList(i)
                    Dim listOfKey As List(Of String) = dic.Keys.ToList
                    For j = 0 To listOfKey.Count - 1
                        Dim strList As List(Of String) = listOfKey(j).Split(",").ToList
                        Dim newbh As String = strList(0)
                        If newbh = bh Then
                            Dim listOfElementId As List(Of ElementId) = dic(listOfKey(j))
                            For l = 0 To listOfElementId.Count - 1
                                Dim rbe As Rebar = doc.GetElement(listOfElementId(l))
                                If rbe.GetParameters("注释").Count > 0 Then
                                    rbe.GetParameters("注释")(0).Set(nnnStyle)
                                End If
                            Next
                            dic.Remove(listOfKey(j))
                            strList(2) = nnnStyle
                            Dim newKey As String = String.Join(",", strList)
                            If dic.ContainsKey(newKey) Then
                                dic(newKey).AddRange(listOfElementId)
                            Else
                                dic.Add(newKey, listOfElementId)
                            End If
                            IsRes = IsRes + 1
                        End If
                    Next
                    ' IsRes is cumulative, so the scan stops after a dictionary only when exactly
                    ' one key has been rewritten so far; if the first matching dictionary held two
                    ' matching keys, IsRes is 2 and every remaining dictionary is still scanned.
                    If IsRes = 1 Then
                        Exit For
                    End If
                Next
                ts.Commit()
                MsgBox("修改成功", , "提示")
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message, , "提示")
            End Try
        ElseIf enumDwg = 2 Then

            ' Branch 2 draws one table view per floor and class pair, exports the combined drawing
            ' to DWG, then deletes the views and restores the names of views it renamed.
            Dim newFloorName As String = ""
            Dim newDicId As New Dictionary(Of ElementId, String)
            ' Existing plan views whose names contain "下料表" are renamed first so the new views can
            ' take such names without a clash; newDicId keeps their original names for restoring.
            UpDateViewName(doc, newDicId)

            tans.Start()
            ' Revit works in feet, so 100000 mm / 304.8 puts the new level about 328.08 ft up;
            ' this level hosts every temporary view made below.
            Dim newLevel As Level = Level.Create(doc, 100000 / 304.8)
            tans.Commit()

            Dim listNewId As New List(Of ElementId)
            Progress.MarqueeProgress.Start()
            Dim isNull As Boolean = True
            Progress.MarqueeProgress.SetTipInfo("正在导出，请稍等。")
            Dim newDic As New Dictionary(Of ElementId, String)
            Try
                ' Outer loop over level names, inner loop over the class names chosen for that
                ' level.
                For Each oneFloor As String In getStyeList.Keys
                    Dim newList = getStyeList(oneFloor)
                    For Each onetype As String In newList
                        oneStyle = onetype
                        Dim listHost As New List(Of HostRebarDataClass)
                        ' Only hosts of this class whose level name equals the current floor are
                        ' passed on; a class missing from HostRebarDic gives an empty host list.
                        If RebarTableFrm.HostRebarDic.ContainsKey(oneStyle) Then
                            For Each oneHost In RebarTableFrm.HostRebarDic(oneStyle)
                                If oneHost.levl.Name = oneFloor Then
                                    listHost.Add(oneHost)
                                End If
                            Next
                        End If
                        Dim dgInfo As New List(Of RebarDataClass)
                        dgInfo = BasePublicClass.GetReabrInfo(doc, listHost, False)

                        ' Pairs with no rebar rows get no view, and isNull stays True only if
                        ' every pair was empty.
                        If dgInfo.Count = 0 Then
                            Continue For
                        End If
                        isNull = False


                        ' Example: floor "F1" and class "X" give the view name "F1X下料表".
                        newFloorName = oneFloor & oneStyle & "下料表"


                        '创建新的平面视图
                        Dim listOfId As List(Of ElementId) = CreateView(doc, newLevel, tans, newFloorName)


                        ' JudgeTable draws only into the first of the returned views, but every
                        ' returned view is still collected for the drawing and for deletion.
                        JudgeTable(dgInfo, doc, newFloorName, listOfId, titleList)
                        For Each onev As ElementId In listOfId
                            newDic.Add(onev, newFloorName)
                            listNewId.Add(onev)
                        Next


                    Next
                Next
            Catch ex As Exception
                ' An exception ends both loops at once; views created up to that point stay in
                ' listNewId and still go to CreateDraw and to deletion below.
                MsgBox(ex.Message.ToString)
            End Try
            Progress.MarqueeProgress.close()
            ' CreateDraw receives every new view ID and returns the view that is activated and
            ' exported.
            Dim views As View = DesinDrawing.CreateDraw(doc, listNewId)


            ' With no data at all, only the renamed views get their names back and the method
            ' returns before any export.
            If isNull Then
                MsgBox("当前表格无数据！", , "提示")
                tans.Start()
                For Each onekey In newDicId
                    doc.GetElement(onekey.Key).Name = onekey.Value
                Next
                tans.Commit()
                Exit Sub
            End If

            '先设置视图
            app.ActiveUIDocument.ActiveView = views


            ' The CAD version comes from the first element of type "出图设置" (parameter "CAD版本"),
            ' with "AutoCAD 2010" as the fallback when that is missing or empty.
            Dim doclist As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
            Dim versionyear As String = ""
            If doclist.Count > 0 Then
                versionyear = RevitLib.RevitDBOClass.GetPropertyValue(doclist(0), "CAD版本", doc)
            End If
            If versionyear = "" Then
                versionyear = "AutoCAD 2010"
            End If
            ' Maps a 1-based dialog filter index to a version label; the loop below preselects the
            ' index whose label equals versionyear exactly. The fallback "AutoCAD 2010" does not
            ' equal "AutoCAD 2010 DWG", so in that case no index is set and the dialog keeps its
            ' default.
            Dim exportVersiondic As New Dictionary(Of Integer, String)
            exportVersiondic.Add(1, "AutoCAD 2010 DWG")
            exportVersiondic.Add(2, "AutoCAD 2007 DWG")
            exportVersiondic.Add(3, "AutoCAD 2013 DWG")
            exportVersiondic.Add(4, "AutoCAD 2018 DWG")
            Dim fileName As String = ""
            Dim optionDwg As New DWGExportOptions
            ' The filter string depends on the default file version of a fresh DWGExportOptions:
            ' one case offers three entries and any other value offers four. Each entry has an
            ' empty pattern between its bars.
            Select Case optionDwg.FileVersion
                Case CType(22, ACADVersion)
                    fileName = "AutoCAD 2010 DWG||AutoCAD 2007文件||AutoCAD 2013文件|"
                    Exit Select
                Case Else
                    fileName = "AutoCAD 2010 DWG||AutoCAD 2007文件||AutoCAD 2013文件||AutoCAD 2018文件|"
                    Exit Select
            End Select
            Dim openFileDlg As New SaveFileDialog With {
            .Title = "下料表",
           .RestoreDirectory = True,
               .FileName = doc.Title.ToString.Replace(".rvt", "") & "-" & "下料表",
                .Filter = fileName}

            For Each onekey In exportVersiondic.Keys
                If exportVersiondic(onekey) = versionyear Then
                    openFileDlg.FilterIndex = onekey
                    Exit For
                End If
            Next
            ' The version is read again before export, and doc.Title loses its last four
            ' characters, so "Model.rvt" gives "Model" as the title passed to ExportDWG1.
            If openFileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then


                Dim newfileName As String = openFileDlg.FileName
                Progress.MarqueeProgress.SetTipInfo("正在导出，请稍等。")

                If doclist.Count > 0 Then
                    versionyear = RevitLib.RevitDBOClass.GetPropertyValue(doclist(0), "CAD版本", doc)
                End If
                If versionyear = "" Then
                    versionyear = "AutoCAD 2010"
                End If
                Dim newtitleV As String = doc.Title.Substring(0, doc.Title.Length - 4)
                PublicClass.ExportDWG1(doc, views.Id, versionyear, newfileName, newtitleV)
                Progress.MarqueeProgress.close()
            End If
            ' The temporary views are deleted whether or not the user saved a file.
            tans.Start()
            doc.Delete(listNewId)
            tans.Commit()

            '还要更改视图名称
            tans.Start()
            ' Restores each renamed view from "<id>备" back to its recorded name; this must run
            ' after deletion so the deleted views no longer hold those names.
            For Each onekey In newDicId
                doc.GetElement(onekey.Key).Name = onekey.Value
            Next
            tans.Commit()

        ElseIf enumDwg = 3 Then

            ' Branch 3 builds the same views as branch 2 but keeps them in the model and makes no
            ' DWG export.
            Dim newFloorName As String = ""
            Dim newDicId As New Dictionary(Of ElementId, String)
            UpDateViewName(doc, newDicId)

            tans.Start()
            Dim newLevel As Level = Level.Create(doc, 100000 / 304.8)
            tans.Commit()

            Dim listNewId As New List(Of ElementId)
            Progress.MarqueeProgress.Start()
            Dim isNull As Boolean = True
            Progress.MarqueeProgress.SetTipInfo("正在导出，请稍等。")
            Dim newDic As New Dictionary(Of ElementId, String)
            Try
                For Each oneFloor As String In getStyeList.Keys
                    Dim newList = getStyeList(oneFloor)
                    For Each onetype As String In newList
                        oneStyle = onetype
                        Dim listHost As New List(Of HostRebarDataClass)
                        If RebarTableFrm.HostRebarDic.ContainsKey(oneStyle) Then
                            For Each oneHost In RebarTableFrm.HostRebarDic(oneStyle)
                                If oneHost.levl.Name = oneFloor Then
                                    listHost.Add(oneHost)
                                End If
                            Next
                        End If
                        Dim dgInfo As New List(Of RebarDataClass)
                        dgInfo = BasePublicClass.GetReabrInfo(doc, listHost, False)

                        If dgInfo.Count = 0 Then
                            Continue For
                        End If
                        isNull = False


                        newFloorName = oneFloor & oneStyle & "下料表"


                        '创建新的平面视图
                        Dim listOfId As List(Of ElementId) = CreateView(doc, newLevel, tans, newFloorName)


                        JudgeTable(dgInfo, doc, newFloorName, listOfId, titleList)
                        For Each onev As ElementId In listOfId
                            newDic.Add(onev, newFloorName)
                            listNewId.Add(onev)
                        Next


                    Next
                Next
            Catch ex As Exception
                MsgBox(ex.Message.ToString)
            End Try
            Progress.MarqueeProgress.close()
            Dim views As View = DesinDrawing.CreateDraw(doc, listNewId)


            ' Unlike branch 2, an empty result returns without restoring the names of views
            ' renamed by UpDateViewName.
            If isNull Then
                MsgBox("当前表格无数据！", , "提示")
                Exit Sub
            End If

            '先设置视图
            app.ActiveUIDocument.ActiveView = views

            ' Gives each renamed view back its recorded name, except that a name equal to a
            ' browser organization name is replaced by a number. CDbl needs a numeric name, for
            ' example "5" with addNum 1 becomes "6"; text that is not numeric throws, and the
            ' Catch below shows the message.
            Try
                tans.Start()
                Dim orgNames As New List(Of String)
                Dim orgList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(BrowserOrganization)).ToElements
                For Each oneOrg As Element In orgList
                    Dim org As BrowserOrganization = oneOrg
                    If Not orgNames.Contains(org.Name) Then
                        orgNames.Add(org.Name)
                    End If
                Next
                Dim addNum As Integer = 1
                For Each onekey In newDicId
                    Dim newName As String = onekey.Value
                    While orgNames.Contains(onekey.Value)
                        newName = CStr(CDbl(newName) + addNum)
                        addNum = addNum + 1
                    End While
                    doc.GetElement(onekey.Key).Name = newName
                Next
                tans.Commit()
            Catch ex As Exception
                Dim errCount As Integer = 0
                MsgBox(ex.Message.ToString, , "")
            End Try

        ElseIf enumDwg = 4 Then


            '必须要切换构建的时候执行
            Dim sendHostList As New List(Of HostRebarDataClass)
            Dim sendRebarList As New List(Of RebarDataClass)


            ' Branch 4 refreshes the grid for the class chosen in the combo box and the form's
            ' current level name.
            If RebarTableFrm.HostRebarDic.ContainsKey(RebarTableFrm.ComboBoxClass.SelectedItem.ToString) Then
                For Each oneHost In RebarTableFrm.HostRebarDic(RebarTableFrm.ComboBoxClass.SelectedItem.ToString)
                    If oneHost.levl.Name = RebarTableFrm.getLevelName Then
                        sendHostList.Add(oneHost)
                    End If
                Next
            End If
            ' The same list feeds the grid and listDataForExcel, so what is shown and what the
            ' form later exports stay identical.
            sendRebarList = BasePublicClass.GetReabrInfo(doc, sendHostList, False)

            RebarTableFrm.GridControl2.DataSource = sendRebarList
            RebarTableFrm.listDataForExcel = sendRebarList
            RebarTableFrm.GridControl2.RefreshDataSource()

            ' Each weight is rounded to three places before summing, for example 10.1234 and 5.5
            ' add up as 10.123 + 5.5 = 15.623, and the sum is rounded again for the label.
            Dim totalNumber As Double = 0
            For Each oneRe As RebarDataClass In sendRebarList
                totalNumber = totalNumber + Math.Round(oneRe.Hjzl, 3, MidpointRounding.AwayFromZero) '四舍五入
            Next
            RebarTableFrm.Label3.Text = Math.Round(totalNumber, 3, MidpointRounding.AwayFromZero) '四舍五入
        ElseIf enumDwg = 5 Then
            ' Branch 5 asks for classes and floors in a dialog; classNameAndFloorDic maps class
            ' name to floor names and is only read when the dialog returns OK.
            Dim dFrm As New NewExportDwg
            dFrm.getFloor = RebarTableFrm.ComFloorCol
            dFrm.getTypeName = RebarTableFrm.getTypeList
            dFrm.doc = doc
            dFrm.Text = "导出Excel"
            If dFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim newStyles As Dictionary(Of String, List(Of String)) = dFrm.classNameAndFloorDic

                ExportExcel(doc, newStyles)

            End If
        ElseIf enumDwg = 6 Then '导出单个数据

            ' Branch 6 exports one class and one floor: the combo box text and the value of the
            ' current cell of DataGridView1, which must have a current cell.
            Dim styleName As String = RebarTableFrm.ComboBoxClass.Text
            Dim floorName As String = RebarTableFrm.DataGridView1.CurrentCell.Value.ToString()
            Dim newDic As New Dictionary(Of String, List(Of String))
            newDic.Add(styleName, New List(Of String))
            newDic(styleName).Add(floorName)
            ExportExcel(doc, newDic)

        ElseIf enumDwg = 7 Then
            ' Branches 7 and 8 use the same dialog type, and its isid value is passed on unchanged
            ' to the summary or pick-list export.
            Dim dFrm As New NewDwgPlus
            dFrm.getFloor = RebarTableFrm.ComFloorCol
            dFrm.getTypeName = RebarTableFrm.getTypeList
            dFrm.doc = doc
            dFrm.Text = "导出Excel"
            If dFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim newStyles As Dictionary(Of String, List(Of String)) = dFrm.classNameAndFloorDic

                ExportHZExcel(doc, newStyles, dFrm.isid)

            End If
        ElseIf enumDwg = 8 Then
            Dim dFrm As New NewDwgPlus
            dFrm.getFloor = RebarTableFrm.ComFloorCol
            dFrm.getTypeName = RebarTableFrm.getTypeList
            dFrm.doc = doc
            dFrm.Text = "导出Excel"
            If dFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim newStyles As Dictionary(Of String, List(Of String)) = dFrm.classNameAndFloorDic

                ExportLLExcel(doc, newStyles, dFrm.isid)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds one sheet from the form's visible grid columns: row 0 holds the captions, then for
    ''' each class a merged class row followed by ExportNewExcel blocks for each floor that has
    ''' rebars. rowIndex always points at the last row written.
    ''' </summary>
    Private Sub ExportExcel(doc As Document, styleList As Dictionary(Of String, List(Of String)))
        Dim fileName As String = Nothing
        Try

            Dim workbook As New HSSFWorkbook
            Progress.MarqueeProgress.Start()
            Progress.MarqueeProgress.SetTipInfo("正在导出数据，请稍等。")

            Dim curSheet As HSSFSheet = workbook.CreateSheet("数据")
            Dim curRow As HSSFRow = curSheet.CreateRow(0)

            '从datagridview中获取title
            Dim titleList As New List(Of String)
            ' Caption order and visibility follow GridView2, so hiding or reordering grid columns
            ' changes the exported columns, and GetRebarValue fills cells by these caption texts.
            For i = 0 To RebarTableFrm.GridView2.Columns.Count - 1

                If RebarTableFrm.GridView2.Columns.Item(i).Visible = False Then
                    Continue For
                End If
                titleList.Add(RebarTableFrm.GridView2.Columns.Item(i).Caption)
            Next
            '这里要绘制一次title
            For i = 0 To titleList.Count - 1
                Dim cell As HSSFCell = curRow.CreateCell(i)
                cell.SetCellValue(titleList(i))
            Next
            ' Column widths are in 1/256 of a character, so 4096 gives columns 6 and 7 about 16
            ' characters.
            curSheet.SetColumnWidth(6, 4096)
            curSheet.SetColumnWidth(7, 4096)

            Dim isNull As Boolean = True

            Dim rowIndex As Integer = 0
            '是按照楼层，钢筋类型
            For Each ostyle In styleList.Keys

                ' The class row is written even when none of its floors has data.
                curRow = curSheet.CreateRow(rowIndex + 1)

                Dim cell As HSSFCell = curRow.CreateCell(0)
                cell.SetCellValue(ostyle)
                ' Merged across all title columns, so titleList must hold at least one caption.
                curSheet.AddMergedRegion(New CellRangeAddress(rowIndex + 1, rowIndex + 1, 0, titleList.Count - 1))
                rowIndex = rowIndex + 1

                For Each ofloor In styleList(ostyle)
                    Dim dataList As List(Of RebarDataClass) = GetHostRebarList(RebarTableFrm.HostRebarDic, ofloor, ostyle)
                    If dataList.Count = 0 Then
                        Continue For
                    End If
                    isNull = False
                    ' Floor names in ComFloorCol get their level elevation in metres appended:
                    ' feet × 0.3048, rounded to three places, so 10 ft gives "：(3.048)".
                    If RebarTableFrm.ComFloorCol.ContainsKey(ofloor) Then
                        ofloor = ofloor & "：(" & Math.Round(CType(doc.GetElement(RebarTableFrm.ComFloorCol(ofloor)), Level).Elevation * 0.3048, 3, MidpointRounding.AwayFromZero) & ")"
                    End If
                    ExportNewExcel(curSheet, ofloor, dataList, workbook, rowIndex, titleList)
                Next

            Next
            Progress.MarqueeProgress.close()

            ' An export in which no floor had data ends here, without a save dialog.
            If isNull Then
                MsgBox("当前表格无数据！", , "提示")
                Exit Sub
            End If


            ' HSSFWorkbook writes the binary .xls format, which matches the "*.xls" pattern of the
            ' filter.
            Dim saveFile As New SaveFileDialog With {
                .Filter = "下料表(*.xlsx)|*.xls",
                .Title = "下料表",
                .FileName = "下料表"
            }

            If saveFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            fileName = saveFile.FileName
            ' The file is created with FileMode.Create, so an existing file of that name is
            ' overwritten.
            Dim fs As New FileStream(fileName, FileMode.Create)
            workbook.Write(fs)
            workbook.Close()
            fs.Close()

            MsgBox("导出成功！", , "提示")
            Exit Sub
        Catch ex As Exception
            ' fileName is set only after the dialog, so the "file in use" message appears only for
            ' failures while writing; an exception before that point ends the method without any
            ' message.
            If fileName IsNot Nothing Then
                MsgBox("文件正在被占用，请稍后再试！", , "提示")
                Exit Sub
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reads rebar data from FuncIxreVik.PubModule.doc, not from a document passed in.
    ''' </summary>
    Public Function GetHostRebarList(HostRebarDic As Dictionary(Of String, List(Of HostRebarDataClass)), floorName As String, className As String) As List(Of RebarDataClass)
        ' Collects the hosts of className whose level name equals floorName; an unknown class
        ' leaves the list empty, and that empty list is still passed to GetReabrInfo.
        Dim listGj As New List(Of HostRebarDataClass)
        Dim reList As New List(Of RebarDataClass)
        If HostRebarDic.ContainsKey(className) Then
            For Each oneHost In HostRebarDic(className)
                If oneHost.levl.Name = floorName Then
                    listGj.Add(oneHost)
                End If
            Next
        End If
        reList = BasePublicClass.GetReabrInfo(FuncIxreVik.PubModule.doc, listGj, False)
        Return reList
    End Function
    '导出汇总表
    Private Sub ExportHZExcel(doc As Document, styleList As Dictionary(Of String, List(Of String)), isid As Integer)
        ' Writes one summary sheet: a bold header row, then one row per group of rebars that share
        ' bitmap size, cut length and type, with totals filled in by ExportNewHZExcel.
        Dim fileName As String = Nothing
        Try

            Dim workbook As New HSSFWorkbook
            Progress.MarqueeProgress.Start()
            Progress.MarqueeProgress.SetTipInfo("正在导出数据，请稍等。")


            ' textStyle is for the header and bordertextStyle for body cells; both are centred,
            ' wrapped and thinly bordered, and differ only in font.
            Dim textStyle As HSSFCellStyle = workbook.CreateCellStyle
            textStyle.WrapText = True
            textStyle.VerticalAlignment = VerticalAlignment.Center
            textStyle.BorderBottom = BorderStyle.Thin
            textStyle.BorderLeft = BorderStyle.Thin
            textStyle.BorderRight = BorderStyle.Thin
            textStyle.BorderTop = BorderStyle.Thin
            textStyle.Alignment = HorizontalAlignment.Center
            Dim bordertextStyle As HSSFCellStyle = workbook.CreateCellStyle
            bordertextStyle.WrapText = True
            bordertextStyle.VerticalAlignment = VerticalAlignment.Center
            bordertextStyle.BorderBottom = BorderStyle.Thin
            bordertextStyle.BorderLeft = BorderStyle.Thin
            bordertextStyle.BorderRight = BorderStyle.Thin
            bordertextStyle.BorderTop = BorderStyle.Thin
            bordertextStyle.Alignment = HorizontalAlignment.Center
            Dim cellFont As IFont = workbook.CreateFont
            cellFont.FontName = "宋体"
            cellFont.FontHeightInPoints = 11
            bordertextStyle.SetFont(cellFont)

            Dim curSheet As HSSFSheet = workbook.CreateSheet("数据")
            Dim curRow As HSSFRow = curSheet.CreateRow(0)
            ' Row height is in twips, so 700 gives a 35-point header row.
            curRow.Height = 700

            ' Widths are 256 units per character, so column 2, which holds the shape picture, is
            ' 20 characters wide.
            curSheet.SetColumnWidth(0, 256 * 9)
            curSheet.SetColumnWidth(1, 256 * 9)
            curSheet.SetColumnWidth(2, 256 * 20)
            curSheet.SetColumnWidth(3, 256 * 15)
            curSheet.SetColumnWidth(4, 256 * 10)
            curSheet.SetColumnWidth(5, 256 * 14)
            curSheet.SetColumnWidth(6, 256 * 14)


            Dim Projectname As String = ""
            Dim imgxt As String = ""
            Dim imgCd As String = ""
            ' An empty settings dictionary, or a "lengchange" value containing "毫米", gives
            ' millimetre captions. A non-empty dictionary without "lengchange" throws
            ' KeyNotFoundException, which the Catch below shows.
            If PublicClass.RebarTableStteingDic.Count = 0 OrElse PublicClass.RebarTableStteingDic.Item("lengchange").Contains("毫米") Then
                imgxt = "钢筋简图(mm)"
                imgCd = "下料长度(mm)"
            Else
                imgxt = "钢筋简图(cm)"
                imgCd = "下料长度(cm)"
            End If
            Dim titleList As New List(Of String)
            titleList.Add("序号")
            titleList.Add("规格")
            titleList.Add(imgxt)
            titleList.Add(imgCd)
            titleList.Add("总根数")
            titleList.Add("总长度(m)")
            titleList.Add("总重(kg)")

            Dim headFont As IFont = workbook.CreateFont
            headFont.FontHeightInPoints = 11
            headFont.Boldweight = Short.MaxValue
            textStyle.SetFont(headFont)
            For i = 0 To titleList.Count - 1
                Dim cell As HSSFCell = curRow.CreateCell(i)
                cell.SetCellValue(titleList(i))
                cell.CellStyle = textStyle
            Next
            Dim isNull As Boolean = True


            Dim rowIndex As Integer = 0
            Dim listOfdati As New List(Of RebarDataClass)
            Dim newlistDataOfGJ As New Dictionary(Of RebarTableDataClass, List(Of RebarDataClass))
            ' Every class and level in HostRebarDic feeds the summary, not just the entries in
            ' styleList.
            For Each bst In RebarTableFrm.HostRebarDic
                listOfdati.AddRange(BasePublicClass.GetReabrInfo(doc, bst.Value, False))
            Next

            ' compare scans the existing keys and returns the one with equal RebarBmpw, RebarBmph,
            ' Rebarlength and RebarType, so, for example, two rebars of the same type cut at 3000
            ' end up in one list and in one sheet row.
            For Each ofilter As RebarDataClass In listOfdati
                Dim newrdc As New RebarTableDataClass
                newrdc.RebarBmpw = ofilter.RebarBmp.Width
                newrdc.Rebarlength = ofilter.RebarBmp.Height
                newrdc.Rebarlength = ofilter.RebarLen
                newrdc.RebarType = ofilter.RebarType
                newrdc.ImgTag = ofilter.ImgTag
                If compare(newlistDataOfGJ, newrdc) Is Nothing Then
                    newlistDataOfGJ.Add(newrdc, New List(Of RebarDataClass))
                    newlistDataOfGJ(newrdc).Add(ofilter)
                Else
                    newlistDataOfGJ(compare(newlistDataOfGJ, newrdc)).Add(ofilter)
                End If
            Next

            ' isNull turns False as soon as any group exists, so the workbook is saved even if
            ' every group has zero totals.
            If newlistDataOfGJ.Count = 0 Then
            Else
                isNull = False
            End If

            ' Names of all levels in the document, passed to the row writer together with the
            ' groups.
            Dim flist As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Level)).ToElements
            Dim newfloorList As New List(Of String)
            For row0 = 0 To flist.Count - 1
                newfloorList.Add(flist(row0).Name)
            Next
            ExportNewHZExcel(doc, bordertextStyle, curSheet, floorInfo, newlistDataOfGJ, workbook, rowIndex, titleList, newfloorList, isid)

            Progress.MarqueeProgress.close()

            If isNull Then
                MsgBox("当前表格无数据！", , "提示")
                Exit Sub
            End If

            Dim saveFile As New SaveFileDialog With {
                .Filter = "汇总表(*.xlsx)|*.xls",
                .Title = "汇总表",
                .FileName = "汇总表"
            }
            If saveFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            fileName = saveFile.FileName
            Dim fs As New FileStream(fileName, FileMode.Create)
            workbook.Write(fs)
            workbook.Close()
            fs.Close()

            MsgBox("导出成功！", , "提示")
            Exit Sub
        Catch ex As Exception
            ' The full exception text is shown first, then the "file in use" message if the
            ' failure came after the save dialog.
            MessageBox.Show(ex.ToString)
            If fileName IsNot Nothing Then
                MsgBox("文件正在被占用，请稍后再试！", , "提示")
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Linear search that returns the first key equal in all four fields, or Nothing when there is
    ''' none; the callers call it a second time to get the key, so each grouped rebar costs two
    ''' passes over the keys.
    ''' </summary>
    Public Function compare(NewlistData As Dictionary(Of RebarTableDataClass, List(Of RebarDataClass)), newrdc2 As RebarTableDataClass) As RebarTableDataClass
        For Each newrdc1 In NewlistData.Keys
            If newrdc1.RebarBmpw.Equals(newrdc2.RebarBmpw) Then
                If newrdc1.RebarBmph.Equals(newrdc2.RebarBmph) Then
                    If newrdc1.Rebarlength.Equals(newrdc2.Rebarlength) Then
                        If newrdc1.RebarType.Equals(newrdc2.RebarType) Then
                            Return newrdc1
                        End If
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function
    '导出领料表
    Private Sub ExportLLExcel(doc As Document, styleList As Dictionary(Of String, List(Of String)), isid As Integer)
        ' Builds a pick-list sheet: for each level, a merged level header row, then grouped rebar
        ' rows from ExportNewLLExcel, each followed by one sub-row per host category.
        Dim fileName As String = Nothing
        Try

            Dim workbook As New HSSFWorkbook
            Progress.MarqueeProgress.Start()
            Progress.MarqueeProgress.SetTipInfo("正在导出数据，请稍等。")


            Dim textStyle As HSSFCellStyle = workbook.CreateCellStyle
            textStyle.WrapText = True
            textStyle.VerticalAlignment = VerticalAlignment.Center
            textStyle.BorderBottom = BorderStyle.Thin
            textStyle.BorderLeft = BorderStyle.Thin
            textStyle.BorderRight = BorderStyle.Thin
            textStyle.BorderTop = BorderStyle.Thin
            textStyle.Alignment = HorizontalAlignment.Center
            Dim bordertextStyle As HSSFCellStyle = workbook.CreateCellStyle
            bordertextStyle.WrapText = True
            bordertextStyle.VerticalAlignment = VerticalAlignment.Center
            bordertextStyle.BorderBottom = BorderStyle.Thin
            bordertextStyle.BorderLeft = BorderStyle.Thin
            bordertextStyle.BorderRight = BorderStyle.Thin
            bordertextStyle.BorderTop = BorderStyle.Thin
            bordertextStyle.Alignment = HorizontalAlignment.Center
            bordertextStyle.VerticalAlignment = VerticalAlignment.Center
            Dim cellFont As IFont = workbook.CreateFont
            cellFont.FontName = "宋体"
            cellFont.FontHeightInPoints = 11
            bordertextStyle.SetFont(cellFont)

            Dim curSheet As HSSFSheet = workbook.CreateSheet("数据")
            Dim curRow As HSSFRow = curSheet.CreateRow(0)
            curRow.Height = 700

            curSheet.SetColumnWidth(0, 256 * 8)
            curSheet.SetColumnWidth(1, 256 * 8)
            curSheet.SetColumnWidth(2, 256 * 24)
            curSheet.SetColumnWidth(3, 256 * 20)
            curSheet.SetColumnWidth(4, 256 * 9)
            curSheet.SetColumnWidth(5, 256 * 12)
            curSheet.SetColumnWidth(6, 256 * 10)


            Dim Projectname As String = ""
            Dim imgxt As String = ""
            Dim imgCd As String = ""
            If PublicClass.RebarTableStteingDic.Count = 0 OrElse PublicClass.RebarTableStteingDic.Item("lengchange").Contains("毫米") Then
                imgxt = "钢筋简图(mm)"
                imgCd = "下料长度(mm)"
            Else
                imgxt = "钢筋简图(cm)"
                imgCd = "下料长度(cm)"
            End If
            Dim titleList As New List(Of String)
            titleList.Add("序号")
            titleList.Add("规格")
            titleList.Add(imgxt)
            titleList.Add(imgCd)
            titleList.Add("总根数")
            titleList.Add("总长度(m)")
            titleList.Add("总重(kg)")

            Dim headFont As IFont = workbook.CreateFont
            headFont.FontHeightInPoints = 11
            headFont.Boldweight = Short.MaxValue
            textStyle.SetFont(headFont)
            For i = 0 To titleList.Count - 1
                Dim cell As HSSFCell = curRow.CreateCell(i)
                cell.SetCellValue(titleList(i))
                cell.CellStyle = textStyle
            Next
            Dim isNull As Boolean = True


            ' rowIndex starts at 1 because the level header is written at rowIndex itself,
            ' directly under the caption row 0.
            Dim rowIndex As Integer = 1
            Dim newfloorList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Level)).ToElements
            For Each row0 In newfloorList

                Dim newlistDataOfGJ As New Dictionary(Of RebarTableDataClass, List(Of RebarDataClass))
                Dim listOfdati As New List(Of RebarDataClass)
                ' A class contributes to this level only if the dialog listed the level name under
                ' it and HostRebarDic has hosts of that class on the level.
                For Each ofki In styleList.Keys

                    If styleList(ofki).Contains(row0.Name) Then
                        Dim listOfFri As New List(Of HostRebarDataClass)
                        If RebarTableFrm.HostRebarDic.ContainsKey(ofki) Then
                            For Each oneHtst In RebarTableFrm.HostRebarDic(ofki)
                                If oneHtst.levl.Name = row0.Name Then
                                    listOfFri.Add(oneHtst)
                                End If
                            Next
                        End If

                        listOfdati.AddRange(BasePublicClass.GetReabrInfo(doc, listOfFri, False))
                    Else
                        Continue For
                    End If
                Next

                ' A level with no rebars gets no header row, and ExportNewLLExcel then returns at
                ' once, leaving rowIndex unchanged.
                If listOfdati.Count <> 0 Then
                    isNull = False
                    ' Header height 400 twips is 20 points; the level name goes in cell 0 of a
                    ' region merged across all caption columns, and every cell gets the bold
                    ' header style so the merged region is bordered.
                    curRow = curSheet.CreateRow(rowIndex + 0)
                    curRow.Height = 400
                    '绘制行头
                    curSheet.AddMergedRegion(New CellRangeAddress(rowIndex + 0, rowIndex + 0, 0, titleList.Count - 1))
                    For i = 0 To titleList.Count - 1
                        Dim cell As HSSFCell = curRow.CreateCell(i)
                        If i = 0 Then
                            cell.SetCellValue(row0.Name)
                        End If
                        cell.CellStyle = textStyle
                        cell.CellStyle.SetFont(headFont)
                    Next
                End If

                For Each ofilter As RebarDataClass In listOfdati


                    ' Groups are rebuilt for each level, so equal rebars on different levels
                    ' appear in different blocks; unlike ExportHZExcel, ImgTag is not copied into
                    ' the key.
                    Dim newrdc As New RebarTableDataClass

                    newrdc.RebarBmpw = ofilter.RebarBmp.Width
                    newrdc.Rebarlength = ofilter.RebarBmp.Height
                    newrdc.Rebarlength = ofilter.RebarLen '下料长度
                    newrdc.RebarType = ofilter.RebarType
                    If compare(newlistDataOfGJ, newrdc) Is Nothing Then
                        newlistDataOfGJ.Add(newrdc, New List(Of RebarDataClass))
                        newlistDataOfGJ(newrdc).Add(ofilter)
                    Else
                        newlistDataOfGJ(compare(newlistDataOfGJ, newrdc)).Add(ofilter)
                    End If

                Next
                ' rowIndex is passed ByRef and comes back pointing past the last sub-row, where
                ' the next level header is written.
                ExportNewLLExcel(doc, bordertextStyle, curSheet, floorInfo, newlistDataOfGJ, workbook, rowIndex, titleList)
            Next
            Progress.MarqueeProgress.close()

            If isNull Then
                MsgBox("当前表格无数据！", , "提示")
                Exit Sub
            End If

            Dim saveFile As New SaveFileDialog With {
                .Filter = "领料表(*.xlsx)|*.xls",
                .Title = "领料表",
                .FileName = "领料表"
            }
            If saveFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            fileName = saveFile.FileName
            Dim fs As New FileStream(fileName, FileMode.Create)
            workbook.Write(fs)
            workbook.Close()
            fs.Close()

            MsgBox("导出成功！", , "提示")
            Exit Sub
        Catch ex As Exception
            If fileName IsNot Nothing Then
                MsgBox("文件正在被占用，请稍后再试！", , "提示")
                Exit Sub
            End If
        End Try
    End Sub
    '更改平面视图
    Public Sub UpDateViewName(doc As Document, ByRef dicName As Dictionary(Of ElementId, String))
        ' Works in its own transaction, so it must be called while no other transaction on doc is
        ' open.
        Dim floorList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(ViewPlan)).OfCategory(BuiltInCategory.OST_Views).ToElements
        Dim ts As New Transaction(doc, "eventhing")
        ts.Start()
        For i = 0 To floorList.Count - 1
            ' Example: a view named "F1X下料表" with ID 12345 is renamed "12345备" and the pair
            ' (12345, "F1X下料表") is recorded in dicName; names stay unique because element IDs are
            ' unique.
            If floorList(i).Name.Contains("下料表") Then

                dicName.Add(floorList(i).Id, floorList(i).Name)
                floorList(i).Name = floorList(i).Id.ToString() & "备"
            End If
        Next
        ts.Commit()
    End Sub
    '需要新的表格（目前）
    Private Sub ExportNewExcel(curSheet As HSSFSheet, ProjectName As String, listData As List(Of RebarDataClass), ByRef workbook As HSSFWorkbook, ByRef rowIndex As Integer, titleList As List(Of String))

        ' Writes a floor block starting below rowIndex: a merged floor-label row, a merged row
        ' kept for the weight total, then one row per rebar. With rowIndex 0 and two rebars, it
        ' writes rows 1 to 4 and returns with rowIndex 4.
        If listData.Count = 0 Then
            Return
        End If
        Dim projrow As HSSFRow = curSheet.CreateRow(rowIndex + 1)
        curSheet.AddMergedRegion(New CellRangeAddress(rowIndex + 1, rowIndex + 1, 0, titleList.Count - 1))
        Dim cell As HSSFCell = projrow.CreateCell(0)
        cell.SetCellValue(ProjectName)
        rowIndex = rowIndex + 1
        ' This reserved row is only filled after the loop, because the total weight is known only
        ' once every rebar has been summed.
        projrow = curSheet.CreateRow(rowIndex + 1)
        curSheet.AddMergedRegion(New CellRangeAddress(rowIndex + 1, rowIndex + 1, 0, titleList.Count - 1))
        Dim totalNumber As Double = 0
        For Each oneItem As RebarDataClass In listData
            totalNumber = totalNumber + oneItem.Hjzl
            ' Each rebar row sits two below rowIndex, under the floor and weight rows, and is 25
            ' points high.
            Dim rebarRow As HSSFRow = curSheet.CreateRow(rowIndex + 2)
            rebarRow.Height = 500
            For i = 0 To titleList.Count - 1
                Dim strRebar As String
                If titleList(i).Contains("钢筋简图") Then
                    Dim newbmp As System.Drawing.Bitmap = oneItem.RebarBmp
                    Dim bt As Byte() = PublicClass.BitmapToByte(newbmp)
                    Dim pictureIdx As Integer = workbook.AddPicture(bt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim patriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    ' The anchor spans from column i, row rowIndex+2 to the next column and row,
                    ' so the image fills that one cell, offset 70 and 10 units from its top-left
                    ' corner.
                    Dim anchor As New HSSFClientAnchor(70, 10, 0, 0, i, rowIndex + 2, i + 1, rowIndex + 3)
                    Dim picture As HSSFPicture = patriarch.CreatePicture(anchor, pictureIdx)
                End If
                '处理简图修订
                If titleList(i).Contains("简图修订") Then
                    Dim newTx As System.Drawing.Bitmap = oneItem.Tx
                    Dim Txbt As Byte() = PublicClass.BitmapToByte(newTx)
                    Dim TxpictureIdx As Integer = workbook.AddPicture(Txbt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim Txpatriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    Dim Txanchor As New HSSFClientAnchor(70, 10, 0, 0, i, rowIndex + 2, i + 1, rowIndex + 3)
                    Dim Txpicture As HSSFPicture = Txpatriarch.CreatePicture(Txanchor, TxpictureIdx)
                End If

                ' The picture columns get text as well; a caption with no match in GetRebarValue
                ' gives an empty string.
                strRebar = GetRebarValue(titleList(i), oneItem)
                rebarRow.CreateCell(i).SetCellValue(strRebar)
            Next

            rowIndex = rowIndex + 1
        Next

        ' The total sums the raw Hjzl values and rounds only once at the end, unlike branch 4,
        ' which rounds each weight first.
        cell = projrow.CreateCell(0)
        cell.SetCellValue("构件重量(kg)：" & Math.Round(totalNumber, 3, MidpointRounding.AwayFromZero))
        ' Moves rowIndex from the last rebar row's predecessor to the last rebar row written, so
        ' the caller's next row at rowIndex+1 lands below it.
        rowIndex = rowIndex + 1
    End Sub
    Private Sub ExportNewHZExcel(doc As Document, style As HSSFCellStyle, curSheet As HSSFSheet, ProjectName As String, listData As Dictionary(Of RebarTableDataClass, List(Of RebarDataClass)), ByRef workbook As HSSFWorkbook, ByRef rowIndex As Integer, titleList As List(Of String), floornum As List(Of String), isid As Integer)

        If listData.Count = 0 Then
            Return
        End If
        ' First pass: numbers the groups 1, 2, 3… in key order and adds up count, length and
        ' weight into the key objects. Example: rebars with NumberL 4 and 6 and RebarLen 2000 give
        ' Totalnumber 10 and Totallength 20000, shown as "20.000" m.
        Dim index As Double = 1
        For Each dd In listData.Keys
            Dim newrdc As RebarTableDataClass
            newrdc = dd
            newrdc.Index = CInt(index)
            For Each oneData As RebarDataClass In listData(dd)
                newrdc.Totalnumber = newrdc.Totalnumber + oneData.NumberL
                newrdc.Totallength = newrdc.Totallength + oneData.RebarLen * oneData.NumberL
                newrdc.Totalweight = oneData.Hjzl + newrdc.Totalweight
            Next
            index = index + 1
        Next
        ' Second pass takes the i-th value list and the i-th key together, so both passes rely on
        ' the same dictionary order; the picture comes from the group's first rebar.
        For i = 0 To listData.Count - 1

            Dim dd = listData.Values(i)(0)


            '绘制行头
            Dim fRow As HSSFRow = curSheet.CreateRow(rowIndex + 1)
            ' Each group row goes one below rowIndex and is 35 points high.
            fRow.Height = 700

            For l = 0 To titleList.Count - 1
                Dim strRebar As String
                If titleList(l).Contains("钢筋简图") Then

                    Dim newbmp As System.Drawing.Bitmap = dd.RebarBmp
                    Dim bt As Byte() = PublicClass.BitmapToByte(dd.RebarBmp)
                    Dim pictureIdx As Integer = workbook.AddPicture(bt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim patriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    Dim anchor As New HSSFClientAnchor(70, 10, 0, 0, l, rowIndex + 1, l + 1, rowIndex + 2)
                    Dim picture As HSSFPicture = patriarch.CreatePicture(anchor, pictureIdx)
                End If
                '处理简图修订
                If titleList(l).Contains("简图修订") Then
                    Dim Txbt As Byte() = PublicClass.BitmapToByte(dd.Tx)
                    Dim TxpictureIdx As Integer = workbook.AddPicture(Txbt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim Txpatriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    Dim Txanchor As New HSSFClientAnchor(70, 10, 0, 0, l, rowIndex + 1, l + 1, rowIndex + 2)
                    Dim Txpicture As HSSFPicture = Txpatriarch.CreatePicture(Txanchor, TxpictureIdx)
                End If
                ' Cell text comes from the key object, which holds the totals set in the first
                ' pass.
                strRebar = GetHZRebarValue(titleList(l), listData.Keys(i))
                Dim newcell As ICell = fRow.CreateCell(l)
                newcell.SetCellValue(strRebar)
                newcell.CellStyle = style

            Next
            rowIndex = rowIndex + 1
        Next
    End Sub
    Private Sub ExportNewLLExcel(doc As Document, style As HSSFCellStyle, curSheet As HSSFSheet, ProjectName As String, listData As Dictionary(Of RebarTableDataClass, List(Of RebarDataClass)), ByRef workbook As HSSFWorkbook, ByRef rowIndex As Integer, titleList As List(Of String))

        If listData.Count = 0 Then
            Return
        End If
        ' beg holds the current group's serial number so the sub-rows under it can be numbered
        ' beg+0.1, beg+0.2.
        Dim index As Double = 1
        Dim beg As Double = 0
        For Each dd In listData.Keys
            Dim newrdc As RebarTableDataClass
            newrdc = dd
            newrdc.Index = CInt(index)
            For Each oneData As RebarDataClass In listData(dd)
                newrdc.Totalnumber = newrdc.Totalnumber + oneData.NumberL
                newrdc.Totallength = newrdc.Totallength + oneData.RebarLen * oneData.NumberL
                newrdc.Totalweight = oneData.Hjzl + newrdc.Totalweight
            Next
            index = index + 1
        Next
        ' Same two-pass layout as ExportNewHZExcel, but each group row is followed by category
        ' sub-rows written through loadtext.
        For i = 0 To listData.Count - 1
            Dim dd = listData.Values(i)(0)

            '绘制行头
            Dim fRow As HSSFRow = curSheet.CreateRow(rowIndex + 1)
            fRow.Height = 700


            For l = 0 To titleList.Count - 1
                Dim strRebar As String
                If titleList(l).Contains("钢筋简图") Then

                    Dim newbmp As System.Drawing.Bitmap = dd.RebarBmp
                    Dim bt As Byte() = PublicClass.BitmapToByte(newbmp)
                    Dim pictureIdx As Integer = workbook.AddPicture(bt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim patriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    Dim anchor As New HSSFClientAnchor(70, 10, 0, 0, l, rowIndex + 1, l + 1, rowIndex + 2)
                    Dim picture As HSSFPicture = patriarch.CreatePicture(anchor, pictureIdx)
                End If
                '处理简图修订
                If titleList(l).Contains("简图修订") Then
                    Dim Txbt As Byte() = PublicClass.BitmapToByte(dd.Tx)
                    Dim TxpictureIdx As Integer = workbook.AddPicture(Txbt, NPOI.SS.UserModel.PictureType.JPEG)
                    Dim Txpatriarch As HSSFPatriarch = curSheet.CreateDrawingPatriarch()
                    Dim Txanchor As New HSSFClientAnchor(70, 10, 0, 0, l, rowIndex + 1, l + 1, rowIndex + 2)
                    Dim Txpicture As HSSFPicture = Txpatriarch.CreatePicture(Txanchor, TxpictureIdx)
                End If
                strRebar = GetHZRebarValue(titleList(l), listData.Keys(i))
                Dim newcell As ICell = fRow.CreateCell(l)
                newcell.SetCellValue(strRebar)
                newcell.CellStyle = style
                ' Column 0 must be the "序号" caption, because its text is parsed with CDbl; a
                ' non-numeric first column throws.
                If l = 0 Then
                    beg = CDbl(strRebar)
                End If
            Next
            Dim NumberJ As Integer = 0
            Dim listloadtext As New List(Of RebarDataClass3)
            Dim adddata As New RebarDataClass3
            ' Sums NumberL per host category using the host of each rebar's first ID. Every
            ' rebar's "name(count)" label, such as "KL1(4)", is added before the category check,
            ' so rebars on other categories still appear in the sub-row text.
            For Each yd As RebarDataClass In listData.Values(i)
                adddata.GJBH.Add(yd.GJBH & "(" & yd.NumberL.ToString() & ")")
                adddata.Host.Add(yd.Host)
                ' RebarIdList must hold at least one ID and doc must contain that rebar and its
                ' host.
                Dim rb As Rebar = doc.GetElement(yd.RebarIdList(0))
                Dim host As Element = doc.GetElement(rb.GetHostId)

                ' The category's integer ID is matched against the built-in category values;
                ' framing, foundation, column, wall and floor hosts feed the five counters, and
                ' any other category skips to the next rebar.
                Select Case host.Category.Id.IntegerValue
                    Case BuiltInCategory.OST_StructuralFraming
                        adddata.NumbeL = adddata.NumbeL + yd.NumberL
                        Exit Select
                    Case BuiltInCategory.OST_StructuralFoundation
                        adddata.NumberJ = adddata.NumberJ + yd.NumberL
                        Exit Select
                    Case BuiltInCategory.OST_StructuralColumns
                        adddata.NumberZ = adddata.NumberZ + yd.NumberL
                        Exit Select
                    Case BuiltInCategory.OST_Walls
                        adddata.NumberQ = adddata.NumberQ + yd.NumberL
                        Exit Select
                    Case BuiltInCategory.OST_Floors
                        adddata.NumberB = adddata.NumberB + yd.NumberL
                        Exit Select
                    Case Else
                        Continue For
                End Select
            Next
            ' When no host fell into a known category, no sub-row is written.
            If adddata.NumberB = 0 And adddata.NumberQ = 0 And adddata.NumberZ = 0 And adddata.NumbeL = 0 And adddata.NumberJ = 0 Then
            Else
                ' Sub-rows are written in a fixed order (columns, beams, walls, floors, then
                ' foundations under "其他"), and each call advances rowIndex by one.
                If adddata.NumberZ <> 0 Then
                    loadtext(curSheet, rowIndex, adddata, style, adddata.NumberZ, "柱", beg)
                End If
                If adddata.NumbeL <> 0 Then
                    loadtext(curSheet, rowIndex, adddata, style, adddata.NumbeL, "梁", beg)
                End If
                If adddata.NumberQ <> 0 Then
                    loadtext(curSheet, rowIndex, adddata, style, adddata.NumberQ, "墙", beg)
                End If
                If adddata.NumberB <> 0 Then
                    loadtext(curSheet, rowIndex, adddata, style, adddata.NumberB, "板", beg)
                End If
                If adddata.NumberJ <> 0 Then
                    loadtext(curSheet, rowIndex, adddata, style, adddata.NumberJ, "其他", beg)
                End If
            End If
            ' After the sub-rows, rowIndex points at the last row written for this group, so the
            ' next group row goes directly below.
            rowIndex = rowIndex + 1
        Next

        ' Moves past the last row so the caller's next level header, written at rowIndex itself,
        ' does not overwrite it.
        rowIndex = rowIndex + 1
    End Sub
    ''' <summary>
    ''' Writes one category sub-row two below rowIndex: column 0 gets the running number, column 1
    ''' the category label, merged columns 2 to 3 the joined host labels and column 4 the count. At
    ''' most five calls per group means at most five steps of 0.1, so a group numbered 3 gets
    ''' sub-rows 3.1 up to about 3.5 and never reaches 4.
    ''' </summary>
    Private Sub loadtext(curSheet As HSSFSheet, ByRef rowIndex As Integer, adddata As RebarDataClass3, style As HSSFCellStyle, NumberL As Integer, key As String, ByRef num As Double)
        Dim bhText As String = Nothing
        Dim jsonColumnRow As HSSFRow = curSheet.CreateRow(rowIndex + 2)
        ' Columns 2 and 3 are merged so the comma-joined list, for example "KL1(4),KL2(2)", has
        ' room to wrap.
        curSheet.AddMergedRegion(New CellRangeAddress(rowIndex + 2, rowIndex + 2, 2, 3))
        For i = 0 To adddata.GJBH.Count - 1
            If i = 0 Then
                bhText = bhText & adddata.GJBH(i)
            Else
                bhText = bhText & "," & adddata.GJBH(i)
            End If
        Next
        jsonColumnRow.Height = 700
        ' Cells 3, 5 and 6 are created empty so the border style covers the whole row.
        For i = 0 To 6
            Dim cell As ICell = jsonColumnRow.CreateCell(i)
            If i = 0 Then
                ' num is ByRef, so successive calls for the same group keep increasing the
                ' caller's beg.
                num = num + 0.1
                cell.SetCellValue(num.ToString)
            ElseIf i = 1 Then


                cell.SetCellValue(key)
            ElseIf i = 2 Then
                cell.SetCellValue(bhText)
            ElseIf i = 4 Then

                cell.SetCellValue(NumberL.ToString)
            End If
            cell.CellStyle = style
        Next
        ' Keeps the caller's rowIndex pointing at this sub-row, so the next call writes below it.
        rowIndex = rowIndex + 1
        bhText = bhText & vbLf
    End Sub
    '创建新的平面视图
    Private Function CreateView(doc As Document, newlevel As Level, ts As Transaction, sheetName As String)
        ' Makes one floor plan on newlevel for every view family type named "楼层平面", gives it
        ' sheetName, and returns the new view IDs. The name must not belong to another view, which
        ' is why UpDateViewName renames older ones first.
        Dim newView As ViewPlan = Nothing
        Dim listOfNewId As New List(Of ElementId)
        Dim flist As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType)).ToList()
        For Each row In flist
            If row.Name = "楼层平面" Then
                Try
                    ' Creation and naming share one transaction; on failure the message is shown
                    ' and the transaction rolled back, but the loop then continues with newView as
                    ' left by the failed attempt.
                    ts.Start()
                    newView = Autodesk.Revit.DB.ViewPlan.Create(doc, row.Id, newlevel.Id)
                    newView.Name = sheetName
                    ts.Commit()
                Catch ex As Exception
                    MsgBox(ex.Message.ToString, , "提示")
                    ts.RollBack()
                End Try

                ts.Start()
                Dim listOfHide As New List(Of ElementId)
                ' A collector scoped to the new view returns what is visible in it; hiding
                ' everything that can be hidden leaves an empty view for the detail lines and text
                ' notes drawn later.
                Dim ListId As List(Of ElementId) = (New FilteredElementCollector(doc, newView.Id)).ToElementIds
                For Each row1 In ListId
                    Dim row2 = doc.GetElement(row1)
                    If row2.CanBeHidden(newView) Then
                        listOfHide.Add(row1)
                    End If
                Next
                newView.HideElements(listOfHide)
                ts.Commit()
                listOfNewId.Add(newView.Id)
            Else
                Continue For
            End If
        Next
        Return listOfNewId
    End Function
    '在新的视图中添加表格。
    Public Sub JudgeTable(listData As List(Of RebarDataClass), doc As Document, tableTitle As String, newViewId As List(Of ElementId), titleList As List(Of String))
        '首先找到原点
        Dim listOfView As New List(Of View)
        ' Resolves every given view, but only the first is drawn into, so newViewId must not be
        ' empty.
        For Each row As ElementId In newViewId
            Dim newView As View = doc.GetElement(row)
            listOfView.Add(newView)
        Next

        Dim listCount As Integer = listOfView.Count
        '下面利用X,y,z的偏移来绘制新的表格。
        Dim oriPt As New XYZ(0, 0, 0)

        Dim number As Integer = listData.Count

        Dim listOfData200 As New List(Of RebarDataClass)
        Dim listOfData250 As New List(Of RebarDataClass)
        Dim listOfData300 As New List(Of RebarDataClass)
        Dim listTextType As New List(Of TextNoteType)
        Dim addts As New Transaction(doc, "everyThing")
        ' TextNoteTypes are picked by position in the collector, so the document needs at least
        ' three of them here (four in DrawTable). Their size, background and width-scale
        ' parameters are changed in place, which also changes every other note that uses these
        ' types.
        Dim textType0 As TextNoteType = (New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToList()(0)
        addts.Start()
        If textType0.get_Parameter(BuiltInParameter.TEXT_BACKGROUND) IsNot Nothing Then
            textType0.get_Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
        End If
        If textType0.get_Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
            textType0.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(0.025) '字体直接设置为2.5；
        End If
        If textType0.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALE) IsNot Nothing Then
            textType0.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(0)
        End If
        Dim textType1 As TextNoteType = (New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToList()(2)
        If textType1.get_Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
            textType1.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(0.015)
        End If
        Dim textType2 As TextNoteType = (New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToList()(1)
        If textType2.get_Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
            textType2.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(0.02)
        End If
        addts.Commit()
        ' Order matters to DrawTable: slot 0 (size 0.025) is for the table title, slot 1 (0.015)
        ' for cell values and slot 2 (0.02) for column captions.
        listTextType.Add(textType0)
        listTextType.Add(textType1)
        listTextType.Add(textType2)
        ' The table always starts at the origin of the view.
        DrawTable(oriPt.X, oriPt.Y, listData, doc, listOfView(0), tableTitle, listTextType, titleList)
    End Sub
    Private Sub DrawTable(x As Double, y As Double, reabrInfo As List(Of RebarDataClass), doc As Document, drawView As View, tableTitle As String, textTypeList As List(Of TextNoteType), titleList As List(Of String))
        ' Columns are 25 units wide and rows 7 high, with a title row and a caption row above the
        ' data. Example: 8 captions and 3 rebars give a table 200 wide and (3 + 2) × 7 = 35 high.
        Dim width As Integer = 25 * titleList.Count
        Dim heightrow As Integer = 7
        Dim widthcol As Integer = 25
        Dim number As Integer = reabrInfo.Count
        Dim heightCol As Integer = (number + 2) * heightrow
        ' Corner points for the four outer lines: top edge, line under the title row, right edge
        ' and left edge; the bottom edge is drawn as the line of the last data row.
        Dim oriPt1 As New XYZ(x, y, 0)
        Dim oriPt2 As New XYZ(x + width, y, 0)
        Dim oriPt3 As New XYZ(x, y - heightrow, 0)
        Dim oriPt4 As New XYZ(x + width, y - heightrow, 0)
        Dim oriPt5 As New XYZ(x + width, y, 0)
        Dim oriPt6 As New XYZ(x + width, y - heightCol, 0)
        Dim oriPt7 As New XYZ(x, y, 0)
        Dim oriPt8 As New XYZ(x, y - heightCol, 0)

        Dim ts As New Transaction(doc, "everything")
        ts.Start()

        '先生成竖向的线条
        For i = 0 To titleList.Count - 2
            ' Column separators start under the title row, so the title spans the full width.
            Dim pt3 As New XYZ(x + widthcol * (i + 1), y - heightrow, 0)
            Dim pt4 As New XYZ(x + widthcol * (i + 1), y - heightCol, 0)

            doc.Create.NewDetailCurve(drawView, Line.CreateBound(pt3, pt4))
        Next

        ' Line between the caption row and the first data row, at twice the row height.
        Dim pt5 As New XYZ(x, y - heightrow * 2, 0)
        Dim pt6 As New XYZ(x + width, y - heightrow * 2, 0)

        doc.Create.NewDetailCurve(drawView, Line.CreateBound(pt5, pt6))
        '绘制中间的简图修订（单行）
        For i = 0 To reabrInfo.Count - 1
            ' The line under data row i lies at y − 7 × (i + 3). When the next row has the same
            ' GJBH, the part from x+25 to x+50 is left out, so the second column shows one tall
            ' cell for the whole run; this assumes "构件名称" is the second caption.
            If i <> reabrInfo.Count - 1 AndAlso reabrInfo.Item(i).GJBH = reabrInfo.Item(i + 1).GJBH Then

                Dim newptemt1 As New XYZ(x, y - heightrow * (i + 3), 0)
                Dim newptemt2 As New XYZ(x + 25, y - heightrow * (i + 3), 0)
                doc.Create.NewDetailCurve(drawView, Line.CreateBound(newptemt1, newptemt2))
                newptemt1 = New XYZ(x + 50, y - heightrow * (i + 3), 0)
                newptemt2 = New XYZ(x + width, y - heightrow * (i + 3), 0)
                doc.Create.NewDetailCurve(drawView, Line.CreateBound(newptemt1, newptemt2))
            Else
                Dim newptemt1 As New XYZ(x, y - heightrow * (i + 3), 0)
                Dim newptemt2 As New XYZ(x + width, y - heightrow * (i + 3), 0)
                doc.Create.NewDetailCurve(drawView, Line.CreateBound(newptemt1, newptemt2))
            End If
        Next
        doc.Create.NewDetailCurve(drawView, Line.CreateBound(oriPt1, oriPt2))
        doc.Create.NewDetailCurve(drawView, Line.CreateBound(oriPt3, oriPt4))
        doc.Create.NewDetailCurve(drawView, Line.CreateBound(oriPt5, oriPt6))
        doc.Create.NewDetailCurve(drawView, Line.CreateBound(oriPt7, oriPt8))
        '绘制竖向的文字。
        Dim newptemt As New XYZ(x + Math.Abs(width / 2), y - heightrow, 0)
        ' The title is centred in the full width at the title row's bottom line, using text type
        ' slot 0.
        Dim noteText As String = tableTitle
        RevitLib.CreateDetailElement.NewTextNote(doc, drawView, textTypeList(0), newptemt, Math.PI, noteText.Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, noteText)
        '创建标题。

        For i = 0 To titleList.Count - 1
            ' Captions are centred in each column at 1.8 row heights below the top.
            Dim newptemt1 As New XYZ(x + widthcol * i + widthcol / 2, y - heightrow * 1.8, 0)
            Dim newptemt2 As String = titleList(i)
            RevitLib.CreateDetailElement.NewTextNote(doc, drawView, textTypeList(2), newptemt1, Math.PI, newptemt2.Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, newptemt2)
        Next

        '预先设置好下料长度
        Dim roundType As String = "四舍五入"
        ' Defaults used when the table settings lack these keys; all four values go straight to
        ' GetDrawbmp.
        Dim imgCdDW As String = "50毫米"
        Dim imgxtdw As String = "毫米单位"
        Dim isHave As String = "0"
        If PublicClass.RebarTableStteingDic.ContainsKey("imgqz") Then
            roundType = PublicClass.RebarTableStteingDic.Item("imgqz")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("Imglengdw") Then
            imgCdDW = PublicClass.RebarTableStteingDic.Item("Imglengdw")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
            imgxtdw = PublicClass.RebarTableStteingDic.Item("lengchange")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("jtcc") Then
            isHave = PublicClass.RebarTableStteingDic.Item("jtcc")
        End If
        ' A fourth text type, sized 0.01, is used for the dimension text inside shape drawings and
        ' revision sketches.
        Dim textType As TextNoteType = (New FilteredElementCollector(doc)).OfClass(GetType(TextNoteType)).ToList()(3)
        If textType.get_Parameter(BuiltInParameter.TEXT_BACKGROUND) IsNot Nothing Then
            textType.get_Parameter(BuiltInParameter.TEXT_BACKGROUND).Set(1)
        End If
        If textType.get_Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then
            textType.get_Parameter(BuiltInParameter.TEXT_SIZE).Set(0.01)
        End If
        If textType.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALE) IsNot Nothing Then
            textType.get_Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(0)
        End If
        ' oldheight is where the last "构件名称" text run ended; starting at 2.8 row heights puts it
        ' in the middle of the first data row.
        Dim oldheight As Double = y - heightrow * 2.8
        For i = 0 To reabrInfo.Count - 1
            Dim index As String = reabrInfo(i).REbarID
            ' The first rebar ID of each row is drawn as the shape, so RebarIdList must not be
            ' empty.
            Dim oneRebar As Rebar = doc.GetElement(reabrInfo(i).RebarIdList(0))
            Dim drawObj As New DrawGJShapeClass
            Dim Widthbmp As Integer = 1
            For j = 0 To titleList.Count - 1
                If titleList(j).Contains("钢筋简图") Then
                    Dim newptemt1 As New XYZ
                    ' "箍筋" rows are drawn with a different offset inside the cell than other
                    ' styles, so their shape sits further right and lower.
                    If reabrInfo(i).RebarStyle <> "箍筋" Then
                        newptemt1 = New XYZ(x + widthcol * j + (widthcol / 8), y - heightrow * 3 - (heightrow / 2) - (heightrow * (i - 1)), 0)
                    Else
                        newptemt1 = New XYZ(x + widthcol * j + (widthcol / 3), y - heightrow * 3 - (heightrow / 3 * 2) - (heightrow * (i - 1)), 0)
                    End If
                    drawObj.GetDrawbmp(oneRebar, newptemt1, doc, drawView, roundType, imgCdDW, imgxtdw, isHave, textType, Widthbmp)
                ElseIf titleList(j).Contains("简图修订") Then
                    '处理简图修订
                    Dim newptemt1 As New XYZ(x + widthcol * j + 500 / 304.8, y - heightrow * 3 - heightrow * i + 700 / 304.8, 0)
                    ' The revision sketch is rebuilt as lines, arcs and text from ThNumber by
                    ' ImgPublicClass.GetBitMapInfo, scaled back by xScale and converted from
                    ' millimetres to feet by dividing by 304.8.
                    Dim bmpValue As New CadLib.MBRVar
                    Dim pL As LineShape() = Nothing
                    Dim pDivideLine As LineShape() = Nothing
                    Dim pArc As ArcShape() = Nothing
                    Dim pdivideArc As ArcShape() = Nothing
                    Dim pCenter As CadLib.PointDouble() = Nothing
                    Dim pTextVar() As String = Nothing
                    Dim xScale As Double = 1
                    ImgPublicClass.GetBitMapInfo(reabrInfo(i).ThNumber, False, 6.5 * 1000, 1.3 * 1000, bmpValue, pL, pDivideLine, pArc, pdivideArc, pCenter, pTextVar, xScale)
                    Dim listReturngeo As New List(Of ElementId)
                    Dim minX As Double = 0
                    Dim minY As Double = 0
                    ' minX and minY take the smallest start point of the lines only; the whole
                    ' sketch is later shifted so that corner lands at newptemt1.
                    If pL IsNot Nothing Then
                        minX = pL(0).Pt1.X
                        minY = pL(0).Pt1.Y
                        For Each row In pL
                            If minX > row.Pt1.X Then
                                minX = row.Pt1.X
                            End If
                            If minY > row.Pt1.Y Then
                                minY = row.Pt1.Y
                            End If
                            Dim newptl1 As New XYZ(row.Pt1.X / xScale / 304.8, row.Pt1.Y / xScale / 304.8, 0)
                            Dim newptl2 As New XYZ(row.pt2.X / xScale / 304.8, row.pt2.Y / xScale / 304.8, 0)
                            listReturngeo.Add(doc.Create.NewDetailCurve(drawView, Line.CreateBound(newptl1, newptl2)).Id)
                        Next
                    End If
                    If pArc IsNot Nothing Then
                        For Each row2 In pArc
                            ' Angles are mirrored with 360 − angle and passed end-first, so the
                            ' arc runs counter-clockwise from the mirrored end to the mirrored
                            ' start; degrees become radians with × π / 180.
                            Dim EndAngle As Double = 360 - row2.EndAngle
                            Dim StartAngle As Double = 360 - row2.StartAngle
                            Dim CenterPt As CadLib.PointDouble = row2.OriginPt
                            Dim Centerptl As New XYZ(CenterPt.X / xScale / 304.8, CenterPt.Y / xScale / 304.8, 0)
                            Dim newArc As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(Centerptl, row2.Radius / xScale / 304.8, EndAngle / 180.0 * Math.PI, StartAngle / 180.0 * Math.PI, XYZ.BasisX, XYZ.BasisY)
                            listReturngeo.Add(doc.Create.NewDetailCurve(drawView, newArc).Id)
                        Next

                    End If

                    ' Labels are only added when some geometry was drawn.
                    If listReturngeo.Count > 0 Then
                        Dim ds As New DataSet
                        ' Parameter values for this table row come from gj_dg_item_param rows
                        ' whose pid equals TableId; duplicate names keep the first value.
                        Dim sql As String = "select * from gj_dg_item_param where pid=?"
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(reabrInfo(i).TableId, Nothing, Nothing, Nothing)
                        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(sql, ds, "")
                        Dim Div As New Dictionary(Of String, String)
                        For k = 0 To ds.Tables(0).Rows.Count - 1
                            Dim newValue As String = ds.Tables(0).Rows(k)("value")
                            Dim newName As String = ds.Tables(0).Rows(k)("name").ToString
                            If Not Div.ContainsKey(newName) Then
                                Div.Add(newName, newValue)
                            End If
                        Next

                        ' Each centre point gets the parameter value named by the matching
                        ' pTextVar entry, or 0 when the name is missing. Assigning the stored text
                        ' to a Double throws if it is not numeric.
                        If Not pCenter Is Nothing Then
                            For k = 0 To pCenter.Length - 1
                                Dim CenterPt As CadLib.PointDouble = pCenter(k)
                                Dim newValue As Double = 0
                                If Div.ContainsKey(pTextVar(k)) Then
                                    newValue = Div(pTextVar(k))
                                End If
                                Dim newCenterPt As New XYZ(CenterPt.X / xScale / 304.8 + 1, CenterPt.Y / xScale / 304.8 - 1, 0)

                                ' The note is made at the origin and then moved to its centre
                                ' point offset by (1, −1), and kept in listReturngeo so the final
                                ' move shifts it with the sketch.
                                Dim textNoteElem As Element = RevitLib.CreateDetailElement.NewTextNote(doc, drawView, textType, New XYZ(0, 0, 0), Math.PI, newValue.ToString.Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, newValue)
                                If textNoteElem IsNot Nothing Then
                                    listReturngeo.Add(textNoteElem.Id) '加入内容
                                    ElementTransformUtils.MoveElement(doc, textNoteElem.Id, New XYZ(newCenterPt.X - 0, newCenterPt.Y - 0, 0))
                                End If
                            Next

                        End If
                        ' One move places lines, arcs and labels together, keeping their relative
                        ' positions.
                        ElementTransformUtils.MoveElements(doc, listReturngeo, New XYZ(newptemt1.X - minX / xScale / 304.8, newptemt1.Y - minY / xScale / 304.8, 0))
                    End If
                ElseIf titleList(j).Contains("构件名称") Then

                    ' Within a run of rows with the same GJBH, only the last row writes the name,
                    ' at the midpoint between oldheight and this row. Example: rows 0 and 1 share
                    ' a name, so the text sits at y − 23.1, between the centres of rows 0 and 1,
                    ' and oldheight moves to y − 33.6.
                    If i <> reabrInfo.Count - 1 AndAlso reabrInfo(i).GJBH = reabrInfo(i + 1).GJBH Then
                        Continue For
                    Else
                        Dim newPt As New XYZ(x + widthcol * j + widthcol / 2, (oldheight + (y - heightrow * 2.8 - heightrow * i)) / 2, 0)
                        Dim newptemt2 As String = ""
                        newptemt2 = PublicClass.GetRebarValue(titleList(j), reabrInfo(i))
                        If titleList(j).Contains("下料长度") Then
                            newptemt2 = reabrInfo(i).RebarLen
                        End If
                        RevitLib.CreateDetailElement.NewTextNote(doc, drawView, textTypeList(1), newPt, Math.PI, newptemt2.Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, newptemt2)
                        oldheight = y - heightrow * 2.8 - (heightrow * (i + 1))
                    End If
                Else
                    ' All other captions put their text in the centre of row i at y − 19.6 − 7i;
                    ' any caption containing "下料长度" shows RebarLen instead of the looked-up value.
                    Dim newPt As New XYZ(x + widthcol * j + widthcol / 2, y - heightrow * 2.8 - heightrow * i, 0)
                    Dim newptemt2 As String = ""
                    newptemt2 = PublicClass.GetRebarValue(titleList(j), reabrInfo(i))
                    If titleList(j).Contains("下料长度") Then
                        newptemt2 = reabrInfo(i).RebarLen
                    End If
                    RevitLib.CreateDetailElement.NewTextNote(doc, drawView, textTypeList(1), newPt, Math.PI, newptemt2.Length * 0.007, Autodesk.Revit.DB.TextAlignFlags.TEF_ALIGN_CENTER, newptemt2)
                End If
            Next
        Next

        ' The whole table is drawn in one transaction, committed only after every row is written.
        ts.Commit()
    End Sub
    '获取钢筋值
    Private Function GetRebarValue(titleValue As String, bmpGet As RebarDataClass) As String
        ' Matches the exact caption text, so a renamed grid caption gives an empty cell.
        Dim newStr As String = ""

        Select Case titleValue
            Case "序号"
                newStr = bmpGet.Index
            Case "构件名称"
                newStr = bmpGet.GJBH
            Case "构件标记"
                newStr = bmpGet.TagName
            Case "钢筋编号"
                newStr = bmpGet.REbarID
            Case "规格"
                newStr = bmpGet.RebarType
            Case "钢筋归类"
                newStr = bmpGet.RebarStyle
            Case "根数"
                newStr = bmpGet.NumberL
            Case "单重(kg)"
                newStr = bmpGet.Dgzl
            Case "总重(Kg)"
                newStr = bmpGet.Hjzl
            Case "备注"
                newStr = bmpGet.Remark
            Case "图形参数"
                newStr = bmpGet.ImgTag
        End Select
        ' Checked after the Select, so any caption containing "下料长度", such as "下料长度(mm)", gets
        ' RebarLen whatever its unit suffix.
        If titleValue.Contains("下料长度") Then
            newStr = bmpGet.RebarLen
        End If
        Return newStr
    End Function
    '获取汇总钢筋值
    Private Function GetHZRebarValue(titleValue As String, bmpGet As RebarTableDataClass) As String
        ' Maps summary captions to the totals set by ExportNewHZExcel or ExportNewLLExcel;
        ' captions with no match give "".
        Dim newStr As String = ""
        Select Case titleValue
            Case "序号"
                newStr = bmpGet.Index
            Case "规格"
                newStr = bmpGet.RebarType
            Case "总根数"
                newStr = bmpGet.Totalnumber
            Case "总重(kg)"
                newStr = bmpGet.Totalweight
            Case "图形参数"
                newStr = bmpGet.ImgTag
            ' Totallength is in the table's length unit, so it is divided by 1000 for millimetres
            ' or by 100 for centimetres to give metres with three decimals; 20000 mm becomes
            ' "20.000". The same settings-key rule as the header captions applies.
            Case "总长度(m)"
                If PublicClass.RebarTableStteingDic.Count = 0 OrElse PublicClass.RebarTableStteingDic.Item("lengchange").Contains("毫米") Then
                    newStr = (bmpGet.Totallength / 1000).ToString("f3")
                Else
                    newStr = (bmpGet.Totallength / 100).ToString("f3")
                End If
        End Select
        If titleValue.Contains("下料长度") Then
            newStr = bmpGet.Rebarlength
        End If
        Return newStr
    End Function
    ''' <summary>
    ''' Revit uses this name to identify the handler, for example in error reports about the
    ''' external event.
    ''' </summary>
    Public Function GetName() As String _
     Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function


End Class
