' Imports rebar data for beams from an .xls sheet into the open Revit document and a database
' table. init lets the user pick the workbook, indexes every non-type element by the numeric text
' of its "构件ID" parameter, and hands the first sheet and that index to BeamInformationImport.
' BeamInformationImport groups the sheet's rows under header rows, then, inside one Revit
' transaction, inserts a BackgrondData row per span element and writes several text parameters
' onto the span elements. Every id lookup goes through GetRevitElement, which records unknown ids
' in the shared WrongElement list for the closing message. ColumnInformationImport parses column
' rows into ColumnDataClass objects, and the sort routines reorder integer arrays in place.
Imports SqlDbOperating
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Autodesk.Revit.DB
Imports System.IO
Imports NPOI.POIFS.FileSystem
Imports System.Windows.Forms
Imports RevitLib
Imports RegexLib

Public Class ReabrInformationImportClass

    ''' <summary>
    ''' Ids that GetRevitElement could not resolve, each kept once. BeamInformationImport sets it to
    ''' a new list before any lookup, so GetRevitElement must not run before that or Add fails on
    ''' Nothing.
    ''' </summary>
    Dim WrongElement As List(Of String)

    '钢筋信息导入
    Public Sub init()
        Dim pathAndFile As String = ""
        '获取下打开文件名称
        '打开文件
        Dim openPicFile As OpenFileDialog = New OpenFileDialog()
        ' HSSFWorkbook in NPOI reads only the binary .xls format, so the dialog offers only that
        ' extension.
        openPicFile.Filter = "Excel文件(*.xls)|*.xls"
        openPicFile.Title = "钢筋信息导入"
        ' Cancelling leaves the document and the database untouched.
        If openPicFile.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        pathAndFile = openPicFile.FileName

        '加载文件
        Dim fs As FileStream = New FileStream(pathAndFile, FileMode.Open,
                              FileAccess.Read)
        ' An empty file returns quietly before NPOI tries to parse it.
        If fs.Length = 0 Then
            fs.Close()
            Return
        End If
        Dim ps As POIFSFileSystem = New POIFSFileSystem(fs)
        Dim workbook As HSSFWorkbook = New HSSFWorkbook(ps)
        ' The stream is closed only after the workbook has been built from it.
        fs.Close()

        '获取全部元素
        Dim elements As List(Of Element) = (New FilteredElementCollector(RebarFunc.PubModule.m_doc)).WhereElementIsNotElementType().ToElements()
        Dim levels = (New FilteredElementCollector(RebarFunc.PubModule.m_doc)).OfClass(GetType(Level)).ToElements().ToList()
        ' Maps the "构件ID" text to its element, so sheet cells can be resolved by plain dictionary
        ' lookup.
        Dim dicId As New Dictionary(Of String, Element)
        For Each elem As Element In elements
            For Each par As Parameter In elem.Parameters
                If Not par.Definition Is Nothing Then
                    If par.Definition.Name = "构件ID" Then
                        ' Only numeric parameter values are indexed; non-numeric or empty "构件ID"
                        ' values leave the element unreachable from the sheet.
                        If IsNumeric(par.AsString) Then
                            ' On duplicate ids the first element met keeps the key and later ones
                            ' are ignored.
                            If Not dicId.ContainsKey(par.AsString) Then
                                dicId.Add(par.AsString, elem)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        '导入梁信息
        BeamInformationImport(workbook.GetSheetAt(0), dicId)
    End Sub

    '导入下料单格式的信息
    '直接依据信息导入，不再判断原构件是否有其他信息
    Private Sub BeamInformationImport(ByVal curSheet As HSSFSheet, ByVal dicId As Dictionary(Of String, Element))

        ' Fresh list per import, so the closing message lists only ids missed by this run.
        WrongElement = New List(Of String)
        ' Declared outside the Try so the Catch can roll back a transaction that was started.
        Dim tran As Autodesk.Revit.DB.Transaction = Nothing
        Try
            ' Groups keyed by the header counter as text; item 0 of each list is the header row,
            ' later items are span rows.
            Dim ci As New Dictionary(Of String, List(Of GirderDataClass))
            Dim index As Integer = 0
            Dim sqlStr As String = "update BackgrondData set xtcj= null ,gj='',gj='';"
            ' This update runs before parsing and outside the Revit transaction, so a later
            ' rollback does not undo it.
            g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)
            ' Starts at row index 2, skipping the first two sheet rows; LastRowNum is inclusive,
            ' so the final row is read.
            For zz As Integer = 2 To curSheet.LastRowNum

                Dim curRow As HSSFRow = curSheet.GetRow(zz) '行
                ' NPOI returns Nothing for rows that were never written, so gaps in the sheet are
                ' skipped.
                If curRow Is Nothing Then Continue For
                Dim Id As String = ""
                If curRow.GetCell(2) IsNot Nothing Then
                    Id = curRow.GetCell(2).ToString
                End If

                Dim gl As New GirderDataClass
                gl.kh = Id

                ' A "梁ID标识" in column 2 opens a new group; the header keeps only the values that
                ' span rows can fall back to later.
                If Id = "梁ID标识" Then
                    index = index + 1
                    Dim stcj As String = ""
                    If curRow.GetCell(6) IsNot Nothing Then
                        stcj = GetBeamNewValue("上通筋长度", curRow.GetCell(6).ToString)
                    End If
                    gl.stcj = stcj
                    Dim xtcj As String = ""
                    If curRow.GetCell(10) IsNot Nothing Then
                        xtcj = GetBeamNewValue("下通筋长度", curRow.GetCell(10).ToString)
                    End If
                    gl.xtcj = xtcj
                    Dim cmtcj As String = ""
                    If curRow.GetCell(12) IsNot Nothing Then
                        ' Inserts a dot after the first character before validation; for example
                        ' "G4C12" becomes "G.4C12".
                        cmtcj = curRow.GetCell(12).ToString
                        If cmtcj <> "" Then
                            Dim cmtcj1 As String = ""
                            Dim lstchar As List(Of Char) = cmtcj.ToCharArray().ToList
                            For m As Integer = 0 To lstchar.Count - 1
                                If m = 0 Then
                                    cmtcj1 = lstchar(m) & "."
                                Else
                                    cmtcj1 = cmtcj1 & lstchar(m)
                                End If
                            Next
                            cmtcj = cmtcj1
                        End If
                        cmtcj = GetBeamNewValue("侧面筋长度", cmtcj)
                    End If
                    gl.cmtcj = cmtcj
                    Dim lj As String = ""
                    If curRow.GetCell(14) IsNot Nothing Then
                        lj = GetBeamNewValue("拉筋", curRow.GetCell(14).ToString)
                    End If
                    gl.lj = lj
                    Dim gj As String = ""
                    If curRow.GetCell(15) IsNot Nothing Then
                        ' Trailing semicolons are stripped before validation so a list ending in
                        ' ";" is not rejected for that alone.
                        gj = curRow.GetCell(15).ToString.TrimEnd(";")
                        gj = GetBeamNewValue("箍筋", gj)
                    End If
                    gl.gj = gj

                    Dim glg As New List(Of GirderDataClass)
                    glg.Add(gl)

                    ' The counter was just incremented, so the key is new and Add cannot collide.
                    ci.Add(index.ToString, glg)
                Else
                    ' Any other row is a span row belonging to the most recent header.
                    Dim kdId As String = ""
                    If curRow.GetCell(3) IsNot Nothing Then
                        kdId = curRow.GetCell(3).ToString
                    End If
                    gl.kdId = kdId
                    Dim zzzId As String = ""
                    If curRow.GetCell(4) IsNot Nothing Then
                        zzzId = curRow.GetCell(4).ToString
                    End If
                    gl.zzzId = zzzId
                    Dim yzzId As String = ""
                    If curRow.GetCell(5) IsNot Nothing Then
                        yzzId = curRow.GetCell(5).ToString
                    End If
                    gl.yzzId = yzzId
                    Dim stcj As String = ""
                    If curRow.GetCell(6) IsNot Nothing Then
                        stcj = GetBeamNewValue("上通筋长度", curRow.GetCell(6).ToString)
                    End If
                    gl.stcj = stcj
                    Dim zzzgj As String = ""
                    If curRow.GetCell(7) IsNot Nothing Then
                        ' Columns 7 and 8 are validated with the same key as column 6.
                        zzzgj = GetBeamNewValue("上通筋长度", curRow.GetCell(7).ToString)
                    End If
                    gl.zzzgj = zzzgj
                    Dim kzgj As String = ""
                    If curRow.GetCell(8) IsNot Nothing Then
                        kzgj = GetBeamNewValue("上通筋长度", curRow.GetCell(8).ToString)
                    End If
                    gl.kzgj = kzgj
                    Dim yzzgj As String = ""
                    If curRow.GetCell(9) IsNot Nothing Then
                        ' Column 9 uses its own validation key, unlike columns 7 and 8.
                        yzzgj = GetBeamNewValue("悬臂上通筋长度", curRow.GetCell(9).ToString)
                    End If
                    gl.yzzgj = yzzgj
                    Dim xtcj As String = ""
                    If curRow.GetCell(10) IsNot Nothing Then
                        xtcj = GetBeamNewValue("下通筋长度", curRow.GetCell(10).ToString)
                    End If
                    gl.xtcj = xtcj
                    Dim xbgj As String = ""
                    If curRow.GetCell(11) IsNot Nothing Then
                        ' Column 11 is checked with the same key as column 10.
                        xbgj = GetBeamNewValue("下通筋长度", curRow.GetCell(11).ToString)
                    End If
                    gl.xbgj = xbgj
                    Dim cmtcj As String = ""
                    If curRow.GetCell(12) IsNot Nothing Then
                        cmtcj = curRow.GetCell(12).ToString
                        If cmtcj <> "" Then
                            Dim cmtcj1 As String = ""
                            Dim lstchar As List(Of Char) = cmtcj.ToCharArray().ToList
                            For m As Integer = 0 To lstchar.Count - 1
                                If m = 0 Then
                                    cmtcj1 = lstchar(m) & "."
                                Else
                                    cmtcj1 = cmtcj1 & lstchar(m)
                                End If
                            Next
                            cmtcj = cmtcj1
                        End If
                        cmtcj = GetBeamNewValue("侧面筋长度", cmtcj)
                    End If
                    gl.cmtcj = cmtcj
                    Dim cmywbzj As String = ""
                    If curRow.GetCell(13) IsNot Nothing Then
                        cmywbzj = curRow.GetCell(13).ToString
                        ' Same dot insertion as column 12; for example "N4C12" becomes "N.4C12".
                        If cmywbzj <> "" Then
                            Dim cmywbzj1 As String = ""
                            Dim lstchar As List(Of Char) = cmywbzj.ToCharArray().ToList
                            For m As Integer = 0 To lstchar.Count - 1
                                If m = 0 Then
                                    cmywbzj1 = lstchar(m) & "."
                                Else
                                    cmywbzj1 = cmywbzj1 & lstchar(m)
                                End If
                            Next
                            cmywbzj = cmywbzj1
                        End If

                        cmywbzj = GetBeamNewValue("侧面筋长度", cmywbzj)
                    End If
                    gl.cmywbzj = cmywbzj
                    Dim lj As String = ""
                    If curRow.GetCell(14) IsNot Nothing Then
                        lj = GetBeamNewValue("拉筋", curRow.GetCell(14).ToString)
                    End If
                    gl.lj = lj
                    Dim gj As String = ""
                    If curRow.GetCell(15) IsNot Nothing Then
                        gj = curRow.GetCell(15).ToString.TrimEnd(";")
                        gj = GetBeamNewValue("箍筋", gj)
                    End If
                    gl.gj = gj
                    Dim fjgj As String = ""
                    ' Columns 18 to 20 are not validated here; they are only stripped of trailing
                    ' semicolons and are split on ";" when written.
                    If curRow.GetCell(18) IsNot Nothing Then
                        fjgj = curRow.GetCell(18).ToString
                        fjgj = fjgj.TrimEnd(";")
                    End If
                    gl.fjgj = fjgj
                    Dim dj As String = ""
                    If curRow.GetCell(19) IsNot Nothing Then
                        dj = curRow.GetCell(19).ToString
                        dj = dj.TrimEnd(";")
                    End If
                    gl.dj = dj
                    Dim cl As String = ""
                    If curRow.GetCell(20) IsNot Nothing Then
                        cl = curRow.GetCell(20).ToString
                        cl = cl.TrimEnd(";")
                    End If
                    gl.cl = cl

                    ' A span row before any header row looks up key "0", which is absent; the
                    ' exception reaches the outer Catch and the import stops with its message.
                    ci(index.ToString).Add(gl)
                End If
            Next

            ' All parameter writes for every group share this one transaction, committed once
            ' after the loop.
            tran = New Autodesk.Revit.DB.Transaction(RebarFunc.PubModule.m_doc, "设置梁的钢筋标识")
            tran.Start()
            For Each keyvalue As KeyValuePair(Of String, List(Of GirderDataClass)) In ci
                ' A failure inside one group, such as a span id that resolves to Nothing, ends
                ' that group silently; its earlier writes stay in the transaction and the next
                ' group still runs.
                Try
                    ' Gathers the comma-terminated ids of every span element in the group, for
                    ' example "11,12,".
                    Dim gjbs As String = ""
                    ' Elements found around the span elements, minus the span element itself;
                    ' filtered against the supports later.
                    Dim jgList As New List(Of ElementId)
                    ' Elements resolved from the left and right support ids, excluded from the
                    ' crossing list below.
                    Dim zylist As New List(Of ElementId)
                    '第一个数据中包含主梁的相关信息
                    Dim firstGl As GirderDataClass = keyvalue.Value(0)

                    For i As Integer = 0 To keyvalue.Value.Count - 1
                        Dim gl As GirderDataClass = keyvalue.Value(i)

                        ' Item 0 is the header row and has no span ids, so only span rows are
                        ' written.
                        If i > 0 Then
                            ' One span row may name several elements, separated by ";"; they are
                            ' handled in order.
                            Dim ids As String() = gl.kdId.Split(";")
                            Dim Id As Element = Nothing

                            For j As Integer = 0 To ids.Count - 1
                                ' "." marks a missing support in the SQL parameters.
                                Dim xZZiD As String = "."
                                Dim xyzzID As String = "."
                                Dim currgjbs As String = ""

                                ' Only the first element of a span gets the left support and only
                                ' the last gets the right one; a single-element span gets both.
                                If j = 0 Then
                                    Id = GetRevitElement(dicId, ids(0))
                                    Dim shangZZid As Element = GetRevitElement(dicId, gl.zzzId)
                                    If Not shangZZid Is Nothing Then
                                        zylist.Add(shangZZid.Id)
                                        xZZiD = shangZZid.Id.ToString
                                        ' With supports 101 and 205 and one span element, currgjbs
                                        ' ends as "101,205"; with a missing left support it is
                                        ' just "205".
                                        currgjbs = xZZiD & ","
                                    End If
                                End If
                                If j = ids.Count - 1 Then
                                    Dim xyzzElement As Element = GetRevitElement(dicId, gl.yzzId)
                                    If Not xyzzElement Is Nothing Then
                                        zylist.Add(xyzzElement.Id)
                                        xyzzID = xyzzElement.Id.ToString
                                        currgjbs = currgjbs & xyzzID
                                    End If
                                End If
                                Dim kid As Element = GetRevitElement(dicId, ids(j))
                                gjbs = String.Concat(gjbs, kid.Id.ToString, ",")

                                Dim subid = DBOperationClass.GetTableNextID("BackgrondData")
                                ' Copies fields from the sde.t_j_ColumnSolid row whose ObjId
                                ' matches; the values are added to g_db.SqlParameters
                                ' positionally, so their order must follow the placeholders.
                                sqlStr = "insert into BackgrondData(yid,zdh,kdgkzzzzjmsz2,zzzstz2,zzzztgj2,zzzzlgj2,zzzybzzgj2,kdgksyxzc2,kdgksyxt2,kdgksyxb2,kdgkskzgj2,kdgksyzzzzgj2,kdgkzzzzgj2,kdgkzzzsyzzzgj2,kdgkzzzskzgj2,kdgkzzzzmgj2,kdgkzzzyzzzzmgj2,kdgkzzzzmgj22,kdgkzzzzmgj32,kdgkzzzzmgj42,kdgkzzzzxgj2,kdgkzzzfjgj2,kdgkzzzdj2,kdgkzzzcl2,kdgkzzzchxj2,kdgkzzzyclxj2,kdgkzzzhbgj2,kdgkzzzbyclxj2,kdgkzzzzhds2) " & _
                                "select id,@a+@b,@c,@d,@e,@f,@g,@h,case when isnull(@i) then 0 else @i end,(case when isnull(@j) then 0 else @j end),null,@k,@l,@m,@n,@o,@p,@q,@r,@s,@t,null,@u,@v,@w,@x,@y,@z,@l2,@m2,@n2,@o2,@p2,@a1,null from sde.t_j_ColumnSolid where ObjId = @aa"
                                g_db.SqlParameters.Clear()

                                g_db.SqlParameters.Add(kid.Id.ToString, Nothing, Nothing, Nothing)
                                ' i + j gives a running number from the row position in the group
                                ' and the element position in the span.
                                g_db.SqlParameters.Add(i + j, Nothing, Nothing, Nothing)

                                g_db.SqlParameters.Add(gl.zzzgj, Nothing, Nothing, Nothing)
                                ' An empty span value falls back to the header row's value; the
                                ' same rule applies to the bottom, tie and stirrup values below.
                                If gl.kzgj = "" Then
                                    g_db.SqlParameters.Add(firstGl.stcj, Nothing, Nothing, Nothing)
                                Else
                                    g_db.SqlParameters.Add(gl.kzgj, Nothing, Nothing, Nothing)
                                End If
                                g_db.SqlParameters.Add(gl.yzzgj, Nothing, Nothing, Nothing)
                                If gl.xbgj = "" Then
                                    g_db.SqlParameters.Add(firstGl.xtcj, Nothing, Nothing, Nothing)
                                Else
                                    g_db.SqlParameters.Add(gl.xbgj, Nothing, Nothing, Nothing)
                                End If
                                g_db.SqlParameters.Add(gl.cmywbzj, Nothing, Nothing, Nothing)

                                If gl.lj = "" Then
                                    g_db.SqlParameters.Add(firstGl.lj, Nothing, Nothing, Nothing)            '拉筋
                                Else
                                    g_db.SqlParameters.Add(gl.lj, Nothing, Nothing, Nothing)            '拉筋
                                End If
                                If gl.gj = "" Then
                                    g_db.SqlParameters.Add(firstGl.gj, Nothing, Nothing, Nothing)            '箍筋
                                Else
                                    g_db.SqlParameters.Add(gl.gj, Nothing, Nothing, Nothing)            '箍筋
                                End If

                                g_db.SqlParameters.Add(kid.Id.ToString, Nothing, Nothing, Nothing)    '构件ID
                                g_db.SqlParameters.Add(xZZiD, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(xyzzID, Nothing, Nothing, Nothing)
                                ' Fills the remaining positions with the "." placeholder.
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(".", Nothing, Nothing, Nothing)

                                g_db.ExecSQLPara(sqlStr, True, "", CommandType.Text)

                                ' Element ids from RevitIntersectClass.GetElementByBox for this
                                ' span element's bounding box are merged into jgList for the whole
                                ' group.
                                Dim intersectGis As List(Of Element) = RevitIntersectClass.GetElementByBox(RebarFunc.PubModule.m_doc, kid.BoundingBox(Nothing))
                                For Each tmp As Element In intersectGis
                                    If Not jgList.Contains(tmp.Id) Then
                                        ' Ids are compared as text to leave the span element
                                        ' itself out.
                                        If tmp.Id.ToString <> kid.Id.ToString Then
                                            jgList.Add(tmp.Id)
                                        End If
                                    End If
                                Next
                                '设置梁柱接筋的
                                RevitDBOClass.SetPropertyValue(kid, "设置梁柱接筋", currgjbs, RebarFunc.PubModule.m_doc)
                            Next

                            ' The three lists are matched by position, and the column-20 list sets
                            ' how many entries are built.
                            Dim kdgkzzzzjsz2s As String() = gl.fjgj.Split(";")
                            Dim kdgkzzzstz2s As String() = gl.dj.Split(";")
                            Dim kdgkzzzzzms As String() = gl.cl.Split(";")
                            Dim kdgkzzzdj2 As String = ""
                            For j As Integer = 0 To kdgkzzzzzms.Count - 1
                                Dim zjid As Element = GetRevitElement(dicId, kdgkzzzzzms(j))
                                Dim kdgkzzzstz2 As String = "."
                                ' When column 19 has fewer entries than column 20, the missing
                                ' value stays ".".
                                If (kdgkzzzstz2s.Count - 1) >= j Then
                                    ' A value is kept only when its normalised form passes
                                    ' RegexClass.Verify with "正整数".
                                    If RegexClass.Verify("正整数", GetNewValue(kdgkzzzstz2s(j)), "") Then
                                        kdgkzzzstz2 = GetNewValue(kdgkzzzstz2s(j))
                                    End If
                                End If
                                Dim kdgkzzzzzm As String = "."
                                If (kdgkzzzzjsz2s.Count - 1) >= j Then
                                    ' A column-18 value is kept only when it is numeric; otherwise
                                    ' "." stands in.
                                    If IsNumeric(kdgkzzzzjsz2s(j)) Then
                                        kdgkzzzzzm = kdgkzzzzjsz2s(j)
                                    End If
                                End If
                                ' If column 20 has three entries and columns 18 and 19 two each,
                                ' the third entry ends as "【柱ID :<id or .>,.,.;".
                                kdgkzzzdj2 = kdgkzzzdj2 & "【柱ID :" & If(zjid Is Nothing, ".", zjid.Id.ToString) & "," & kdgkzzzstz2 & "," & kdgkzzzzzm & ";"
                            Next

                            ' Id was set when j was 0, so this text is written onto the first
                            ' element of the span only.
                            RevitDBOClass.SetPropertyValue(Id, "附加筋起始筋", kdgkzzzdj2.TrimEnd(";"), RebarFunc.PubModule.m_doc)
                        End If
                    Next

                    ' Crossing elements that are not supports of any span in the group.
                    Dim subKzl As New List(Of ElementId)
                    For Each tmp As ElementId In jgList
                        If Not zylist.Contains(tmp) Then
                            subKzl.Add(tmp)
                        End If
                    Next
                    subKzl.Distinct()
                    ' Each id is prefixed with a comma, so ids 7 and 9 give ",7,9".
                    Dim kzlbs As String = ""
                    If subKzl.Count > 0 Then
                        For Each tmp As ElementId In subKzl
                            kzlbs = kzlbs & "," & tmp.ToString
                        Next
                    End If
                    ' The trailing comma is removed before splitting so no empty id reaches CInt.
                    Dim gjIds As String() = gjbs.TrimEnd(",").Split(",")
                    For Each gjId As String In gjIds
                        ' ElementId.ToString yields the integer value, so CInt rebuilds the same
                        ' id.
                        Dim gjElement As Element = RebarFunc.PubModule.m_doc.GetElement(New ElementId(CInt(gjId)))
                        ' Every span element in the group receives the full group list, trailing
                        ' comma included.
                        RevitDBOClass.SetPropertyValue(gjElement, "梁跨构件ID", gjbs, RebarFunc.PubModule.m_doc)
                        ' The crossing list is written only when at least one crossing element
                        ' remains.
                        If kzlbs <> "" Then
                            RevitDBOClass.SetPropertyValue(gjElement, "相交构件ID", kzlbs, RebarFunc.PubModule.m_doc)
                        End If
                    Next
                Catch ex As Exception

                End Try
            Next

            tran.Commit()

            ' Lists each unknown id once, including ids missed in column 20 and in support
            ' columns.
            If WrongElement.Count > 0 Then
                Dim strMsg As String = ""
                For Each tmp As String In WrongElement
                    strMsg = strMsg & tmp & ";"
                Next
                MsgBox(strMsg & ":柱构件ID没有找到相关的构件", MsgBoxStyle.OkOnly, "提示")
            End If
        Catch ex As Exception
            ' Rolls back only a transaction that was started and has not ended; the database
            ' statements already run are not affected.
            If tran IsNot Nothing AndAlso tran.HasStarted() AndAlso Not tran.HasEnded() Then
                tran.RollBack()
            End If
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        End Try
    End Sub

    '导入下料单格式的信息
    Private Sub ColumnInformationImport(ByVal curSheet As HSSFSheet, ByVal dicId As Dictionary(Of String, Element))

        ' One ColumnDataClass per column; rows with an empty column 2 belong to the previous
        ' column.
        Dim colList As New List(Of ColumnDataClass)
        Dim colda As ColumnDataClass = Nothing

        ' Same layout as the beam sheet: data starts at row index 2.
        For zz As Integer = 2 To curSheet.LastRowNum
            Dim curRow As HSSFRow = curSheet.GetRow(zz) '行
            If curRow Is Nothing Then Continue For

            Dim Id As String = ""
            If curRow.GetCell(2) IsNot Nothing Then
                Id = curRow.GetCell(2).ToString
            End If
            ' A non-empty column 2 starts a new column record, which is added to colList at once
            ' and filled further by the rows that follow.
            If Not Id = "" Then
                colda = New ColumnDataClass()
                colda.Id = Id '柱ID
                Dim zbjzb As String = ""
                If curRow.GetCell(4) IsNot Nothing Then
                    zbjzb = curRow.GetCell(4).ToString
                End If
                colda.zbjzb = zbjzb

                Dim zj As String = ""
                If curRow.GetCell(5) IsNot Nothing Then
                    zj = curRow.GetCell(5).ToString
                End If
                colda.zj = zj

                Dim kzdj As String = ""
                If curRow.GetCell(7) IsNot Nothing Then
                    kzdj = curRow.GetCell(7).ToString
                End If
                colda.kzdj = kzdj

                Dim hntqd As String = ""
                If curRow.GetCell(8) IsNot Nothing Then
                    hntqd = curRow.GetCell(8).ToString
                End If
                colda.hntqd = hntqd
                If curRow.GetCell(10) IsNot Nothing Then
                    If Not curRow.GetCell(10).ToString = "" Then
                        colda.gj.Add(curRow.GetCell(10).ToString)
                    End If
                End If

                colList.Add(colda)
            Else
                ' Continuation rows add their column-10 text to the current record; if such a row
                ' comes before any id row, colda is Nothing and the call fails.
                If curRow.GetCell(10) IsNot Nothing Then
                    If Not curRow.GetCell(10).ToString = "" Then
                        colda.gj.Add(curRow.GetCell(10).ToString)
                    End If
                End If
            End If

        Next


    End Sub

    '导入下料单格式的信息
    Private Sub BoardInformationImport(ByVal curSheet As HSSFSheet, ByVal dicId As Dictionary(Of String, Element))

    End Sub

    ''' <summary>
    ''' Normalises wording before validation: "相同" and "加密" are removed and "和" and "~" become "-",
    ''' so "1~3" becomes "1-3".
    ''' </summary>
    Private Function GetNewValue(ByVal gjxx As String) As String
        Dim val As String = gjxx
        val = val.Replace("相同", "")
        val = val.Replace("和", "-")
        val = val.Replace("~", "-")
        val = val.Replace("加密", "")
        Return val
    End Function

    ''' <summary>
    ''' Returns the normalised text when CommonFunction.NewVerifyGirderSteel accepts it for the
    ''' given key, otherwise an empty string, so rejected cells behave like empty ones later.
    ''' </summary>
    Private Function GetBeamNewValue(ByVal key As String, ByVal gjxx As String) As String
        Dim value As String = GetNewValue(gjxx)
        If CommonFunction.NewVerifyGirderSteel(value, key, False) Then
            Return value
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Resolves a sheet id to an element or Nothing; empty ids return Nothing without being
    ''' recorded.
    ''' </summary>
    Private Function GetRevitElement(ByVal dic As Dictionary(Of String, Element), ByVal Id As String) As Element
        If dic.ContainsKey(Id) Then
            Return dic(Id)
        Else
            If Not Id = "" Then
                If Not WrongElement.Contains(Id) Then
                    WrongElement.Add(Id)
                End If
            End If

            Return Nothing
        End If
    End Function

    ''''数组排序
    ''直接插入排序
    Private Sub InsertSort(a As Integer())
        ' Ascending insertion sort in place; each pass takes a(i + 1) and shifts larger earlier
        ' items one step right, so [3,1,2] becomes [1,3,2] and then [1,2,3].
        Dim i As Integer, j As Integer, temp As Integer
        ' For arrays of zero or one item the loop runs no passes.
        For i = 0 To a.Count - 2
            j = i
            temp = a(i + 1)
            '内循环作用1：向后移动
            '内循环作用2：找到插入位置
            While j >= 0
                ' Stops at the first item not greater than temp, which keeps equal values in their
                ' original order.
                If a(j) > temp Then
                    a(j + 1) = a(j)
                    j -= 1
                Else
                    Exit While
                End If
            End While
            '插入
            a(j + 1) = temp
        Next
    End Sub

    ''快速排序
    Private Sub QuickSort(a As Integer())
        ' Sorts the whole array in ascending order; for an empty array endIndex is -1 and nothing
        ' happens.
        QuickSort_1(a, 0, a.Count - 1)
    End Sub

    Private Sub QuickSort_1(a As Integer(), beginIndex As Integer, endIndex As Integer)
        ' Ranges of zero or one item are already sorted and end the recursion.
        If beginIndex < endIndex Then
            ' The pivot lands at its final index, so both recursive calls leave that index out.
            Dim tmp As Integer = partsort_hoare(a, beginIndex, endIndex)
            QuickSort_1(a, beginIndex, tmp - 1)
            QuickSort_1(a, tmp + 1, endIndex)
        End If
    End Sub

    ''另一种方法
    Private Function partsort_hoare(a As Integer(), beginIndex As Integer, endIndex As Integer) As Integer
        Dim temp As Integer
        ' The first item of the range is the pivot and stays in place until the final swap.
        Dim base As Integer = beginIndex
        While beginIndex < endIndex
            ' Scanning from the right first means the meeting index holds a value no greater than
            ' the pivot, which makes the final swap correct.
            While beginIndex < endIndex And a(endIndex) > a(base)
                endIndex -= 1
            End While
            While beginIndex < endIndex And a(beginIndex) <= a(base)
                beginIndex += 1
            End While
            temp = a(beginIndex)
            a(beginIndex) = a(endIndex)
            a(endIndex) = temp
        End While
        ' For [3,5,1] the scans swap 5 and 1 to give [3,1,5], meet at index 1, and this swap gives
        ' [1,3,5] with 1 returned.
        temp = a(beginIndex)
        a(beginIndex) = a(base)
        a(base) = temp
        base = beginIndex
        Return base
    End Function

End Class
