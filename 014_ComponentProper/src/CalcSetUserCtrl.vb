' Edits a project's calculation settings and converts them to and from a flat list of PropertyData
' name/value pairs. On Load the two DataTables are built, the combo boxes get default selections,
' initTfSz fills the earthwork defaults, and Pro_Property then overwrites controls, the three
' DataGridView1 rows and table cells with matching entries from ListP, so Init must hand over the
' list before the control loads. Three radio buttons switch which grid is visible.
' SavePrj_Property walks the same controls and grids and appends one pair per setting, renaming a
' few keys so the next load finds them again. The grid handlers share PreValue and the
' IsShowTipFromChanging flag to reject blank or non-numeric edits and put the old value back
' without re-triggering themselves.
Imports DevExpress.XtraEditors
Imports RevitLib
Imports Autodesk.Revit.UI
Imports System.Data.OleDb
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports SolvoTixLib
Imports DevExpress.XtraGrid.Columns
Imports UserControlProject
Public Class CalcSetUserCtrl
    ''' <summary>
    ''' Earthwork table bound to GridControl1: column 0 names the row and the other four hold
    ''' coefficients as strings; it is rebuilt on each Load.
    ''' </summary>
    Dim TfDt As New DataTable '土方
    ''' <summary>
    ''' Name/value table bound to GridControl2; Pro_Property writes loaded values into rows 0 to 4
    ''' by position, so the order its rows are added in matters.
    ''' </summary>
    Dim JcgzDt As New DataTable '基础形式
    Public ListP As New List(Of PropertyData)
    Public doc As Document = Nothing
    Public tag1 As String = "来自属性表设置"

    Dim nodesTag As System.Text.StringBuilder

    Public Prj_PropertyCol As New Collection
    Public Prj_PropertyList As New List(Of PropertyData)
    ''' <summary>
    ''' Holds the value a cell of either grid had before the current edit began. Both grids
    ''' share it, and it is written back when an edit ends blank or non-numeric.
    ''' </summary>
    Public PreValue As String = Nothing '值改变前的值
    Public IsShowTipFrom As Boolean = False '是否为显示非法字符提示
    ''' <summary>
    ''' Set while a handler changes a cell value or the focus itself, so the CellValueChanged and
    ''' Focused...Changed handlers raised by those changes return at once instead of validating
    ''' again and showing a second message.
    ''' </summary>
    Public IsShowTipFromChanging As Boolean = False

    ''' <summary>
    ''' Only stores the list reference; nothing is read from it until Load calls Pro_Property, so
    ''' call this before the control is first shown, or ListP stays the empty list from its
    ''' initializer and only defaults appear.
    ''' </summary>
    Sub Init(ByRef ListP As List(Of PropertyData))
        Me.ListP = ListP

    End Sub

    Public Sub CalcSetUserCtrl_Load(sender As Object, e As EventArgs) Handles Me.Load
        TfDt = New DataTable
        TfDt.Columns.Add("土壤类别", GetType(String))
        TfDt.Columns.Add("定额系数", GetType(String))
        TfDt.Columns.Add("机械开挖", GetType(String))
        TfDt.Columns.Add("铺设密度", GetType(String))
        TfDt.Columns.Add("离结构距离", GetType(String))

        JcgzDt = New DataTable
        JcgzDt.Columns.Add("Gridcolumn1", GetType(String))
        JcgzDt.Columns.Add("Gridcolumn2", GetType(String))

        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(GridView1)
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(GridView2)
        Cmb大基坑开挖形式.SelectedIndex = 1
        Cmb土壤类别.SelectedIndex = 1
        Cmb坑槽开挖形式.SelectedIndex = 0
        Cmb挖土机械.SelectedIndex = 3
        Cmb是否计算钢丝网.SelectedIndex = 1
        Cmb外墙面是否满铺钢丝网.SelectedIndex = 1
        Cmb梁的计算方式.SelectedIndex = 1
        ' initTfSz must run before Pro_Property, because the earthwork keys look up TfDt rows by
        ' the name in column 0 and would find nothing in an empty table. The combo defaults above
        ' come first for the same reason: Pro_Property can then replace any of them with a stored
        ' value.
        initTfSz()
        Pro_Property()
    End Sub

    ''' <summary>
    ''' Clears TfDt and adds three default rows, each a name followed by four coefficients in column
    ''' order; clearing first keeps a repeat call from duplicating rows. The row named 基坑 is stored
    ''' under the key 三类土（接触能）, the name SavePrj_Property gives it.
    ''' </summary>
    Sub initTfSz()
        '土方施工
        TfDt.Rows.Clear()
        Dim r As DataRow = TfDt.NewRow
        r(0) = "基坑"
        r(1) = "1.15"
        r(2) = "95"
        r(3) = "95"
        r(4) = "9"
        TfDt.Rows.Add(r)
        r = TfDt.NewRow
        r(0) = "三类土"
        r(1) = "1.14"
        r(2) = "95"
        r(3) = "3.63"
        r(4) = "95"
        TfDt.Rows.Add(r)
        r = TfDt.NewRow
        r(0) = "88定额三类土"
        r(1) = "1.15"
        r(2) = "3.63"
        r(3) = "3.63"
        r(4) = "95"
        TfDt.Rows.Add(r)
        GridControl1.DataSource = TfDt
    End Sub

    ''' <summary>
    ''' Lays out fixed default rows, then applies each stored pair by name: combo and text settings
    ''' go straight to their controls, the DataGridView1 rows and TfDt rows take a comma list of
    ''' four parts, and JcgzDt rows take one value by index. Entries are applied in list order, so a
    ''' key repeated in ListP ends with its last value.
    ''' </summary>
    Sub Pro_Property()
        DataGridView1.Rows.Clear()

        ' Cell 0 holds the row name that SavePrj_Property saves as the key, so it is read-only;
        ' setting cells 1 and 4 to False also keeps them from being Nothing when SavePrj_Property
        ' calls ToString on them.
        DataGridView1.Rows.Insert(0)
        DataGridView1.Rows(0).Cells(0).Value = "砼运输(m3)"
        DataGridView1.Rows(0).Cells(0).ReadOnly = True
        DataGridView1.Rows(0).Cells(1).Value = False
        DataGridView1.Rows(0).Cells(4).Value = False
        DataGridView1.Rows.Insert(1)
        DataGridView1.Rows(1).Cells(0).ReadOnly = True
        DataGridView1.Rows(1).Cells(0).Value = "脚手架"
        DataGridView1.Rows(1).Cells(1).Value = False
        DataGridView1.Rows(1).Cells(4).Value = False
        DataGridView1.Rows.Insert(2)
        DataGridView1.Rows(2).Cells(0).ReadOnly = True
        DataGridView1.Rows(2).Cells(0).Value = "其它模板"
        DataGridView1.Rows(2).Cells(1).Value = False
        DataGridView1.Rows(2).Cells(4).Value = False

        '基础
        Dim r As DataRow = JcgzDt.NewRow
        r(0) = "砂、石子"
        r(1) = "100^200"
        JcgzDt.Rows.Add(r)
        r = JcgzDt.NewRow
        r(0) = "碎石"
        r(1) = "0.2"
        JcgzDt.Rows.Add(r)
        r = JcgzDt.NewRow
        r(0) = "坡度系数"
        r(1) = "0.333"
        JcgzDt.Rows.Add(r)
        r = JcgzDt.NewRow
        r(0) = "放坡到"
        r(1) = "0.333"
        JcgzDt.Rows.Add(r)
        r = JcgzDt.NewRow
        r(0) = "施工增加面宽"
        r(1) = "1.3"
        JcgzDt.Rows.Add(r)


        If ListP Is Nothing Then Exit Sub
        If ListP.Count > 0 Then
            For Each p As PropertyData In ListP
                Select Case p.propertyName
                    Case "砼运输"
                        Cmb是否计算钢丝网.SelectedItem = p.propertyValue
                    Case "砼运距"

                        txt钢丝网贴缝宽.Text = p.propertyValue


                    Case "外墙面是否满铺钢丝网"

                        Cmb外墙面是否满铺钢丝网.SelectedItem = p.propertyValue
                    Case "立柱和梁计算方式及结构面计算"
                        Cmb梁的计算方式.SelectedItem = p.propertyValue
                    Case "属于砼砌块墙面的砌体材料"

                        Txt属于砼砌块墙面的砌体材料.Text = p.propertyValue
                    Case "属于砖墙面的砌体材料"

                        Txt属于砖墙面的砌体材料.Text = p.propertyValue
                    Case "挖土机械"

                        Cmb挖土机械.SelectedItem = p.propertyValue
                    Case "坑槽开挖形式"

                        Cmb坑槽开挖形式.SelectedItem = p.propertyValue
                    Case "土壤类别"
                        ' The stored value 三类土（接触能） is shown in the combo as 中型土, and
                        ' SavePrj_Property maps it back, so both directions must change together.
                        If p.propertyValue = "三类土（接触能）" Then p.propertyValue = "中型土"
                        Cmb土壤类别.SelectedItem = p.propertyValue
                    Case "大基坑开挖形式"

                        Cmb大基坑开挖形式.SelectedItem = p.propertyValue
                    Case "混凝土强度等级"

                        txthntqd.Text = p.propertyValue
                    Case "边坡基坑内部工程量计入增量"

                        txtbjcs.Text = p.propertyValue
                    Case "计入增量为"

                        txtxs.Text = p.propertyValue
                    Case "基础设施采用放坡时，每坡面"

                        txtpj.Text = p.propertyValue
                    ' A stored value such as True,10,20,False fills cells 1 to 4 in order; it
                    ' needs at least four comma parts or a(3) throws, and an empty value leaves
                    ' the defaults.
                    Case "砼运输(m3)"
                        If p.propertyValue <> "" Then

                            Dim a() As String = p.propertyValue.Split(",")
                            DataGridView1.Rows(0).Cells(1).Value = a(0)
                            DataGridView1.Rows(0).Cells(2).Value = a(1)
                            DataGridView1.Rows(0).Cells(3).Value = a(2)
                            DataGridView1.Rows(0).Cells(4).Value = a(3)
                        End If
                    ' Saved under 脚手架(m) although the grid row is named 脚手架; SavePrj_Property adds
                    ' the suffix when writing.
                    Case "脚手架(m)"
                        If p.propertyValue <> "" Then

                            Dim a() As String = p.propertyValue.Split(",")
                            DataGridView1.Rows(1).Cells(1).Value = a(0)
                            DataGridView1.Rows(1).Cells(2).Value = a(1)
                            DataGridView1.Rows(1).Cells(3).Value = a(2)
                            DataGridView1.Rows(1).Cells(4).Value = a(3)
                        End If
                    Case "其它模板"
                        If p.propertyValue <> "" Then

                            Dim a() As String = p.propertyValue.Split(",")
                            DataGridView1.Rows(2).Cells(1).Value = a(0)
                            DataGridView1.Rows(2).Cells(2).Value = a(1)
                            DataGridView1.Rows(2).Cells(3).Value = a(2)
                            DataGridView1.Rows(2).Cells(4).Value = a(3)
                        End If
                    ' Rows are addressed by position, matching the order added above: 0 砂、石子
                    ' through 4 施工增加面宽. The key 碎石系数 belongs to the row named 碎石.
                    Case "砂、石子"
                        JcgzDt.Rows(0)(1) = p.propertyValue
                    Case "碎石系数"
                        JcgzDt.Rows(1)(1) = p.propertyValue
                    Case "坡度系数"
                        JcgzDt.Rows(2)(1) = p.propertyValue
                    Case "放坡到"
                        JcgzDt.Rows(3)(1) = p.propertyValue
                    Case "施工增加面宽"
                        JcgzDt.Rows(4)(1) = p.propertyValue
                    ' Updates the TfDt row named 基坑, found by scanning column 0, splitting the
                    ' value on commas into columns 1 to 4.
                    Case "三类土（接触能）"
                        For a = 0 To TfDt.Rows.Count - 1
                            If TfDt.Rows(a)(0).ToString = "基坑" Then
                                If p.propertyValue <> "" Then
                                    Dim bb() As String = p.propertyValue.Split(",")
                                    TfDt.Rows(a)(1) = bb(0)
                                    TfDt.Rows(a)(2) = bb(1)
                                    TfDt.Rows(a)(3) = bb(2)
                                    TfDt.Rows(a)(4) = bb(3)
                                End If
                            End If
                        Next
                    Case "三类土"
                        For a = 0 To TfDt.Rows.Count - 1
                            If TfDt.Rows(a)(0).ToString = "三类土" Then
                                If p.propertyValue <> "" Then
                                    Dim bb() As String = p.propertyValue.Split(",")
                                    TfDt.Rows(a)(1) = bb(0)
                                    TfDt.Rows(a)(2) = bb(1)
                                    TfDt.Rows(a)(3) = bb(2)
                                    TfDt.Rows(a)(4) = bb(3)
                                End If
                            End If
                        Next
                    Case "88定额三类土"
                        For a = 0 To TfDt.Rows.Count - 1
                            If TfDt.Rows(a)(0).ToString = "88定额三类土" Then
                                If p.propertyValue <> "" Then
                                    Dim bb() As String = p.propertyValue.Split(",")
                                    TfDt.Rows(a)(1) = bb(0)
                                    TfDt.Rows(a)(2) = bb(1)
                                    TfDt.Rows(a)(3) = bb(2)
                                    TfDt.Rows(a)(4) = bb(3)
                                End If
                            End If
                        Next
                End Select
            Next
        End If
        ' TfDt was bound in initTfSz, so the view is refreshed to show the loaded values, while
        ' JcgzDt is bound only now that its rows are final.
        GridView1.RefreshData()
        GridControl2.DataSource = JcgzDt
    End Sub

    ''' <summary>
    ''' Each radio handler shows one view and hides the other two without reading Checked, and
    ''' CheckedChanged also fires when a button is cleared.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        DataGridView1.Visible = True
        GridControl2.Visible = False
        GridControl1.Visible = False
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        DataGridView1.Visible = False
        GridControl2.Visible = False
        GridControl1.Visible = True
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        DataGridView1.Visible = False
        GridControl2.Visible = True
        GridControl1.Visible = False
    End Sub


    ''' <summary>
    ''' Appends to the given list without clearing it, so a list that already holds these keys ends
    ''' with duplicates; when Pro_Property reads such a list, the last copy of each key wins. Keys
    ''' and renames here mirror the Select Case in Pro_Property.
    ''' </summary>
    Public Sub SavePrj_Property(ByRef prj_PropertyList As List(Of PropertyData))

        If Cmb是否计算钢丝网.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb是否计算钢丝网.SelectedItem
            ProperytData.propertyName = "砼运输"
            prj_PropertyList.Add(ProperytData)
        End If

        ' This test passes for an empty string, so a blank text box is still saved with an empty
        ' value; the same holds for the text boxes below.
        If txt钢丝网贴缝宽.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = txt钢丝网贴缝宽.Text.ToString()
            ProperytData.propertyName = "砼运距"
            prj_PropertyList.Add(ProperytData)
        End If

        If Cmb外墙面是否满铺钢丝网.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb外墙面是否满铺钢丝网.SelectedItem
            ProperytData.propertyName = "外墙面是否满铺钢丝网"
            prj_PropertyList.Add(ProperytData)
        End If
        If Cmb梁的计算方式.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb梁的计算方式.SelectedItem
            ProperytData.propertyName = "立柱和梁计算方式及结构面计算"
            prj_PropertyList.Add(ProperytData)
        End If
        If Txt属于砼砌块墙面的砌体材料.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Txt属于砼砌块墙面的砌体材料.Text.ToString()
            ProperytData.propertyName = "属于砼砌块墙面的砌体材料"
            prj_PropertyList.Add(ProperytData)
        End If
        If Txt属于砖墙面的砌体材料.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Txt属于砖墙面的砌体材料.Text.ToString()
            ProperytData.propertyName = "属于砖墙面的砌体材料"
            prj_PropertyList.Add(ProperytData)
        End If
        If Cmb挖土机械.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb挖土机械.SelectedItem.ToString()
            ProperytData.propertyName = "挖土机械"
            prj_PropertyList.Add(ProperytData)
        End If
        If Cmb坑槽开挖形式.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb坑槽开挖形式.SelectedItem.ToString()
            ProperytData.propertyName = "坑槽开挖形式"
            prj_PropertyList.Add(ProperytData)
        End If
        If Cmb土壤类别.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb土壤类别.SelectedItem.ToString()
            If ProperytData.propertyValue = "中型土" Then
                ProperytData.propertyValue = "三类土（接触能）"
            End If
            ProperytData.propertyName = "土壤类别"
            prj_PropertyList.Add(ProperytData)
        End If
        If Cmb大基坑开挖形式.SelectedItem IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = Cmb大基坑开挖形式.SelectedItem.ToString()
            ProperytData.propertyName = "大基坑开挖形式"
            prj_PropertyList.Add(ProperytData)
        End If
        If txthntqd.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = txthntqd.Text.ToString()
            ProperytData.propertyName = "混凝土强度等级"
            prj_PropertyList.Add(ProperytData)
        End If
        If txtbjcs.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = txtbjcs.Text.ToString()
            ProperytData.propertyName = "边坡基坑内部工程量计入增量"
            prj_PropertyList.Add(ProperytData)
        End If
        If txtxs.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = txtxs.Text.ToString()
            ProperytData.propertyName = "计入增量为"
            prj_PropertyList.Add(ProperytData)
        End If
        If txtpj.Text IsNot Nothing Then
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = txtpj.Text.ToString()
            ProperytData.propertyName = "基础设施采用放坡时，每坡面"
            prj_PropertyList.Add(ProperytData)
        End If

        '砼、脚手架、模板
        For a = 0 To DataGridView1.Rows.Count - 1
            Dim ProperytData = New PropertyData
            ' Cells 1 and 4 go through ToString, which throws on Nothing, while cells 2 and 3 go
            ' through &, which turns Nothing into an empty string. A row holding False, 5, empty,
            ' False is saved as False,5,,False, the four-part form Pro_Property splits.
            ProperytData.propertyValue = DataGridView1.Rows(a).Cells(1).Value.ToString + "," & DataGridView1.Rows(a).Cells(2).Value & "," & DataGridView1.Rows(a).Cells(3).Value & "," & DataGridView1.Rows(a).Cells(4).Value.ToString
            ProperytData.propertyName = DataGridView1.Rows(a).Cells(0).Value.ToString
            If ProperytData.propertyName = "脚手架" Then ProperytData.propertyName = "脚手架(m)"
            prj_PropertyList.Add(ProperytData)
        Next

        '基础
        For a = 0 To GridView2.RowCount - 1
            ' Data row handles run from 0 to RowCount - 1, so pairs follow the view's current row
            ' order; 碎石 is renamed to 碎石系数 to match its load key.
            Dim r As DataRow = GridView2.GetDataRow(a)
            Dim ProperytData = New PropertyData
            ProperytData.propertyValue = r(1).ToString
            ProperytData.propertyName = r(0).ToString
            If ProperytData.propertyName = "碎石" Then ProperytData.propertyName = "碎石系数"
            prj_PropertyList.Add(ProperytData)
        Next
        '土方施工
        For a = 0 To GridView1.RowCount - 1
            Dim r As DataRow = GridView1.GetDataRow(a)
            Dim ProperytData = New PropertyData
            ' Joined with commas in column order for Pro_Property to split; a comma typed inside a
            ' cell adds a part, so on reload the values after it shift into the wrong columns.
            ProperytData.propertyValue = r(1).ToString + "," + r(2).ToString + "," + r(3).ToString + "," + r(4).ToString
            ProperytData.propertyName = r(0).ToString
            If ProperytData.propertyName = "基坑" Then ProperytData.propertyName = "三类土（接触能）"
            prj_PropertyList.Add(ProperytData)
        Next
    End Sub
    Private Sub TxtSWDP_Enter(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Returns 0 when blank after trimming, -1 when a '-' appears after the first character or any
    ''' character is not a digit, '-' or '.', and 1 otherwise. For example -3.5 gives 1, 3-5 gives
    ''' -1 and 12a gives -1; only single characters are checked, so 1.2.3 and a lone - both give 1.
    ''' </summary>
    Private Function Value_Checkout(ByVal str As String) As Integer
        Dim strsum As String = Nothing
        Dim i As Integer = 0
        strsum = Trim(str)
        If strsum = "" Then Return 0
        If strsum.LastIndexOf("-") > 0 Then Return -1

        For i = 0 To strsum.Length - 1
            If Char.IsDigit(strsum.Chars(i)) = False And strsum.Chars(i) <> "-"c And strsum.Chars(i) <> "."c Then Return -1
        Next

        Return 1
    End Function

    Private Sub TxtSWDP_Leave(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' When the focused row is 施工增加面宽 the whole view stops being editable, so that row keeps its
    ''' loaded value; focusing any other row turns editing back on.
    ''' </summary>
    Private Sub GridView2_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView2.FocusedRowChanged
        Dim prj_propertyDt = GridView2.FocusedRowHandle
        Dim ProperyDataRow As DataRow = GridView2.GetDataRow(GridView2.FocusedRowHandle)
        If ProperyDataRow(0).ToString = "施工增加面宽" Then
            RepositoryItemTextEdit5.ReadOnly = True
            GridView2.OptionsBehavior.Editable = False
        Else
            RepositoryItemTextEdit5.ReadOnly = False
            GridView2.OptionsBehavior.Editable = True
        End If
    End Sub

    ''' <summary>
    ''' Scans every cell, not only the one being left, and stops at the first empty one; a DBNull
    ''' cell gives an empty string from ToString and counts as empty. Moving the focus there raises
    ''' this event and FocusedRowChanged again, which the flag stops from scanning and warning
    ''' twice.
    ''' </summary>
    Private Sub GridView1_FocusedColumnChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles GridView1.FocusedColumnChanged
        If IsShowTipFromChanging Then Exit Sub
        For i As Integer = 0 To GridView1.RowCount - 1
            For Each column As Object In GridView1.Columns
                Dim cellvalue = GridView1.GetRowCellValue(i, column)
                If String.IsNullOrEmpty(cellvalue.ToString) Then
                    MessageBox.Show("不能为空")
                    IsShowTipFromChanging = True
                    GridView1.FocusedRowHandle = i
                    GridView1.FocusedColumn = column
                    IsShowTipFromChanging = False
                    Exit Sub
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Same scan as GridView1_FocusedColumnChanged, run when the focused row changes.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        If IsShowTipFromChanging Then Exit Sub
        For i As Integer = 0 To GridView1.RowCount - 1
            For Each column As Object In GridView1.Columns
                Dim cellvalue = GridView1.GetRowCellValue(i, column)
                If String.IsNullOrEmpty(cellvalue.ToString) Then
                    MessageBox.Show("不能为空")
                    IsShowTipFromChanging = True
                    GridView1.FocusedRowHandle = i
                    GridView1.FocusedColumn = column
                    IsShowTipFromChanging = False
                    Exit Sub
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Runs once the new value is in the cell; if it is not numeric, the value captured on
    ''' CellValueChanging is written back. Typing abc over 0.333 shows the message and restores
    ''' 0.333. The default 100^200 is not numeric, so once that cell is edited it accepts only a
    ''' number.
    ''' </summary>
    Private Sub GridView2_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanged
        If IsShowTipFromChanging Then Exit Sub
        If Not IsNumeric(e.Value) Then
            MessageBox.Show("必须输入数字")
            IsShowTipFromChanging = True
            GridView2.SetRowCellValue(e.RowHandle, e.Column, PreValue)
            GridView2.FocusedRowHandle = e.RowHandle
            GridView2.FocusedColumn = e.Column
            IsShowTipFromChanging = False
        End If
    End Sub

    Private Sub GridView2_CCellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanging
        ' The bound row still holds the value from before this edit, so PreValue takes that value
        ' rather than the text being typed.
        PreValue = Convert.ToString(GridView2.GetRowCellValue(e.RowHandle, e.Column))
    End Sub


    Private Sub GridView1_CellValueChanging(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanging
        PreValue = Convert.ToString(GridView1.GetRowCellValue(e.RowHandle, e.Column))
    End Sub

    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' Only blank or whitespace values are rejected here; unlike GridView2, text such as abc is
        ' kept. The flag keeps the SetRowCellValue call below from running this check a second
        ' time.
        If IsShowTipFromChanging Then Exit Sub
        ' A blank cell is put back to PreValue, the value it had before this edit.
        If String.IsNullOrWhiteSpace(e.Value) Then
            MessageBox.Show("不能为空")
            IsShowTipFromChanging = True
            GridView1.SetRowCellValue(e.RowHandle, e.Column, PreValue)
            GridView1.FocusedRowHandle = e.RowHandle
            GridView1.FocusedColumn = e.Column
            IsShowTipFromChanging = False
        End If
    End Sub
End Class
