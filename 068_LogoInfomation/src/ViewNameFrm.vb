' Dialog that proposes and checks a unique view name. On load it reads the Prj_TagInformation row
' whose prjname equals ComponentType, seeding default rows first if the table is empty. It then
' collects the names of the document's plan, section and 3D views into ListName. It fills TextBox1
' with that row's prjvalue plus the first unused counter. On OK the typed name is checked against
' ListName and a set of forbidden characters. Callers must set doc and ComponentType before
' showing the form, since loading uses both.
Imports Autodesk.Revit.DB
Imports SqlDbOperating
Public Class ViewNameFrm
    ''' <summary>
    ''' Filled during load; the duplicate check in Button1_Click only covers the plan, section and
    ''' 3D view names gathered then.
    ''' </summary>
    Public ListName As New List(Of String)
    Public doc As Document = doc
    Public ComponentType As String
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim str = TextBox1.Text.ToString
        If str = "" Then
            MsgBox("请输入名称！", , "提示")
            Return
        Else
            ' The comparison is exact and case-sensitive, since List.Contains uses ordinal string
            ' equality.
            If ListName.Contains(str) Then
                MsgBox("名称重复，请重新输入！", , "提示")
                Return
            End If
        End If
        ' Any single occurrence of one of these characters rejects the name; InStr returns a
        ' 1-based position, or 0 when absent.
        Dim lsit As New List(Of String)
        lsit.Add("\")
        lsit.Add(":")
        lsit.Add("；")
        lsit.Add(";")
        lsit.Add("{")
        lsit.Add("}")
        lsit.Add("[")
        lsit.Add("]")
        lsit.Add("<")
        lsit.Add(">")
        lsit.Add("?")
        lsit.Add("`")
        lsit.Add("~")
        lsit.Add("|")
        lsit.Add("*")
        lsit.Add("/")
        lsit.Add("""")
        For Each item In lsit
            If InStr(str, item) > 0 Then
                MsgBox("名称不能包含下列任一字符：  " & vbLf & "\ : {} [] ; < > ? ` ~ | * / " & """" & vbLf & "也不能包含任何不可打印的字符", , "Revit")
                Return
            End If
        Next
        ' A failed check returns early and leaves the dialog open; setting DialogResult here hands
        ' OK back to a modal caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Pressing Enter on the focused button runs the same validation as a click.
    ''' </summary>
    Private Sub Button1_KeyDown(sender As Object, e As KeyEventArgs) Handles Button1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Button1_Click(sender, e)
        End If
    End Sub

    Private Sub ViewNameFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Single quotes are doubled so the literal stays well-formed, e.g. a'b becomes a''b.
        Dim str As String = "select *from Prj_TagInformation where prjname=N'" & Replace(ComponentType, "'", "''") & "'"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(str, ds, Nothing)
        ' Defaults are seeded only when no row matched, ComponentType is non-empty and the whole
        ' table is empty; a populated table without a match leaves ds with no rows.
        If ds.Tables(0).Rows.Count < 1 And ComponentType <> "" Then
            Dim ModTagSet As New List(Of TagStteingClass)()
            str = "Select *from Prj_TagInformation"
            Dim dsAll As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(str, dsAll, Nothing)
            If dsAll.Tables(0).Rows.Count = 0 Then
                str = "insert into Prj_TagInformation values('柱','结构柱标注图')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('墙','结构墙标注图')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('梁','结构梁标注图')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('板','结构板标注图')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('标记格式','0')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('数字型','1')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('文本型','构件类型+数字')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('标记顺序','0')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('标注图中构件名称设置','0')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('其它','结构标注图')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                str = "insert into Prj_TagInformation values('钢筋标注样式','1')"
                g_db.ExecSQLPara(str, True, "", CommandType.Text)
                ' The query is run again so ds holds the newly seeded row when ComponentType
                ' matches one of the seeded names.
                str = "select *from Prj_TagInformation where prjname=N'" & Replace(ComponentType, "'", "''") & "'"
                ds = Nothing
                g_db.SqlParameters.Clear()
                g_db.QueryInterfacePara(str, ds, Nothing)
            End If
        End If

        Dim listAllview As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToElements()
        listAllview.AddRange(New FilteredElementCollector(doc).OfClass(GetType(ViewSection)).ToElements())
        listAllview.AddRange(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements())
        If listAllview IsNot Nothing Then
            For Each item In listAllview
                Dim newview As View = item
                ListName.Add(newview.Name)
            Next
        End If
        Dim I As Integer = 1
        Try
            TextBox1.Text = ds.Tables(0).Rows(0).Item("prjvalue") + I.ToString
            Do While ListName.Contains(TextBox1.Text)
                I = I + 1
                TextBox1.Text = ds.Tables(0).Rows(0).Item("prjvalue") + I.ToString
            Loop
        Catch ex As Exception
            TextBox1.Text = "{三维}"
        End Try
    End Sub
End Class
