' Hosts a bar-settings dialog that shows one settings sub-form at a time and can export or import
' the settings. Each radio button and the tab control call LoadFrom, which clears the matching
' host container, builds a new sub-form, docks it to fill and records the choice in
' selectedOption. Export copies the live database file to a chosen .cxgj file. Import opens a
' chosen .cxgj file as a second database and replaces the live rows of each listed table with that
' file's rows, then calls LoadFrom again with the recorded choice. Closing the dialog calls into
' RebarEngine for the support columns and the project manager's accuracy dictionary.
Imports System.IO

Public Class BarSettingOptionForm

    ''' <summary>
    ''' The import handler reads this to rebuild the sub-form the user was viewing. The Load handler
    ''' sets it before any button can be clicked, so the None value is replaced before it is used.
    ''' </summary>
    Private selectedOption As BarSettingOptions = BarSettingOptions.None

    ''' <summary>
    ''' When the dialog opens, the StellProportion view is put in SplitContainer2.Panel2 whether or
    ''' not a radio button has been checked yet.
    ''' </summary>
    Private Sub NewCommonNumber_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFrom(BarSettingOptions.StellProportion)
    End Sub

    ''' <summary>
    ''' Runs on every close. It passes SupportCol and CanNameCol to GirderSupportCol and clears the
    ''' calc accuracy dictionary, so code that runs after the dialog does not see entries made
    ''' before the close.
    ''' </summary>
    Private Sub NewCommonNumber_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RebarEngine.SqlRebarData.GirderSupportCol(RebarEngine.RebarDbUtility.SupportCol, RebarEngine.RebarDbUtility.CanNameCol)
        RebarEngine.PubModule.CalDoc.PrjMgr.ClearCalAccuracyDic()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked as well as the one being checked. The
    ''' Checked test means only the newly selected option builds a form, so one switch does not
    ''' build two.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_SteelProportion.CheckedChanged
        If RadioButton_SteelProportion.Checked Then

            LoadFrom(BarSettingOptions.StellProportion)
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_BarType.CheckedChanged
        If RadioButton_BarType.Checked Then
            LoadFrom(BarSettingOptions.BarType)
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_BHCSet.CheckedChanged
        If RadioButton_BHCSet.Checked Then
            LoadFrom(BarSettingOptions.BHCSetting)
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_CutLengths.CheckedChanged
        If RadioButton_CutLengths.Checked Then
            LoadFrom(BarSettingOptions.CutLengths)
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_HookSet.CheckedChanged
        If RadioButton_HookSet.Checked Then
            LoadFrom(BarSettingOptions.HookSet)
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_CalcPrecision.CheckedChanged
        If RadioButton_CalcPrecision.Checked Then
            LoadFrom(BarSettingOptions.CalcPrecision)
        End If
    End Sub

    ''' <summary>
    ''' Index 0 has no case, so going back to the first tab leaves its content as it was. Indexes 1
    ''' to 4 build a new form for their tab page each time the tab is selected. They also change
    ''' selectedOption, so an import made after that reloads the tab's form and not the panel's.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged


        Select Case TabControl1.SelectedIndex
            Case 1
                LoadFrom(BarSettingOptions.AnchorSetting)
            Case 2
                LoadFrom(BarSettingOptions.LapJointSetting)
            Case 3
                LoadFrom(BarSettingOptions.UserCalcSet)
            Case 4
                LoadFrom(BarSettingOptions.UserNodeSet)
        End Select

    End Sub
    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_BendSet.CheckedChanged
        If RadioButton_BendSet.Checked Then
            LoadFrom(BarSettingOptions.BendSet)
        End If
    End Sub
    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_BeamSupportSet.CheckedChanged
        If RadioButton_BeamSupportSet.Checked Then
            LoadFrom(BarSettingOptions.BeamSupportSet)
        End If
    End Sub
    ''' <summary>
    ''' Each case first clears its host so only one sub-form sits in it, then adds a new instance on
    ''' every call. Options set from radio buttons go into SplitContainer2.Panel2, and options set
    ''' from tabs go into their own TabPage.
    ''' </summary>
    Private Sub LoadFrom(ByVal mOption As BarSettingOptions)

        selectedOption = mOption

        Select Case mOption
            Case BarSettingOptions.StellProportion
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New StellProportion
                ' A Form must have TopLevel set to False before it can be added to another
                ' control's Controls collection. WinForms throws an ArgumentException otherwise.
                selectForm.TopLevel = False
                selectForm.Dock = DockStyle.Fill
                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Show()

            Case BarSettingOptions.AnchorSetting
                TabPage2.Controls.Clear()
                Dim form As New AnchorSettingForm
                TabPage2.Controls.Add(form)
                form.Dock = DockStyle.Fill
                ' rabLab is checked after the form has been added to TabPage2, so the anchor form
                ' opens with that choice already selected.
                form.rabLab.Checked = True
                form.Show()

            Case BarSettingOptions.LapJointSetting

                TabPage3.Controls.Clear()
                Dim selectForm As New LapJointSettingForm
                selectForm.Dock = DockStyle.Fill
                TabPage3.Controls.Add(selectForm)
                ' init is called after the form is hosted and before Show, with the LapJoint
                ' property type and two zero arguments.
                selectForm.init(RebarEngine.EPropertyType.LapJoint, 0, 0)
                selectForm.Show()

            Case BarSettingOptions.BarType
                SplitContainer2.Panel2.Controls.Clear()


                Dim selectForm As New BarTypeForm
                selectForm.Dock = DockStyle.Fill
                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Show()
            Case BarSettingOptions.BHCSetting
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New BHCSettingForm
                selectForm.Dock = DockStyle.Fill
                SplitContainer2.Panel2.Controls.Add(selectForm)
                ' As with HookSettingForm below, Init runs after the form is added and before it
                ' is shown.
                selectForm.Init()
                selectForm.Show()
            Case BarSettingOptions.UserNodeSet
                TabPage5.Controls.Clear()


                Dim selectForm As New UserNodeSet
                selectForm.Dock = DockStyle.Fill
                ' The padding is 10 on the left, top and right and 0 on the bottom, with the same
                ' values as UserCalcSet.
                selectForm.Padding = New Padding(10, 10, 10, 0)
                TabPage5.Controls.Add(selectForm)

                selectForm.Show()

            Case BarSettingOptions.CalcPrecision
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New CalcPrecisionSet
                selectForm.TopLevel = False


                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Dock = DockStyle.Fill
                selectForm.Show()
            Case BarSettingOptions.UserCalcSet

                TabPage4.Controls.Clear()
                Dim selectForm As New UserCalcSet

                TabPage4.Controls.Add(selectForm)
                selectForm.Dock = DockStyle.Fill
                selectForm.Padding = New Padding(10, 10, 10, 0)

                selectForm.Show()
            Case BarSettingOptions.CutLengths
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New CutLengthsForm
                selectForm.Dock = DockStyle.Fill

                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Show()
            Case BarSettingOptions.HookSet
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New HookSettingForm
                selectForm.Dock = DockStyle.Fill

                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.init()
                selectForm.Show()
            Case BarSettingOptions.BendSet
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New BendSettingForm
                selectForm.Dock = DockStyle.Fill
                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Show()

            Case BarSettingOptions.BeamSupportSet
                SplitContainer2.Panel2.Controls.Clear()
                Dim selectForm As New BeamSupportSettingForm
                selectForm.Dock = DockStyle.Fill
                SplitContainer2.Panel2.Controls.Add(selectForm)
                selectForm.Show()

        End Select
    End Sub

    Private Sub BtnExport_Click(sender As Object, e As EventArgs) Handles BtnExport.Click
        Dim sfd = New SaveFileDialog
        sfd.Filter = "钢筋设置(*.cxgj)|*.cxgj"
        sfd.Title = "钢筋设置"
        sfd.FileName = "钢筋设置"
        If sfd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim strFileName As String = sfd.FileName
        If File.Exists(strFileName) Then
            File.Delete(strFileName)
        End If

        ' The live connection's DataSource is used as a source file path. The export is therefore
        ' a byte copy of the whole database file, not only the tables that import reads back.
        Dim constr As String = SqlDbOperating.SqlPublicModule.g_db.m_cn.DataSource.ToString()

        Dim strNewFileName As String = strFileName

        ' The third argument, True, allows the copy to overwrite an existing target file.
        File.Copy(constr, strNewFileName, True)
        MsgBox("钢筋设置导出成功！", , "提示")
        Return

    End Sub

    Private Sub BtnImport_Click(sender As Object, e As EventArgs) Handles BtnImport.Click
        Dim sfd = New OpenFileDialog
        sfd.Filter = "钢筋设置(*.cxgj)|*.cxgj"
        sfd.Title = "钢筋设置"

        If sfd.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim constr As String = sfd.FileName

        ' This is a separate connection to the chosen file, apart from the global g_db that
        ' receives the rows. Finally disposes it even when a query fails.
        Dim db = New SqlDB.DbClass
        Try
        db.DbLogin(constr, "YOUR_DB_PASSWORD")

        ' Tables are replaced in the order of this list, one at a time.
        Dim tabList As New List(Of String)
        tabList.Add("ins_cpt_item_rebar_proportion")
        tabList.Add("gj_calcPrecision")
        tabList.Add("ins_cpt_item_rebar_bhchd")
        tabList.Add("ins_cpt_item_rebar_dcjtcd")
        tabList.Add("ins_cpt_item_rebar_djRuleSz")
        tabList.Add("ins_cpt_item_rebar_ll")
        tabList.Add("ins_cpt_item_rebar_jbmgsz")
        tabList.Add("ins_cpt_item_rebar_lab")
        tabList.Add("ins_cpt_item_rebar_la")
        tabList.Add("ins_cpt_item_rebar_labe")
        tabList.Add("ins_cpt_item_rebar_lae")
        tabList.Add("ins_cpt_item_rebar_wghd")
        tabList.Add("ins_cpt_item_rebar_wqhd")
        tabList.Add("ins_cpt_item_rebar_node")
        tabList.Add("ins_cpt_item_rebar_calcSet")
        tabList.Add("ins_cpt_item_rebar_wghd")
        tabList.Add("ins_cpt_item_rebar_wghd1")
        tabList.Add("pub_cpt_GridSetting")
        For Each tabName As String In tabList

            Dim qureDs As New DataSet
            Dim queStr As String = "select * from " & tabName
            db.SqlParameters.Clear()
            db.QueryInterfacePara(queStr, qureDs, "")

            ' If the file yields no table, the live table is skipped and keeps its rows. The
            ' delete below runs only when there are rows to copy.
            If qureDs Is Nothing OrElse qureDs.Tables.Count = 0 Then
                Continue For
            End If

            ' Every live row is removed before the file's rows are inserted, so the result is a
            ' full replacement and not a merge.
            Dim delStr As String = "delete from " & tabName
            SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
            SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(delStr, True, "", CommandType.Text)
            For Each Row As DataRow In qureDs.Tables(0).Rows
                Dim valStr As String = ""
                ' Values are added by position and the INSERT has no column list. The file's table
                ' must therefore have the same number and order of columns as the live table.
                For i As Integer = 0 To Row.ItemArray.Length - 1
                    If Row.IsNull(i) Then
                        valStr += "NULL,"
                    Else
                        ' Doubling single quotes keeps a value as one SQL literal. For example,
                        ' the text a'b becomes 'a''b'.
                        valStr += "'" + Row.Item(i).ToString().Replace("'", "''") + "',"
                    End If
                Next
                ' The trailing comma is trimmed and line feeds are removed. For example, a row of
                ' 1, null and x builds "'1',NULL,'x'," and becomes "'1',NULL,'x'".
                If valStr IsNot Nothing AndAlso valStr <> "" Then valStr = valStr.TrimEnd(",").Replace(vbLf, "")
                Dim insStr As String = "insert into " & tabName & " values(" & valStr & ")"
                SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
                SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(insStr, True, "", CommandType.Text)
            Next
        Next
        ' The message is shown only after every table in the list has been processed without an
        ' exception.
        MsgBox("导入成功！", , "提示")
        Finally
            db.Dispose()
        End Try
        ' This is reached only when no exception escaped the Try. It rebuilds the current sub-form
        ' so the values it shows come from the replaced rows.
        LoadFrom(selectedOption)

    End Sub
End Class
