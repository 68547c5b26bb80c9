''' <summary>
''' Dialog that shows the calculation rule and condition for the count item named by CountStr within
''' group type GrpType. Callers must set CountStr, GrpType and PForm before showing it, because the
''' Load handler reads all three. Load first sets whether the ZDYformula button is visible, then
''' fills the two text boxes from GetCaleRuleStr and GetCaleDesingStr. Each query clears the shared
''' g_db.SqlParameters list and then adds values in the same order as the ? placeholders.
''' </summary>
Public Class CountRuleForm
    Public CountStr As String
    Public GrpType As Integer
    ''' <summary>
    ''' GetCaleRuleStr overwrites this with PForm.CPid in its 46–47 and 58–67 branch.
    ''' </summary>
    Public gid As Integer = 0
    Public PForm As ProperForm

    Private Sub ButtonCanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Groups 46–47 and 58–67 first look up the pub_PCcount id for CountStr. They then read names
    ''' from ins_PCcount for the current gid and that id, and fall back to pub_PCJCcount names for
    ''' the id when there are none. All other groups read a single CalcRule through pub_cpt_count
    ''' and then pub_cpt_count_proper. Every early return happens before str is assigned, so a
    ''' failed or empty query gives "".
    ''' </summary>
    Public Function GetCaleRuleStr() As String
        '取计算规则
        Dim ssql As String
        Dim str As String
        Dim i As Integer, k As Integer


        str = ""
        Select Case GrpType
            Case 46 To 47, 58 To 67
                Dim dsTemp As New DataSet
                Dim dsParam As New DataSet

                ssql = "select id from pub_PCcount where name=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CountStr, Nothing)
                If Not g_db.QueryInterfacePara(ssql, dsTemp, "查询计算项目规则方法出错！") Then Return str
                If dsTemp.Tables(0).Rows.Count = 0 Then Return str

                gid = PForm.CPid
                ssql = "select name from ins_PCcount where gid=? and pid=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(gid, Nothing)
                ' Only the first row's id is used, so duplicate names in pub_PCcount resolve to
                ' the first match.
                g_db.SqlParameters.Add(CInt(dsTemp.Tables(0).Rows(0).Item("id")), Nothing)
                If Not g_db.QueryInterfacePara(ssql, dsParam, "查询计算项目规则方法出错！") Then Return str
                If dsParam.Tables(0).Rows.Count = 0 Then '未做项目含参数化此条件算法
                    ssql = "select name from pub_PCJCcount where pid=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CInt(dsTemp.Tables(0).Rows(0).Item("id")), Nothing)
                    ' Clearing the rows lets the fallback query refill the same DataSet, so
                    ' Rows(0) below is a pub_PCJCcount row.
                    dsTemp.Clear()
                    If Not g_db.QueryInterfacePara(ssql, dsTemp, "查询计算项目规则方法出错！") Then Return str
                    If dsTemp.Tables(0).Rows.Count = 0 Then Return str

                    ' The first name seeds the string and the loop starts at k=1, adding "+name"
                    ' each time. For example, rows A, B, C give "A+B+C", and a single row gives no
                    ' "+".
                    str = dsTemp.Tables(0).Rows(0).Item("name")
                    If (dsTemp.Tables(0).Rows.Count > 1) Then
                        For k = 1 To dsTemp.Tables(0).Rows.Count - 1
                            str = str & "+" & dsTemp.Tables(0).Rows(k).Item("name")
                        Next k
                    End If

                Else
                    ' Parameterised names are joined with the same "+" rule.
                    str = dsParam.Tables(0).Rows(0).Item("name")
                    If (dsParam.Tables(0).Rows.Count > 1) Then
                        For k = 1 To dsParam.Tables(0).Rows.Count - 1
                            str = str & "+" & dsParam.Tables(0).Rows(k).Item("name")
                        Next k
                    End If
                End If


            Case Else
                Dim ds As New DataSet

                ssql = "select id from pub_cpt_count where pid=? and name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(GrpType, Nothing)
                g_db.SqlParameters.Add(CountStr, Nothing)
                If Not g_db.QueryInterfacePara(ssql, ds, "查询计算项目规则方法出错！") Then Return str
                If ds.Tables(0).Rows.Count = 0 Then Return str

                ssql = "select CalcRule from pub_cpt_count_proper where CountID=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(0).Item("id")), Nothing)
                ' The DataSet is reused, so clearing it makes the next Rows(0) a
                ' pub_cpt_count_proper row.
                ds.Clear()
                If Not g_db.QueryInterfacePara(ssql, ds, "查询计算项目规则方法出错！") Then Return str
                If ds.Tables(0).Rows.Count = 0 Then Return str

                ' If several proper rows exist, only the first CalcRule is shown.
                str = ds.Tables(0).Rows(0).Item("CalcRule")


        End Select

        GetCaleRuleStr = str

    End Function


    ''' <summary>
    ''' Uses the same two-step lookup as the Case Else branch of GetCaleRuleStr but reads CalcTerm.
    ''' Groups 46–47 and 58–67 always get "".
    ''' </summary>
    Private Function GetCaleDesingStr() As String
        Dim ssql As String
        Dim str As String = ""
        Select Case GrpType
            Case 46 To 47, 58 To 67
                str = ""
            Case Else
                Dim ds As New DataSet

                ssql = "select id from pub_cpt_count where pid=? and name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(GrpType, Nothing)
                g_db.SqlParameters.Add(CountStr, Nothing)

                If Not g_db.QueryInterfacePara(ssql, ds, "查询计算项目规则条件出错！") Then Return str
                If ds.Tables(0).Rows.Count = 0 Then Return str


                ssql = "select CalcTerm from pub_cpt_count_proper where CountID=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(ds.Tables(0).Rows(0).Item("id")), Nothing)
                ds.Clear()
                If Not g_db.QueryInterfacePara(ssql, ds, "查询计算项目规则条件出错！") Then Return str
                If ds.Tables(0).Rows.Count = 0 Then Return str

                str = ds.Tables(0).Rows(0).Item("CalcTerm")

        End Select


        Return str
    End Function

    Private Sub CountRuleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Select Case GrpType
            Case 46 To 47, 58 To 67
                ' Within these groups, the custom formula button is hidden only for these two
                ' count names.
                If CountStr = "窗面积" Or CountStr = "樘数" Then
                    ZDYformula.Visible = False
                Else
                    ZDYformula.Visible = True
                End If

            ' Groups 48 and 50–57 hide the button, the same as every other group outside 46–47 and
            ' 58–67.
            Case 48, 50 To 57
                ZDYformula.Visible = False

            Case Else
                ZDYformula.Visible = False

        End Select

        ' Both boxes are filled after the button's visibility is set, and each runs its own
        ' queries.
        TextCountRule.Text = GetCaleRuleStr()
        TextCountTerm.Text = GetCaleDesingStr()


    End Sub

    Private Sub TextCountRule_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextCountRule.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Assigning an empty ContextMenu on right-click replaces the text box's default edit
            ' menu, so no menu items appear.
            TextCountRule.ContextMenu = New System.Windows.Forms.ContextMenu
        End If
    End Sub

    Private Sub TextCountTerm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextCountTerm.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            TextCountTerm.ContextMenu = New System.Windows.Forms.ContextMenu
        End If
    End Sub

    Private Sub ZDYformula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZDYformula.Click
        Dim frm As New ZDYFormulaForm()
        ' Passes this form to the dialog so it can reach this form's members.
        frm.CForm = Me
        frm.ShowDialog()

    End Sub

    Private Sub BtnCalcRuleTZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalcRuleTZ.Click
        Dim frm As New CalcRuleDlg()
        ' Reads graphytype from the grid's current row, so PForm must have a selected row when
        ' this button is clicked.
        frm.graphyID = PForm.gridPubComponent.CurrentRow.Cells("graphytype").Value

        If frm.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
    End Sub
End Class
