''' <summary>
''' Shows the ceiling-height parameter row ("吊顶高度(mm)") in grdComHeight and writes the user's edit
''' back into the shared fields DDTZClass.IsProper and DDTZClass.DDGD. The caller sets type and id4
''' before showing the form. On Load, Loadlay_cpt_property picks a source table from id4 and the
''' sign of type, then fills the grid as name, flag and value columns. OK copies the flag and value
''' of the first matching row and closes with OK only if they pass validation. Cancel closes with
''' Cancel and writes nothing.
''' </summary>
Public Class DDTZDlg
    ''' <summary>
    ''' A positive type reads item properties whose pid equals type. Zero or negative reads public
    ''' component properties through Math.Abs(type).
    ''' </summary>
    Public type As Integer = 0
    Public id As Integer = 0
    ''' <summary>
    ''' Any id4 above zero takes precedence over type: the row then comes from lay_Param with its
    ''' stored isProper flag.
    ''' </summary>
    Public id4 As Integer = 0
    Dim IsRight As Boolean = False

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim i As Integer = 0
        ' Only the first row named "吊顶高度(mm)" is read. If none exists, DDTZClass keeps whatever
        ' values it held before.
        For i = 0 To grdComHeight.Rows.Count - 1
            If CStr(grdComHeight.Rows.Item(i).Cells(0).Value) = "吊顶高度(mm)" Then
                DDTZClass.IsProper = CInt(grdComHeight.Rows.Item(i).Cells(1).Value)
                DDTZClass.DDGD = CStr(grdComHeight.Rows.Item(i).Cells(2).Value)
                Exit For
            End If
        Next
        ' A flag of 1 skips validation. For example, flag 1 with value "abc" still closes with OK.
        If DDTZClass.IsProper = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        ' "2800" passes IsNumeric. An empty string fails it and shows the message, and the dialog
        ' stays open for correction.
        If IsNumeric(DDTZClass.DDGD) OrElse DDTZClass.DDGD = "随附加尺寸" Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MsgBox("输入值不合法", MsgBoxStyle.Information, "算量")
            Exit Sub
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DDTZDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loadlay_cpt_property(id)
    End Sub
    Private Sub Loadlay_cpt_property(ByVal id As Integer)
        If type > 0 Then
            Dim dsTmp As DataSet = Nothing
            Dim sql As String = ""
            Dim count As Integer = 0
            If id4 > 0 Then
                sql = "select isProper,name,value from lay_Param where pid=? and (name='吊顶高度(mm)') order by pid "
                g_db.SqlParameters.Clear()
                ' The shared g_db parameter list is cleared first so that values from an earlier
                ' query do not bind to this statement's single "?".
                g_db.SqlParameters.Add(id4, Nothing, Nothing, Nothing)
                ' A failed query or an empty result returns before Rows.Clear, so the grid keeps
                ' whatever rows it already had.
                If Not (g_db.QueryInterfacePara(sql, dsTmp, "构件砼强度调整出错！")) Then Exit Sub
                If dsTmp.Tables(0).Rows.Count = 0 Then Exit Sub
                grdComHeight.Rows.Clear()
                count = dsTmp.Tables(0).Rows.Count
                If count = 0 Then Exit Sub

                For i As Integer = 0 To dsTmp.Tables(0).Rows.Count - 1
                    grdComHeight.Rows.Add(New Object() {dsTmp.Tables(0).Rows(i).Item("name"), _
                                                CInt(dsTmp.Tables(0).Rows(i).Item("isProper")), _
                                                dsTmp.Tables(0).Rows(i).Item("value")})
                Next
            Else
                ' ins_cpt_item_property has no isProper column, so the flag column below is fixed
                ' at 1. That means OK accepts these values without the numeric check.
                sql = "select name,value from ins_cpt_item_property where pid=? and (name='吊顶高度(mm)') order by id "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
                If Not (g_db.QueryInterfacePara(sql, dsTmp, "构件高度调整出错！")) Then Exit Sub
                If dsTmp.Tables(0).Rows.Count = 0 Then Exit Sub
                grdComHeight.Rows.Clear()
                count = dsTmp.Tables(0).Rows.Count
                If count = 0 Then Exit Sub

                For i As Integer = 0 To dsTmp.Tables(0).Rows.Count - 1
                    grdComHeight.Rows.Add(New Object() {dsTmp.Tables(0).Rows(i).Item("name"), _
                                                       1, _
                                                dsTmp.Tables(0).Rows(i).Item("value")})
                Next
            End If

        Else
            If id4 > 0 Then
                Dim sql As String = ""
                Dim ds As DataSet = Nothing
                sql = "select isProper,name,value from lay_Param where pid=? and (name='吊顶高度(mm)') order by pid "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(id4, Nothing, Nothing, Nothing)
                If Not (g_db.QueryInterfacePara(sql, ds, "构件砼强度调整出错！")) Then Exit Sub
                If ds.Tables(0).Rows.Count = 0 Then Exit Sub
                grdComHeight.Rows.Clear()
                If ds.Tables(0).Rows.Count = 0 Then Exit Sub

                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    grdComHeight.Rows.Add(New Object() {ds.Tables(0).Rows(i).Item("name"), _
                                                CInt(ds.Tables(0).Rows(i).Item("isProper")), _
                                                ds.Tables(0).Rows(i).Item("value")})
                Next
            Else
                Dim sql As String = ""
                Dim dsTmp As DataSet = Nothing
                ' The join matches the property rows to the item through their shared pid. With
                ' type -15, for example, the query uses b.id = 15.
                sql = "select a.name,a.value from pub_cpt_property a ,pub_cpt_item b where b.id=? and b.pid=a.pid and a.name='吊顶高度(mm)'"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Math.Abs(type), Nothing, Nothing, Nothing)
                If Not (g_db.QueryInterfacePara(sql, dsTmp, "构件砼强度调整出错！")) Then Exit Sub
                If dsTmp.Tables(0).Rows.Count = 0 Then Exit Sub
                grdComHeight.Rows.Clear()
                If dsTmp.Tables(0).Rows.Count = 0 Then Exit Sub

                For i As Integer = 0 To dsTmp.Tables(0).Rows.Count - 1
                    ' As in the other item-property branch, the flag is fixed at 1, so OK returns
                    ' this value unvalidated unless the user edits the flag cell.
                    grdComHeight.Rows.Add(New Object() {dsTmp.Tables(0).Rows(i).Item("name"), _
                                                       1, _
                                                dsTmp.Tables(0).Rows(i).Item("value")})
                Next
            End If
        End If

    End Sub
End Class
