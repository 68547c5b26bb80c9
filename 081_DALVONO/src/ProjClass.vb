' Manages a project kept as a SQL Server Compact .sdf database plus CAD layer files in the same
' folder. It handles choosing, creating, opening and copying a project, registering it in
' sys_project, and loading its layers and their styles into the CAD engine. BeginForm shows the
' start dialog and calls OpenProj or NewProj; NewProj copies template files and then calls
' OpenProj with IsNew set. OpenProj logs the shared DbClass into the project file, sets
' PubProc.ProjectPath, loads paper layers through OpenLayer and drawing layers through
' OpenCadLayer, then sets up MainForm. Every query shares dbData.SqlParameters, so each one clears
' the list and adds values in the order of its "?" placeholders.
Imports System.Data.SqlServerCe
Imports CadLib
Imports SqlDB
Imports System.IO
Imports CADIntoLib
''' <summary>
''' BeginForm assigns CadObj and dbData, and every instance method below uses them, so they must be
''' set before NewProj, OpenProj or SaveAs runs.
''' </summary>
Public Class ProjClass '工程类有新建打开另存为等操作
    Public dbData As DbClass
    Public CadObj As CadCore
    ''' <summary>
    ''' Returns False only when the start dialog is cancelled. reValue 1 opens the chosen file, 2
    ''' creates a new project, and 3 logs dbData into sourprojPath. When an open or a create fails,
    ''' the method calls itself with the form's CadObj and dbData, so the dialog reappears until
    ''' something succeeds or the user cancels. Any other reValue returns True and does nothing.
    ''' </summary>
    Public Function BeginForm(ByVal outCadObj As CadCore, ByVal outdbdata As DbClass, ByVal sourprojPath As String) As Boolean
        CadObj = outCadObj
        dbData = outdbdata
        Dim freset As New FormBegin
        freset.CadObj = CadObj
        freset.dbData = dbData
        If freset.ShowDialog() = DialogResult.Cancel Then
            Return False
        End If
        If freset.reValue = 1 Then
            If Not OpenProj(freset.projpathName) Then
                Return BeginForm(freset.CadObj, freset.dbData, sourprojPath)
            End If
        ElseIf freset.reValue = 2 Then
            If Not NewProj() Then
                Return BeginForm(freset.CadObj, freset.dbData, sourprojPath)
            End If
        ElseIf freset.reValue = 3 Then
            ' This branch skips OpenProj, so sys_project is not updated and no layers are loaded
            ' here.
            dbData.DbLogin(sourprojPath, "<DB_PASSWORD>")
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each project gets its own folder under the chosen directory. Picking "D:\Project\Bridge.sdf"
    ''' gives projName "Bridge" and ProjectPath "D:\Project\Bridge". The main file then becomes
    ''' "D:\Project\Bridge\Bridge.sdf". Returns False on cancel or when that folder already exists.
    ''' </summary>
    Public Function NewProj() As Boolean  '新建工程
        Dim ProjSaveFileDialog As New SaveFileDialog
        If Not Directory.Exists(Application.StartupPath & "\Project") Then
            Directory.CreateDirectory(Application.StartupPath & "\Project")
        End If
        ProjSaveFileDialog.InitialDirectory = Application.StartupPath & "\Project"
        ProjSaveFileDialog.Filter = "算量文件(*.sdf)|*.sdf"
        ProjSaveFileDialog.DefaultExt = "sdf"
        ProjSaveFileDialog.Title = "新建工程"
        If ProjSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
        Dim pathName As String = ProjSaveFileDialog.FileName
        ' Replace removes every ".sdf" in the file name, not only a trailing one.
        Dim projName As String = pathName.Substring(pathName.LastIndexOfAny("\/".ToCharArray()) + 1).Replace(".sdf", "")
        PubProc.ProjectPath = ProjSaveFileDialog.FileName.Replace(".sdf", "")

        If Directory.Exists(PubProc.ProjectPath) Then
            MsgBox("算量文件已存在，不能新建")
            Return False
        End If
        ' The existence check above keeps these File.Copy calls from reaching a target that
        ' already exists, since they do not overwrite.
        CopyProjInfo(PubProc.SysPath & "\data\default\", PubProc.ProjectPath, projName)
        Return OpenProj(PubProc.ProjectPath & "\" & projName & ".sdf", True)
    End Function
    ''' <summary>
    ''' MainDB.sdf is renamed after the project, but the CadEmpty files keep their names, because
    ''' OpenProj loads "CadEmpty.DAM" by that fixed name as the back layer.
    ''' </summary>
    Private Sub CopyProjInfo(ByVal SysPath As String, ByVal ProjectPath As String, ByVal ProjName As String)
        Directory.CreateDirectory(ProjectPath)
        File.Copy(SysPath & "\MainDB.sdf", ProjectPath & "\" & ProjName & ".sdf")
        File.Copy(SysPath & "\CadEmpty.DAD", ProjectPath & "\CadEmpty.DAD")
        File.Copy(SysPath & "\CadEmpty.DAI", ProjectPath & "\CadEmpty.DAI")
        File.Copy(SysPath & "\CadEmpty.DAX", ProjectPath & "\CadEmpty.DAX")
        File.Copy(SysPath & "\CadEmpty.DAM", ProjectPath & "\CadEmpty.DAM")
    End Sub
    ''' <summary>
    ''' Takes the text after the last backslash and strips ".sdf", so "D:\P\Bridge\Bridge.sdf" gives
    ''' "Bridge". The update has no WHERE clause, so every prj_project row gets the name.
    ''' g_Projectdb must already be logged into the new project.
    ''' </summary>
    Private Sub InsetProjName(ByVal prjName As String)
        Dim startindex As Integer = prjName.LastIndexOf("\"c) + 1
        Dim lgth As Integer = prjName.Length - prjName.LastIndexOf("\"c) - 1
        Dim strname As String = prjName.Substring(startindex, lgth)


        strname = strname.Replace(".sdf", "")
        Dim insetstr As String = "update prj_project set name=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(strname)
        g_Projectdb.ExecSQLPara(insetstr)

    End Sub
    Private Function GetCurNo() As Boolean

    End Function
    ''' <summary>
    ''' The sys_project delete and insert run against whatever database dbData is logged into on
    ''' entry. DbLogin at the g_Projectdb lines then switches that same object to MainFile. From
    ''' there on, dbData and g_Projectdb are one object, and every later query reads project tables.
    ''' </summary>
    Public Function OpenProj(ByVal MainFile As String, Optional ByVal IsNew As Boolean = False) As Boolean   '打开工程
        Dim dsout As DataSet = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(MainFile)
        ' Deleting by path before inserting keeps one row per path, and a reopened project moves
        ' to the highest id. The stale row is removed even when the file turns out to be missing.
        If Not dbData.ExecSQLPara("delete from sys_project where path=?", True, "处理项目信息不成功") Then
            Return False
        End If
        If Not File.Exists(MainFile) Then
            MsgBox("找不到项目文件")
            Return False
        End If
        If Not dbData.QueryInterfacePara("select max(id)+1 from sys_project", dsout, "查询项目信息不成功") Then
            Return False
        End If
        dbData.SqlParameters.Clear()
        ' max(id)+1 is NULL on an empty table, so the first registered project gets id 1.
        If IsDBNull(dsout.Tables(0).Rows(0).Item(0)) Then
            dbData.SqlParameters.Add(1)
        Else
            dbData.SqlParameters.Add(CInt(dsout.Tables(0).Rows(0).Item(0)))
        End If

        dbData.SqlParameters.Add(MainFile.Substring(MainFile.LastIndexOfAny("\/".ToCharArray()) + 1).Replace(".sdf", ""))
        dbData.SqlParameters.Add(MainFile)
        If Not dbData.ExecSQLPara("insert into sys_project(id, name, path) values(?, ?, ?)", True, "写入项目信息") Then
            Return False
        End If
        g_Projectdb = dbData
        g_Projectdb.DbLogin(MainFile, "<DB_PASSWORD>")
        ' New projects get their name written and FormProj shown. Existing projects go through
        ' ProjectSJClass.SJProject, and a False result stops the open before any layer is loaded.
        If IsNew Then
            InsetProjName(MainFile)
            FormProj.CadObj = CadObj
            FormProj.isnew = IsNew
            FormProj.ShowDialog()
        Else
            Dim SJProj As New ProjectSJClass
            If Not SJProj.SJProject() Then
                Return False
            End If
        End If
        ' g_lastMainFile stays empty until the open reaches the MainForm setup, where it is set to
        ' MainFile.
        PubProc.g_lastMainFile = ""
        CadObj.DelLayer(-1)
        ' The trailing backslash is kept so file names like "CadEmpty.DAM" or layerno & ".DAM" can
        ' be appended directly.
        PubProc.ProjectPath = MainFile.Substring(0, MainFile.LastIndexOfAny("\/".ToCharArray()) + 1)
        ' The 3D view gets the same folder path, trailing backslash included.
        CadObj.proc3D.projPath = PubProc.ProjectPath
        ' The back layer comes from the template file copied by CopyProjInfo, and it uses layer
        ' number 1.
        If Not CadObj.AddLayer(PubProc.ProjectPath & "CadEmpty.DAM", "back", 1, -1) Then
            MsgBox("载入图层数据不成功")
            Return False
        End If

        Dim projectDataset As DataSet = Nothing
        Dim paperrow As DataRow = Nothing
        Dim fnoDataSet As DataSet = Nothing
        Dim frow As DataRow = Nothing

        dbData.SqlParameters.Clear()
        ' Papers load in id order. OpenLayer skips any paper and fno pair whose .DAM file does not
        ' exist, so missing pairs are not reported.
        If Not dbData.QueryInterfacePara("select id from prj_paper order by id", projectDataset, "查询图纸信息出错") Then
            Return False
        End If

        Dim Prgform As New Func.ProgressFormClass
        Prgform.StartProgress("正在打开图纸")

        Dim Curprogress As Double = 0
        ' The bar moves a fixed step per paper; 4 papers give 25 per paper.
        Dim addprogress As Double = 100 / projectDataset.Tables(0).Rows.Count

        Dim paperid As Integer = 0

        Try
            For Each paperrow In projectDataset.Tables(0).Rows
                ' The label shows the value from before this step is added. The bar itself moves
                ' to Curprogress.
                Curprogress = Prgform.GetCurProgress + addprogress
                Prgform.SetProgress("正在打开图纸" & CInt(Prgform.GetCurProgress) & "%", Curprogress)

                ' The fno list is queried inside the paper loop, so each paper is tried with every
                ' fno.
                If Not dbData.QueryInterfacePara("select fno from prj_layer_fno order by id", fnoDataSet, "查询图层信息出错") Then
                    Return False
                End If
                For Each frow In fnoDataSet.Tables(0).Rows
                    ' A layer number packs paper id and fno: paper 3 with fno 12 gives 300012,
                    ' read from "300012.DAM". This only works while fno stays below 100000.
                    paperid = CInt(paperrow("id")) * 100000 + CInt(frow("fno"))
                    ' The paper base and the fno go in separately, and OpenLayer adds them to get
                    ' the layer number. paperid is kept only for the message in the Catch block.
                    OpenLayer(CInt(paperrow("id")) * 100000, CInt(frow("fno")))
                Next

            Next
            ' Drawing layers load after all paper layers. An exception anywhere in this Try shows
            ' the last layer number computed. Opening then continues with the MainForm setup
            ' instead of returning False. Finally closes the progress form either way.
            OpenCadLayer()
        Catch ex As Exception
            MsgBox(paperid)
        Finally
            Prgform.EndProgress()
        End Try


        SaveClass.OpenCopy()

        ' Paper types load before floors because the floor list uses the selected type index.
        ' CalPaperId then reads the text of both combos.
        MainForm.CtlProper.CadObj = CadObj
        MainForm.CtlProper.ProjectPath = PubProc.ProjectPath
        MainForm.InitPrjParam()
        MainForm.LoadPrj_Paper_type()
        MainForm.LoadPrj_paper_floor(MainForm.ComboPaperType.SelectedIndex)
        MainForm.CtlProper.CalPaperId(MainForm.ComboPaperType.Text, MainForm.combofloor.Text)
        PubProc.g_lastMainFile = MainFile
        CadObj.SetCurView(Prjparam.curViewx, Prjparam.curViewy, Prjparam.scale)
        CadObj.Repaint(1)
        Dim lng_time, lng_Time2 As Integer
        If Not MainForm.getSaveTime(lng_time, lng_Time2) Then
            Return False
        End If
        ' The settings are in minutes, so 5 becomes 300000 ms. The intervals change only when both
        ' values are at least 1, but both timers are enabled in every case.
        If lng_time >= 1 And lng_Time2 >= 1 Then
            MainForm.TimerBF.Interval = lng_Time2 * 60000
            MainForm.TimerSave.Interval = lng_time * 60000
        End If
        MainForm.TimerBF.Enabled = True
        MainForm.TimerSave.Enabled = True

        Return True
    End Function
    ''' <summary>
    ''' id is a paper base such as 300000, and layerno = id + fno, so fno 12 reads "300012.DAM" from
    ''' ProjectPath. The layer is added first. When the style row is missing or a later query fails,
    ''' the method exits with the layer loaded but with no SetLayerInfo call.
    ''' </summary>
    Private Sub OpenLayer(ByVal id As Integer, ByVal fno As Integer)
        Dim frow As DataRow
        Dim layerno As Integer = id + fno
        If Not File.Exists(PubProc.ProjectPath & layerno & ".DAM") Then
            Exit Sub
        End If

        If Not CadObj.AddLayer(PubProc.ProjectPath & layerno & ".DAM", CStr(layerno), layerno, -1) Then
            MsgBox("载入图层数据" & fno & "不成功")
            Exit Sub
        End If
        Dim layerstyle As New CadLib.GLayer
        Dim styletable As DataSet = Nothing
        Dim layerTable As DataSet = Nothing

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(fno)

        If Not dbData.QueryInterfacePara("select * from prj_layer_style where fno=?", styletable, "查询图层信息不成功") Then
            Exit Sub
        End If

        If styletable.Tables(0).Rows.Count = 0 Then Exit Sub
        ' Only the value 1 means selected; any other value clears it.
        If CInt(styletable.Tables(0).Rows(0).Item("selected")) = 1 Then
            layerstyle.Selected = True
        Else
            layerstyle.Selected = False
        End If

        ' With usestyle 1, one pen, brush and font from the style row apply to the whole layer.
        ' Otherwise per-entry pens and brushes are added in id order from their own tables. CByte
        ' throws for a colour component outside 0 to 255, and that exception reaches OpenProj's
        ' Catch.
        If CInt(styletable.Tables(0).Rows(0).Item("usestyle")) = 1 Then '当前使用图层样式
            layerstyle.UseLayerStyle = True
            layerstyle.GraphyPenWidth = CInt(styletable.Tables(0).Rows(0).Item("penwidth"))
            layerstyle.GraphyPenColor = CInt(styletable.Tables(0).Rows(0).Item("pencolor"))
            layerstyle.BrushPattern = CInt(styletable.Tables(0).Rows(0).Item("brushpattern"))
            layerstyle.BrushForeColor = CInt(styletable.Tables(0).Rows(0).Item("brushforecolor"))
            layerstyle.BrushBackColor = CInt(styletable.Tables(0).Rows(0).Item("brushbackcolor"))
            layerstyle.GraphySize = CInt(styletable.Tables(0).Rows(0).Item("GraphySize"))
            layerstyle.GraphyFontColor = CInt(styletable.Tables(0).Rows(0).Item("GraphyFontColor"))
        Else        '否则按图层样式设置     
            layerstyle.UseLayerStyle = False
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(fno)

            If Not dbData.QueryInterfacePara("select * from prj_layer_pen where fno=? order by id", layerTable, "查询图层信息不成功") Then
                Exit Sub
            End If

            For Each frow In layerTable.Tables(0).Rows
                CadObj.AddLayerColor(layerno, 0, CByte(frow("pencolorr")), CByte(frow("pencolorg")), CByte(frow("pencolorb")), CInt(frow("penwidth")))
            Next

            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(fno)

            If Not dbData.QueryInterfacePara("select * from prj_layer_brush where fno=? order by id", layerTable, "查询图层信息不成功") Then
                Exit Sub
            End If
            For Each frow In layerTable.Tables(0).Rows
                CadObj.AddLayerBrush(layerno, 0, CByte(frow("brushpattern")), CByte(frow("brushforecolorr")), CByte(frow("brushforecolorg")), CByte(frow("brushforecolorb")), CByte(frow("brushbackcolorr")), CByte(frow("brushbackcolorg")), CByte(frow("brushbackcolorb")))
            Next
        End If

        If CInt(styletable.Tables(0).Rows(0).Item("labelneed")) = 1 Then
            layerstyle.NeedLabel = True
            layerstyle.LabelColor = CInt(styletable.Tables(0).Rows(0).Item("LabelColor"))
            layerstyle.LabelFont = CStr(styletable.Tables(0).Rows(0).Item("LabelFont"))
            layerstyle.LabelSize = CInt(styletable.Tables(0).Rows(0).Item("LabelSize"))
        Else
            layerstyle.NeedLabel = False
        End If


        dbData.SqlParameters.Clear()
        ' id is an exact multiple of 100000, so the division gives back the paper id: 300000 /
        ' 100000 = 3.
        dbData.SqlParameters.Add(CInt(id / 100000))
        dbData.SqlParameters.Add(fno)

        ' Matches the paper's layer settings to this fno through the layer name in prj_layer_fno.
        If Not dbData.QueryInterfacePara("select layershow, layerfilter from prj_layer_set a, prj_layer_fno b where a.paperid=? and b.fno=? and a.layername=b.name", layerTable, "查询图层显示信息不成功") Then
            Exit Sub
        End If

        ' A missing settings row counts as shown. A layershow of 1 shows the layer and any other
        ' value hides it.
        If layerTable.Tables(0).Rows.Count = 0 OrElse CInt(layerTable.Tables(0).Rows(0).Item("layershow")) = 1 Then
            layerstyle.Visiable = True
        Else
            layerstyle.Visiable = False
        End If
        If layerTable.Tables(0).Rows.Count = 0 Then Exit Sub

        If Not IsDBNull(layerTable.Tables(0).Rows(0).Item("layerfilter")) AndAlso Not CStr(layerTable.Tables(0).Rows(0).Item("layerfilter")) = "" Then

            '过滤可能是单独的--可能是区域，dwfcode01-0 dxffilter
            Dim filterstr As String = CStr(layerTable.Tables(0).Rows(0).Item("layerfilter")).Replace(",", "")
            ' Commas are removed before the split on "-". So "12-0" gives 12 and 0, and "12,3-4"
            ' gives 123 and 4.
            Dim strary() As String
            strary = filterstr.Split(CChar("-")) '图层过滤 1-” 2-"或所有的paperid 
            ' The array has one slot per piece. Empty pieces, as in "5--7", stay 0, giving 5, 0,
            ' 7. A non-numeric piece makes CInt throw.
            Dim intary(strary.Length - 1) As Integer

            For i As Integer = 0 To strary.Length - 1
                If strary(i) = "" Then Continue For
                intary(i) = CInt(strary(i))
            Next

            CadObj.SetLayerFilter(layerno, intary, False)
        End If


        ' Applied last, after the pens, brushes and filter for the layer are in place.
        CadObj.SetLayerInfo(layerno, layerstyle)

    End Sub
    ''' <summary>
    ''' Each prj_layer_cad row gives layer number CADpaperid * 100000 + fno. A .DAM file is
    ''' preferred, .map is the fallback, and rows with neither file are skipped. A load or query
    ''' failure stops the remaining rows.
    ''' </summary>
    Private Sub OpenCadLayer()
        Dim cadrow As DataRow
        Dim cadTable As DataSet = Nothing
        Dim sqlstr As String = "select * from prj_layer_cad"

        If Not dbData.QueryInterfacePara(sqlstr, cadTable, "查询图纸信息出错") Then Return
        If cadTable.Tables(0).Rows.Count = 0 Then Exit Sub


        Dim layerno As Integer
        For Each cadrow In cadTable.Tables(0).Rows
            layerno = PubProc.CADpaperid * 100000 + CInt(cadrow("fno"))
            If File.Exists(PubProc.ProjectPath & layerno & ".DAM") Then
                If Not CadObj.AddLayer(PubProc.ProjectPath & layerno & ".DAM", CStr(layerno), layerno, -1) Then
                    MsgBox("载入图层数据" & layerno & "不成功")
                    Exit Sub
                End If
            ElseIf File.Exists(PubProc.ProjectPath & layerno & ".map") Then
                If Not CadObj.AddLayer(PubProc.ProjectPath & layerno & ".map", CStr(layerno), layerno, -1) Then
                    MsgBox("载入图层数据" & layerno & "不成功")
                    Exit Sub
                End If
            Else
                Continue For
            End If


            Dim layerset As New CadLib.GLayer
            Dim layerTable As DataSet = Nothing

            sqlstr = "select layershow  from prj_layerCAD_set  where filename=? and layername=?"

            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(cadrow("filename"))
            dbData.SqlParameters.Add(cadrow("layername"))

            If Not dbData.QueryInterfacePara(sqlstr, layerTable, "查询图纸信息出错") Then Exit Sub

            ' A layer with no prj_layerCAD_set row stays loaded but gets no visibility, pens or
            ' SetLayerInfo.
            If layerTable.Tables(0).Rows.Count = 0 Then
                Continue For
            Else
                ' Column 0 is layershow. Only 1 makes the layer visible.
                If CInt(layerTable.Tables(0).Rows(0)(0)) = 1 Then
                    layerset.Visiable = True
                Else
                    layerset.Visiable = False
                End If
            End If


            ' Drawing layers always use their per-entry pen list, never a whole-layer style, and
            ' always load as selected.
            layerset.UseLayerStyle = False
            layerset.Selected = True

            sqlstr = "select * from prj_layerCAD_pen2  where fno =? order by id"
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(cadrow("fno"))
            If Not dbData.QueryInterfacePara(sqlstr, layerTable, "查询图纸信息出错") Then
                Exit Sub
            End If

            If cadTable.Tables(0).Rows.Count = 0 Then Continue For
            For Each rowp As DataRow In layerTable.Tables(0).Rows
                CadObj.AddLayerColor(layerno, 0, CByte(rowp("pencolorr")), CByte(rowp("pencolorg")), CByte(rowp("pencolorb")), CInt(rowp("penwidth")))
            Next
            CadObj.SetLayerInfo(layerno, layerset)
        Next
        cadTable.Dispose()
        cadTable = Nothing

    End Sub

    ''' <summary>
    ''' Collects papers whose layer range covers floor. Floor 3 matches a paper with layerfrom 1 and
    ''' layerto 5. Paperids stays Nothing when the query fails or nothing matches, so callers must
    ''' check it. A conversion error shows a message and leaves the array partly filled.
    ''' </summary>
    Private Sub CalPaperIds(ByVal floor As Integer, ByRef Paperids() As Integer)
        Paperids = Nothing
        Dim PaperId As DataSet = Nothing
        Dim SqlStr As String = "select  id from prj_paper where layerfrom<=? and layerto>=?"

        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(floor)
        dbData.SqlParameters.Add(floor)

        If Not dbData.QueryInterfacePara(SqlStr, PaperId, "计算图纸id出错！") Then
            Exit Sub
        End If

        If PaperId.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Try

            ReDim Paperids(PaperId.Tables(0).Rows.Count - 1)
            For idx As Integer = 0 To PaperId.Tables(0).Rows.Count - 1
                Paperids(idx) = CInt(PaperId.Tables(0).Rows(idx)("id"))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unsaved CAD changes must be settled first: Yes saves, No discards through Cancel, and Cancel
    ''' aborts. The chosen name without ".sdf" becomes the target folder. An existing folder is
    ''' refused, and the copy from the current ProjectPath is left to SaveClass.SaveAs.
    ''' </summary>
    Public Function SaveAs() As Boolean  '另存为
        If CadObj.DataChanged Then
            Select Case MsgBox("是否保存当前项目内容?", MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    CadObj.Save()
                Case MsgBoxResult.No
                    CadObj.Cancel()
                Case MsgBoxResult.Cancel
                    Return False
            End Select
        End If

        Dim ProjSaveFileDialog As New SaveFileDialog
        ProjSaveFileDialog.Filter = "算量文件(*.*)|*.*"
        ProjSaveFileDialog.DefaultExt = ""
        ProjSaveFileDialog.Title = "工程另存为"
        If ProjSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
        Dim projName As String = ProjSaveFileDialog.FileName
        projName = projName.Substring(projName.LastIndexOfAny("\/".ToCharArray()) + 1).Replace(".sdf", "")
        Dim projpathname As String = ProjSaveFileDialog.FileName.Replace(".sdf", "")
        If Directory.Exists(projpathname) Then
            MsgBox("算量文件已存在，不能另存")
            Return False
        End If

        Try
            SaveClass.SaveAs(PubProc.ProjectPath, projpathname)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Appending "\..\" points at the parent folder: "D:\P\A\A" gives "D:\P\A\A\..\", which
    ''' resolves to "D:\P\A\". Each old and new name keeps its last segment under that prefix, as in
    ''' "D:\P\A\A\..\A". Directory.Exists resolves the "..", so the check looks at the folder that
    ''' contains newPrjName.
    ''' </summary>
    Public Function ProjectChangName(ByVal OldprjName As String, ByVal newPrjName As String) As Boolean
        Dim Oldpath As String = OldprjName & "\..\"
        Dim Newpath As String = newPrjName & "\..\"
        Dim oldgcname As String
        Dim newgcname As String
        If Directory.Exists(Newpath) Then
            MsgBox("算量文件已存在，不能另存")
            Return False
        End If
        oldgcname = OldprjName.Substring(OldprjName.LastIndexOf("\"c) + 1)
        newgcname = newPrjName.Substring(newPrjName.LastIndexOf("\"c) + 1)
        oldgcname = Oldpath & oldgcname
        newgcname = Newpath & newgcname
        SaveClass.SaveAs(Oldpath, oldgcname, Newpath, newgcname)
        Return True
    End Function
    ''' <summary>
    ''' Logs into the template system database kept under SysPath\data\default. Windows accepts the
    ''' doubled backslash in the path.
    ''' </summary>
    Public Shared Sub LoginDefDB(ByRef dbData As DbClass)
        dbData.DbLogin(PubProc.SysPath & "\data\default\\SysData.sdf", "<SYSDB_PASSWORD>")
    End Sub

    ''' <summary>
    ''' On first run, the template pathdata.sdf is copied next to the program and opened. Then the
    ''' sys_project rows from SysData.sdf in the user's ApplicationData folder are copied in with
    ''' their ids. If that file is absent, the method returns after login, leaving the template's
    ''' rows. Later runs only log in.
    ''' </summary>
    Public Shared Sub LoginPathDB(ByRef dbData As DbClass)

        Dim Catistring As String = PubProc.SysPath & "\pathdata.sdf"

        If Not File.Exists(Catistring) Then
            File.Copy(PubProc.SysPath & "\data\default\pathdata.sdf", Catistring)
            dbData.DbLogin(PubProc.SysPath & "\pathdata.sdf", "<DB_PASSWORD>")

            Dim commondpath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim dbsys As New DbClass
            commondpath = commondpath & "\RecKon\data\default\\SysData.sdf"
            If Not File.Exists(commondpath) Then Return

            dbsys.DbLogin(commondpath, "<SYSDB_PASSWORD>")
            Dim prjQuerystr As String = "select id ,name,path from sys_project order by id "

            dbsys.SqlParameters.Clear()
            Dim Prjds As DataSet = Nothing

            dbsys.QueryInterfacePara(prjQuerystr, Prjds, "")
            dbsys.Dispose()

            ' The insert has no column list, so it depends on sys_project columns being in id,
            ' name, path order. ExecSQLPara's result is not checked.
            prjQuerystr = "insert into sys_project values(?,?,?)"

            For idx As Integer = 0 To Prjds.Tables(0).Rows.Count - 1
                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(Prjds.Tables(0).Rows(idx)("id"))
                dbData.SqlParameters.Add(Prjds.Tables(0).Rows(idx)("name"))
                dbData.SqlParameters.Add(Prjds.Tables(0).Rows(idx)("path"))
                dbData.ExecSQLPara(prjQuerystr)
            Next

        Else
            dbData.DbLogin(PubProc.SysPath & "\pathdata.sdf", "<DB_PASSWORD>")
        End If

    End Sub


End Class
