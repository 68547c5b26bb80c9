' Exports default records from four tables as a text file of SQL INSERT statements, one per line,
' each ending in a semicolon. Each loader selects rows whose id or pid is above 20000 and rebuilds
' them as positional INSERT statements with their string values quoted. ExcuteExportSQL joins the
' four lists in a fixed order and asks for a target file. It writes nothing and shows no dialog
' when no rows match.
Imports System.IO
Imports System.Windows.Forms
Imports RebarEngine
Imports SqlDbOperating
Imports SqlDB

Public Class ExportLimbSQL

    Public Shared Sub ExcuteExportSQL()
        Dim SQLs = GetExportLimbSQL()
        ' If no rows match, the method returns before the save dialog is shown.
        If SQLs.Count = 0 Then
            Exit Sub
        End If

        Dim pSaveFileDialog As New SaveFileDialog()

        Dim filename As String = PubModule.CalDoc.PrjFileInfo.PrjectName
        pSaveFileDialog.Filter = Path.GetFileNameWithoutExtension(filename) & "(*.txt)|*.txt"
        pSaveFileDialog.DefaultExt = "txt"
        pSaveFileDialog.Title = "导出txt"
        pSaveFileDialog.FileName = Path.GetFileNameWithoutExtension(filename)
        ' Keeps the project path up to and including its last backslash, so "folder\name.cxt"
        ' opens the dialog in "folder\".
        pSaveFileDialog.InitialDirectory = PubModule.CalDoc.PrjFileInfo.PrjectPathName.Substring(0, PubModule.CalDoc.PrjFileInfo.PrjectPathName.LastIndexOf("\") + 1)

        If (pSaveFileDialog.ShowDialog() = DialogResult.Cancel) Then Exit Sub
        ' StreamWriter creates the chosen file or overwrites it; the Using block closes it even if
        ' a write fails.
        Using sw As New StreamWriter(pSaveFileDialog.FileName)
            For Each item As String In SQLs
                sw.WriteLine(item & ";")
            Next
        End Using

    End Sub
    ''' <summary>
    ''' Statements come out in loader order: the defaultinfo rows first, then the jm, cj and gj rows
    ''' filtered by pid.
    ''' </summary>
    Private Shared Function GetExportLimbSQL() As List(Of String)
        Dim strList As New List(Of String)
        Dim infolist = Load_Info_SQL()
        strList.AddRange(infolist)
        Dim jmstrList = Load_JM_SQL()
        strList.AddRange(jmstrList)
        Dim cjstrList = Load_CJ_SQL()
        strList.AddRange(cjstrList)
        Dim cjstrList2 = Load_GJ_SQL()
        strList.AddRange(cjstrList2)
        Return strList
    End Function

    ''' <summary>
    ''' Builds one INSERT per defaultinfo row with id above 20000, with values in the order id,
    ''' zsname, classtype.
    ''' </summary>
    Private Shared Function Load_Info_SQL() As List(Of String)
        Dim sqlstr = "select * from gj_gjzs_defaultinfo where id>20000"
        Dim T As DataSet = Nothing
        g_db.SqlParameters.Clear()
        Call g_db.QueryInterfacePara(sqlstr, T, "")
        Dim list As New List(Of String)
        ' A query that yields no DataSet, no table or no rows gives an empty list rather than an
        ' error.
        If Not T Is Nothing AndAlso T.Tables.Count <> 0 Then
            If (T.Tables(0).Rows.Count <> 0) Then
                For Each row As Object In T.Tables(0).Rows
                    Dim id As String = row("id")
                    ' Doubling single quotes keeps text such as a'b inside the literal as 'a''b'.
                    Dim zsname As String = Replace(CStr(row("zsname")), "'", "''")
                    Dim classtype As String = Replace(CStr(row("classtype")), "'", "''")
                    Dim sql As String = $"insert into gj_gjzs_defaultinfo values ({id},'{zsname}','{classtype}')"

                    list.Add(sql)
                Next
            End If
        End If
        Return list
    End Function

    Private Shared Function Load_JM_SQL() As List(Of String)

        Dim sqlstr = "select * from gj_gjzs_Defaultjminfo where pid>20000"
        g_db.SqlParameters.Clear()
        Dim T As DataSet = Nothing
        Call g_db.QueryInterfacePara(sqlstr, T, "")
        Dim list As New List(Of String)
        If Not T Is Nothing AndAlso T.Tables.Count <> 0 Then
            If (T.Tables(0).Rows.Count <> 0) Then
                For Each row As Object In T.Tables(0).Rows
                    Dim Pid As Integer = row("pid")
                    Dim isline As Integer = row("isline")
                    ' Coordinates pass through CDbl and CStr, so they go into the statement
                    ' unquoted as numbers.
                    Dim X1str As String = CStr(CDbl(row("x1")))
                    Dim Y1str As String = CStr(CDbl(row("y1")))
                    Dim X2str As String = CStr(CDbl(row("x2")))
                    Dim Y2str As String = CStr(CDbl(row("y2")))
                    Dim X3str As String = CStr(CDbl(row("x3")))
                    Dim Y3str As String = CStr(CDbl(row("y3")))
                    ' VALUES has no column list, so the eight values must match the target table's
                    ' column order: pid, isline, then three x/y pairs.
                    Dim sql As String = $"insert into gj_gjzs_Defaultjminfo values({Pid},{isline},{X1str},{Y1str},{X2str},{Y2str},{X3str},{Y3str})"
                    list.Add(sql)
                Next
            End If
        End If
        Return list
    End Function

    Private Shared Function Load_CJ_SQL() As List(Of String)
        Dim sqlstr = "select * from gj_gjzs_Defaultcjinfo where pid>20000"

        g_db.SqlParameters.Clear()
        Dim T As DataSet = Nothing
        Call g_db.QueryInterfacePara(sqlstr, T, "")
        Dim list As New List(Of String)
        If Not T Is Nothing AndAlso T.Tables.Count <> 0 Then
            If (T.Tables(0).Rows.Count <> 0) Then
                For Each row As Object In T.Tables(0).Rows
                    Dim Pid As Integer = row("pid")
                    Dim id As Integer = row("id")
                    Dim linexh As String = Replace(CStr(row("linexh")), "'", "''")
                    Dim dfb As String = CStr(CDbl(row("dfb")))
                    Dim info As String = Replace(CStr(row("info")), "'", "''")
                    ' isjj is forced through CInt so the statement holds an integer literal, not
                    ' quoted text.
                    Dim isjj As String = CStr(CInt(row("isjj")))
                    Dim sql As String = $"insert into gj_gjzs_Defaultcjinfo values({Pid},{id},'{linexh}',{dfb},'{info}',{isjj})"
                    list.Add(sql)
                Next
            End If
        End If
        Return list
    End Function


    Private Shared Function Load_GJ_SQL() As List(Of String)
        Dim sqlstr = "select * from gj_gjzs_defaulgjtinfo where pid>20000"

        g_db.SqlParameters.Clear()
        Dim T As DataSet = Nothing
        Call g_db.QueryInterfacePara(sqlstr, T, "")
        Dim list As New List(Of String)
        If Not T Is Nothing AndAlso T.Tables.Count <> 0 Then
            If (T.Tables(0).Rows.Count <> 0) Then
                For Each row As Object In T.Tables(0).Rows
                    Dim Pid As Integer = row("pid")
                    Dim cjxh As String = Replace(CStr(row("cjxh")), "'", "''")
                    Dim info As String = Replace(CStr(row("info")), "'", "''")
                    ' Values are pid unquoted, then cjxh and info quoted, in the table's column
                    ' order.
                    Dim sql As String = $"insert into gj_gjzs_defaulgjtinfo values({Pid},'{cjxh}','{info}')"
                    list.Add(sql)
                Next
            End If
        End If
        Return list
    End Function

End Class
