' Edits the rules for placing constructional columns by wall width, keeps them in RulesGrid and in
' the shared m_ColumnRuleList, and hands placement and saving to Revit through m_ExEvent. Init
' finds or loads the CX构造柱 family, reads stored rules and three settings strings from a
' DataSaveInDataStorage inside transactions, and fills the grid. Grid cells are edited through one
' floating combo box placed over the clicked cell, whose value is checked and written back on
' Enter, Tab or losing focus. Grid rows and list entries are matched by index, so adding, deleting
' and editing change both at the same position. RefreshRules rebuilds the list from the grid
' before every raise, and rules are stored as "min,max,B,H" strings under keys 布置构造柱0, 布置构造柱1 and
' so on.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports FuncIxreVik

''' <summary>
''' m_ColumnRuleList, KD, JJ and GD are Shared, so their values outlive one form instance and are
''' seen by every instance; Init replaces the rule list each time it runs.
''' </summary>
Public Class AutoColumnForm
    ''' <summary>
    ''' Count of rows inserted into RulesGrid, used as the insert position for the next row. It
    ''' stays equal to the row count only while rows are added and removed through Init,
    ''' BtnAdd_Click and BtnDelete_Click.
    ''' </summary>
    Private m_RulesNum As Integer = 0
    Private m_familyGZZ As Family = Nothing '构造柱
    Public m_familyMYC_y As Family = Nothing '马牙槎一字
    Public m_familyMYC_d As Family = Nothing '马牙槎单边
    Public m_familyMYC_l As Family = Nothing '马牙槎L
    Public m_familyMYC_t As Family = Nothing '马牙槎T
    Public m_familyMYC_s As Family = Nothing '马牙槎十字
    Private m_columnTList As New List(Of FamilySymbol)
    Public FamilyList As IList(Of Element)
    ''' <summary>
    ''' Each entry is matched with the grid row of the same index. ExitComboBox, BtnDelete_Click and
    ''' ComboBoxCol_SelectedIndexChanged index both by row number, so the two must stay the same
    ''' length and order.
    ''' </summary>
    Public Shared m_ColumnRuleList As List(Of ColumnRuleData)
    ''' <summary>
    ''' False when placement is started from BtnAuto_Click after choosing levels, True when started
    ''' from Button2_Click; it is set before each raise of m_ExEvent.
    ''' </summary>
    Public m_bPickObject As Boolean = False
    Public m_levels As New List(Of Autodesk.Revit.DB.Level)
    ''' <summary>
    ''' Filled from SelectLevelForm only when that dialog returns OK, and cleared at the start of
    ''' every auto placement and on Cancel.
    ''' </summary>
    Public m_selectLevels As New List(Of Autodesk.Revit.DB.Level)
    Public doc As Document
    ''' <summary>
    ''' Row last clicked in RulesGrid, or -1 for none. BtnDelete_Click deletes this row, or the last
    ''' row when it is -1.
    ''' </summary>
    Private m_ClickRow As Integer = -1
    ''' <summary>
    ''' Cell currently being edited by ComboBoxCol. Nothing means no edit is pending, and each
    ''' commit path checks it first and then clears it, so one edit is never written twice.
    ''' </summary>
    Private m_Cell As DataGridViewCell = Nothing
    Dim ColumntypeName As String = "GZ(BxH)"
    Public m_Handler As AutoColEx
    Public m_ExEvent As ExternalEvent
    Public m_data As DataSaveInDataStorage
    ''' <summary>
    ''' The three settings strings, joined with commas in AutoColumnForm_FormClosing and written by
    ''' SetRule through SaveRule. Until the form closes they are empty.
    ''' </summary>
    Private strValue2 As String = ""
    Private strValue1 As String = ""
    Private strValue3 As String = ""
    ''' <summary>
    ''' Text a settings box held when it got focus. One field serves all seven boxes, because only
    ''' one of them can have focus at a time.
    ''' </summary>
    Public OldValue As String = ""
    ''' <summary>
    ''' KD, JJ and GD start at 60, 300 and 300 and are changed only through Button1_Click.
    ''' </summary>
    Public Shared KD As Double = 60 '马牙槎宽度
    Public Shared JJ As Double = 300 '基础楼层的马牙槎间距
    Public Shared GD As Double = 300 '基础楼层的门窗洞口至马牙槎的高度
    ''' <summary>
    ''' Order matters here: the handler and its ExternalEvent come first and are linked back to this
    ''' form, then the family is made available, then storage is opened and read, and only then is
    ''' the grid filled. Returns True whenever it runs to the end.
    ''' </summary>
    Public Function Init(doc As Document) As Boolean
        m_Handler = New AutoColEx
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.ColumnForm = Me

        Dim rNo As String = System.Environment.GetEnvironmentVariable("AppData")
        Me.doc = doc

        ' Reads the floor levels once here; BtnAuto_Click reads them again before each run so the
        ' level list stays current.
        m_levels = RevitFloorClass.GetFloorLevels(doc)

        ' Every Family in the document is kept in FamilyList, which CheckMYCtype scans later.
        Dim fc As New FilteredElementCollector(doc)
        fc.OfClass(GetType(Family))
        FamilyList = fc.ToElements


        '正文
        If FamilyList IsNot Nothing AndAlso FamilyList.Count <> 0 Then
            ' The loop variable is typed Family, so each element is cast; fc holds only Family
            ' elements, so the cast holds.
            For Each f As Family In FamilyList 'f为CX构造柱族
                If f.Name = "CX构造柱" Then
                    m_familyGZZ = f
                    Exit For
                End If
            Next
        End If

        ' After these two calls m_familyGZZ holds what GetFamily returns, whatever the loop above
        ' found.
        GeometryClass.CheckTypeCount(doc, "CX构造柱")
        m_familyGZZ = GeometryClass.GetFamily(doc, "CX构造柱")

        Dim tylist2 As List(Of Element) = RevitVersionClass.GetFamilySymbols(m_familyGZZ) '获得构造柱族下的类型
        ' Creating the storage object runs inside its own transaction so that any change it makes
        ' to the document is permitted. If it fails, the change is rolled back and the stack trace
        ' and message are shown.
        Dim set_data = New Transaction(doc, "生成数据集")
        Try
            set_data.Start()
            m_data = New DataSaveInDataStorage(doc)
            set_data.Commit()
        Catch ex As Exception
            set_data.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
        Dim get_data = New Transaction(doc, "获取数据集")
        Try
            get_data.Start()
            ' The List overload of GetRule replaces m_ColumnRuleList through ByRef, and
            ' GetRuleText then fills the settings controls from the same storage.
            GetRule(m_data, m_ColumnRuleList)
            GetRuleText()
            get_data.Commit()
        Catch ex As Exception
            get_data.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
        PubModule.m_Handler.SetingClick(Me, SplitContainer1)
        ' With nothing stored, one default rule is made for wall widths 0 to 250 with B and H of
        ' -1, the value the grid shows as 同墙宽.
        If m_ColumnRuleList Is Nothing OrElse m_ColumnRuleList.Count = 0 Then
            m_ColumnRuleList = New List(Of ColumnRuleData)
            Dim rule_new = New ColumnRuleData
            rule_new.bCheck = True
            rule_new.WallWidthMin = 0
            rule_new.WallWidthMax = 250
            rule_new.B = -1
            rule_new.H = -1
            rule_new.ColumnFamily = m_familyGZZ
            m_ColumnRuleList.Add(rule_new)
        End If
        ' Each stored rule becomes one grid row. A B or H of -1 is shown as 同墙宽, and RefreshRules
        ' and ExitComboBox turn that text back into -1, so the text and the number must stay
        ' paired.
        For Each rule In m_ColumnRuleList
            Dim param1 As String = ""
            Dim param2 As String = ""
            RulesGrid.Rows.Insert(m_RulesNum)
            RulesGrid.Rows(m_RulesNum).Cells(0).Value = rule.bCheck
            RulesGrid.Rows(m_RulesNum).Cells(1).Value = rule.WallWidthMin
            RulesGrid.Rows(m_RulesNum).Cells(2).Value = rule.WallWidthMax
            If rule.B = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
                param1 = "B"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(3).Value = rule.B
                param1 = rule.B
            End If
            If rule.H = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
                param2 = "H"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = rule.H
                param2 = rule.H
            End If
            ' Stored strings hold only four numbers, so the family is attached here from the one
            ' found in Init.
            rule.ColumnFamily = m_familyGZZ

            m_RulesNum += 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Does nothing unless CheckBox8 is ticked. It first scans FamilyList for the five named
    ''' families, skipping any no longer valid in the document. It then runs CheckTypeCount and
    ''' GetFamily for each name, advancing the progress bar by 20 each time, from 20 to 100. If
    ''' FamilyList is empty, the progress window opens and closes without loading anything.
    ''' </summary>
    Public Sub CheckMYCtype(ByVal FamilyList As IList(Of Element))
        If CheckBox8.Checked = False Then Exit Sub
        Dim prgfrm As New FormProgress
        prgfrm.StartProgress("正在加载马牙槎类型，请稍等...")

        If FamilyList IsNot Nothing AndAlso FamilyList.Count <> 0 Then
            For Each f As Family In FamilyList '' get families
                If f.IsValidObject = False Then
                    Continue For
                End If

                If f.Name = "CX-构造柱-一字型" Then
                    m_familyMYC_y = f
                ElseIf f.Name = "CX-构造柱-单边型" Then
                    m_familyMYC_d = f
                ElseIf f.Name = "CX-构造柱-L型" Then
                    m_familyMYC_l = f
                ElseIf f.Name = "CX-构造柱-T型" Then
                    m_familyMYC_t = f
                ElseIf f.Name = "CX-构造柱-十字型" Then
                    m_familyMYC_s = f
                End If
            Next
            prgfrm.SetProgressCPT("正在导入CX-构造柱-一字型", 20)
            GeometryClass.CheckTypeCount(doc, "CX-构造柱-一字型")
            m_familyMYC_y = GeometryClass.GetFamily(doc, "CX-构造柱-一字型")
            prgfrm.SetProgressCPT("正在导入CX-构造柱-单边型", 40)
            GeometryClass.CheckTypeCount(doc, "CX-构造柱-单边型")
            m_familyMYC_d = GeometryClass.GetFamily(doc, "CX-构造柱-单边型")
            prgfrm.SetProgressCPT("正在导入CX-构造柱-L型", 60)
            GeometryClass.CheckTypeCount(doc, "CX-构造柱-L型")
            m_familyMYC_l = GeometryClass.GetFamily(doc, "CX-构造柱-L型")
            prgfrm.SetProgressCPT("正在导入CX-构造柱-T型", 80)
            GeometryClass.CheckTypeCount(doc, "CX-构造柱-T型")
            m_familyMYC_t = GeometryClass.GetFamily(doc, "CX-构造柱-T型")
            prgfrm.SetProgressCPT("正在导入CX-构造柱-十字型", 100)
            GeometryClass.CheckTypeCount(doc, "CX-构造柱-十字型")
            m_familyMYC_s = GeometryClass.GetFamily(doc, "CX-构造柱-十字型")
        End If
        If prgfrm IsNot Nothing Then prgfrm.EndProgress()
    End Sub
    '最新规则
    Public Shared Sub GetRule(ByVal data As DataSaveInDataStorage, ByRef ColumnRuleList As List(Of ColumnRuleData))
        ' Parses every stored entry whose key contains 布置构造柱 and whose value is not empty. Each
        ' value splits on commas into min, max, B and H, so "0,250,-1,-1" gives min 0, max 250 and
        ' B and H of -1. Fewer than four parts or non-numeric text throws. The list follows the
        ' dictionary's enumeration order, not the digits in the key. Blank values are skipped, and
        ' that is how rules blanked by SetRule disappear on the next load.
        ColumnRuleList = New List(Of ColumnRuleData)
        Dim pdic As Dictionary(Of String, String) = data.GetPropertyDic()
        For Each kvp As KeyValuePair(Of String, String) In pdic
            If Not kvp.Key.Contains("布置构造柱") Then Continue For
            Dim name As String = kvp.Key
            Dim valuestr As String = data.GetProperValue(name)
            If valuestr = "" Then Continue For
            Dim value As String() = valuestr.Split(New Char() {","c})
            Dim rule As New ColumnRuleData
            rule.bCheck = True
            rule.WallWidthMin = CInt(value(0).Trim)
            rule.WallWidthMax = CInt(value(1).Trim)
            rule.B = CInt(value(2).Trim)
            rule.H = CInt(value(3).Trim)
            ColumnRuleList.Add(rule)
        Next
    End Sub
    ''' <summary>
    ''' Builds the shape SetGzzRule reads. Each non-empty 布置构造柱 key maps to a one-entry dictionary
    ''' holding the same key and its raw string, and then GetFormSet adds the three settings
    ''' entries.
    ''' </summary>
    Public Shared Sub GetRule(ByVal data As DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))
        pdic = New Dictionary(Of String, Dictionary(Of String, String))
        Dim dic As Dictionary(Of String, String) = data.GetPropertyDic()
        For Each kvp As KeyValuePair(Of String, String) In dic
            If Not kvp.Key.Contains("布置构造柱") Then Continue For
            Dim name As String = kvp.Key
            Dim valuestr As String = data.GetProperValue(name)
            If valuestr = "" Then Continue For
            Dim value As New Dictionary(Of String, String)
            value.Add(name, valuestr)
            pdic.Add(kvp.Key, value)
        Next
        GetFormSet(data, pdic)
    End Sub
    '界面
    Private Sub GetRuleText()
        ' These locals hide the fields of the same names, so reading here leaves the fields empty
        ' until the form closes.
        Dim strValue1 As String = m_data.GetProperValue("构造柱规则1")
        Dim strValue2 As String
        Dim strValue3 As String
        If strValue1 = "" Then
            CheckBox9.Checked = True
            CheckBox2.Checked = False
            CheckBox3.Checked = False
            CheckBox4.Checked = False
            CheckBox5.Checked = False
            CheckBox6.Checked = False
            CheckBox7.Checked = False
            ComboBox1.Text = ">"
            ComboBox2.Text = ">"
            ComboBox3.Text = "<"
            ComboBox4.Text = "<"
            ComboBox5.Text = "<"
            ComboBox6.Text = ">"
            ComboBox7.Text = ">"
            ComboBox8.Text = ">"
            TextBox1.Text = "2.1"
            TextBox2.Text = "3"
            TextBox3.Text = "1.5"
            TextBox4.Text = "5"
            TextBox5.Text = "6"
            TextBox6.Text = "3"
            TextBox7.Text = "5"
        Else
            Dim value As String() = strValue1.Split(New Char() {","c})
            CheckBox9.Checked = CBool(value(0).Trim)
            CheckBox2.Checked = CBool(value(1).Trim)
            CheckBox3.Checked = CBool(value(2).Trim)
            CheckBox4.Checked = CBool(value(3).Trim)
            CheckBox5.Checked = CBool(value(4).Trim)
            CheckBox6.Checked = CBool(value(5).Trim)
            CheckBox7.Checked = CBool(value(6).Trim)
            strValue2 = m_data.GetProperValue("构造柱规则2")
            Dim value2 As String() = strValue2.Split(New Char() {","c})
            ComboBox1.Text = value2(0).Trim
            ComboBox2.Text = value2(1).Trim
            ComboBox3.Text = value2(2).Trim
            ComboBox4.Text = value2(3).Trim
            ComboBox5.Text = value2(4).Trim
            ComboBox6.Text = value2(5).Trim
            ComboBox7.Text = value2(6).Trim
            ComboBox8.Text = value2(7).Trim
            strValue3 = m_data.GetProperValue("构造柱规则3")
            Dim value3 As String() = strValue3.Split(New Char() {","c})
            TextBox1.Text = value3(0).Trim
            TextBox2.Text = value3(1).Trim
            TextBox3.Text = value3(2).Trim
            TextBox4.Text = value3(3).Trim
            TextBox5.Text = value3(4).Trim
            TextBox6.Text = value3(5).Trim
            TextBox7.Text = value3(6).Trim
        End If
    End Sub
    '界面
    Public Shared Sub GetFormSet(ByVal data As DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))

        ' Only when the first settings string exists are all three added. Their keys do not
        ' contain 布置构造柱, so they cannot collide with the rule keys GetRule already added, but
        ' calling this twice on one dictionary would throw on Add.
        Dim strValue1 As String = data.GetProperValue("构造柱规则1")
        Dim strValue2 As String
        Dim strValue3 As String

        If strValue1 = "" Then Exit Sub
        strValue2 = data.GetProperValue("构造柱规则2")
        strValue3 = data.GetProperValue("构造柱规则3")
        Dim dic1 As New Dictionary(Of String, String)
        dic1.Add("构造柱规则1", strValue1)
        pdic.Add("构造柱规则1", dic1)
        Dim dic2 As New Dictionary(Of String, String)
        dic2.Add("构造柱规则2", strValue2)
        pdic.Add("构造柱规则2", dic2)
        Dim dic3 As New Dictionary(Of String, String)
        dic3.Add("构造柱规则3", strValue3)
        pdic.Add("构造柱规则3", dic3)
    End Sub
    ''' <summary>
    ''' When the first string is empty, value2 and value3 keep whatever the caller passed in.
    ''' </summary>
    Public Shared Sub GetFormSetText(ByVal data As DataSaveInDataStorage, ByRef value1 As String, ByRef value2 As String, ByRef value3 As String)
        value1 = data.GetProperValue("构造柱规则1")
        If value1 = "" Then Exit Sub
        value2 = data.GetProperValue("构造柱规则2")
        value3 = data.GetProperValue("构造柱规则3")
    End Sub
    ''' <summary>
    ''' Auto placement: the levels are refreshed, m_ColumnRuleList is rebuilt from the grid, and the
    ''' user picks levels. The external event is raised only on OK, so Revit runs the handler later
    ''' with m_bPickObject False and the chosen levels.
    ''' </summary>
    Private Sub BtnAuto_Click(sender As Object, e As EventArgs) Handles BtnAuto.Click
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Exit Sub
        End If
        m_selectLevels.Clear()
        m_levels = RevitFloorClass.GetFloorLevels(doc)
        m_bPickObject = False
        ' RefreshRules clears and refills the list it is given and returns that same object, so
        ' this assignment keeps the shared instance.
        m_ColumnRuleList = RefreshRules(m_ColumnRuleList)
        Dim frm As New SelectLevelForm
        frm.Init(m_levels, doc)

        Select Case frm.ShowDialog()
            Case DialogResult.OK
                m_selectLevels = frm.m_CheckLevels
                m_ExEvent.Raise()
            Case DialogResult.Cancel
                m_selectLevels.Clear()
        End Select
    End Sub
    Private Sub BtnPick_Click(sender As Object, e As EventArgs)
        m_bPickObject = True
        m_ColumnRuleList = RefreshRules(m_ColumnRuleList)
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' A new row starts where the last row ends and spans 100 more. For example, a last row of 0 to
    ''' 250 gives a new row of 250 to 350, and an empty grid gives 0 to 250. A list entry with the
    ''' same values is added at the same index so rows and rules stay matched.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Dim wallwidthmin As Double = 0
        Dim wallwidthmax As Double = 250
        If m_RulesNum <> 0 Then
            wallwidthmin = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value)
            wallwidthmax = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value) + 100
        End If
        RulesGrid.Rows.Insert(m_RulesNum)
        RulesGrid.Rows(m_RulesNum).Cells(0).Value = True
        RulesGrid.Rows(m_RulesNum).Cells(1).Value = wallwidthmin
        RulesGrid.Rows(m_RulesNum).Cells(2).Value = wallwidthmax
        RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(5).Value = "GZ(BxH)"
        Dim rule_new = New ColumnRuleData
        rule_new.bCheck = RulesGrid.Rows(m_RulesNum).Cells(0).Value
        rule_new.WallWidthMin = RulesGrid.Rows(m_RulesNum).Cells(1).Value
        rule_new.WallWidthMax = RulesGrid.Rows(m_RulesNum).Cells(2).Value
        rule_new.B = -1
        rule_new.H = -1
        rule_new.ColumnFamily = m_familyGZZ
        rule_new.ColumnTypeName = "GZ(BxH)"
        m_ColumnRuleList.Add(rule_new)
        m_RulesNum += 1
    End Sub

    ''' <summary>
    ''' Rebuilds every rule from the grid, so grid edits reach the list here even if ExitComboBox
    ''' did not copy them. 同墙宽 in column 3 or 4 becomes -1, and any other value is converted to the
    ''' number field implicitly. Columns 3 and 4 must not be empty, because ToString is called on
    ''' them; Init and BtnAdd_Click always fill them. Rows created in Init leave column 5 empty, so
    ''' their ColumnTypeName is Nothing.
    ''' </summary>
    Private Function RefreshRules(ByVal rules As List(Of ColumnRuleData)) As List(Of ColumnRuleData)
        rules.Clear()
        For i As Integer = 0 To RulesGrid.Rows.Count - 1
            Dim rule As New ColumnRuleData
            rule.bCheck = RulesGrid.Rows(i).Cells(0).Value
            rule.WallWidthMin = RulesGrid.Rows(i).Cells(1).Value
            rule.WallWidthMax = RulesGrid.Rows(i).Cells(2).Value
            If RulesGrid.Rows(i).Cells(3).Value.ToString = "同墙宽" Then
                rule.B = -1
            Else
                rule.B = RulesGrid.Rows(i).Cells(3).Value
            End If
            If RulesGrid.Rows(i).Cells(4).Value.ToString = "同墙宽" Then
                rule.H = -1
            Else
                rule.H = RulesGrid.Rows(i).Cells(4).Value
            End If
            rule.ColumnFamily = m_familyGZZ
            rule.ColumnTypeName = RulesGrid.Rows(i).Cells(5).Value
            ' Columns 6 and 7 are optional; an empty cell leaves ZXGJ or PJ at the ColumnRuleData
            ' default.
            If RulesGrid.Rows(i).Cells(6).Value IsNot Nothing Then rule.ZXGJ = RulesGrid.Rows(i).Cells(6).Value
            If RulesGrid.Rows(i).Cells(7).Value IsNot Nothing Then rule.PJ = RulesGrid.Rows(i).Cells(7).Value
            rules.Add(rule)
        Next
        Return rules
    End Function

    ''' <summary>
    ''' Removes the same index from the grid and from the list to keep them matched. If the
    ''' remembered row no longer exists afterwards, the selection is reset; for example, with three
    ''' rows and row 2 deleted, two rows remain and m_ClickRow goes back to -1.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If RulesGrid.Rows.Count = 0 Then Exit Sub
        If m_ClickRow = -1 Then m_ClickRow = RulesGrid.Rows.Count - 1
        RulesGrid.Rows.RemoveAt(m_ClickRow)
        m_ColumnRuleList.RemoveAt(m_ClickRow)
        m_RulesNum -= 1
        If RulesGrid.Rows.Count <= m_ClickRow Then m_ClickRow = -1
    End Sub


    ''' <summary>
    ''' The row is recorded even for header clicks, where it is -1. The combo box opens only on data
    ''' cells in columns 1 to 4, 6 and 7; column 0 is the check box and column 5 is the type name.
    ''' </summary>
    Private Sub RulesGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles RulesGrid.CellClick
        m_ClickRow = e.RowIndex
        If e.RowIndex = -1 OrElse e.ColumnIndex = 5 Then Exit Sub
        If e.ColumnIndex = -1 OrElse e.ColumnIndex = 0 Then Exit Sub
        '显示下拉框
        m_Cell = RulesGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
        ShowComboBox(e.RowIndex, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Only column 5 is handled. The chosen symbol's b and h parameters are written to the B and H
    ''' cells as text and into the matching rule, and the type name goes into both places. The box
    ''' is hidden after any selection change.
    ''' </summary>
    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged

        '处理下拉框值
        If m_Cell Is Nothing Then Exit Sub
        If m_Cell.ColumnIndex = 5 Then
            Dim targetType As FamilySymbol = Nothing
            For Each item In m_columnTList
                If ComboBoxCol.Text = item.Name Then
                    targetType = TryCast(item, FamilySymbol)
                    Exit For
                End If
            Next
            ' Both stay 0 unless a matching symbol is found.
            Dim colheight As Integer
            Dim colwidth As Integer
            If targetType IsNot Nothing Then GetColumnHB(targetType, colheight, colwidth)
            RulesGrid.Rows(m_Cell.RowIndex).Cells(3).Value = CStr(colwidth)
            RulesGrid.Rows(m_Cell.RowIndex).Cells(4).Value = CStr(colheight)
            If CStr(RulesGrid.Rows(m_Cell.RowIndex).Cells(3).Value) = "同墙宽" Then
                m_ColumnRuleList(m_Cell.RowIndex).B = -1
            Else
                m_ColumnRuleList(m_Cell.RowIndex).B = RulesGrid.Rows(m_Cell.RowIndex).Cells(3).Value
            End If
            If CStr(RulesGrid.Rows(m_Cell.RowIndex).Cells(4).Value) = "同墙宽" Then
                m_ColumnRuleList(m_Cell.RowIndex).H = -1
            Else
                m_ColumnRuleList(m_Cell.RowIndex).H = RulesGrid.Rows(m_Cell.RowIndex).Cells(4).Value
            End If
            m_ColumnRuleList(m_Cell.RowIndex).ColumnFamily = m_familyGZZ
            m_ColumnRuleList(m_Cell.RowIndex).ColumnTypeName = targetType.Name
            RulesGrid.Rows(m_Cell.RowIndex).Cells(5).Value = targetType.Name
        End If
        ComboBoxCol.Visible = False
    End Sub

    ''' <summary>
    ''' Losing focus commits the pending edit and clears m_Cell, so a later Enter or Tab has nothing
    ''' left to commit twice.
    ''' </summary>
    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        '处理下拉框值
        If m_Cell IsNot Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False
    End Sub

    ''' <summary>
    ''' Fills the box with preset choices for the column. For B and H, 同墙宽 is always the first item,
    ''' and ExitComboBox checks Items(0) for it. DropDown style lets the user type any value, which
    ''' is why ExitComboBox validates the text.
    ''' </summary>
    Private Sub ShowComboBox(RowIndex As Integer, ColumnIndex As Integer)
        ComboBoxCol.Items.Clear()

        Select Case ColumnIndex
            Case 1, 2 '墙宽
                ComboBoxCol.Items.Add("0")
                ComboBoxCol.Items.Add("100")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("250")
                ComboBoxCol.Items.Add("300")
                ComboBoxCol.Items.Add("350")
                ComboBoxCol.Items.Add("400")
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            Case 3 'B
                ComboBoxCol.Items.Add("同墙宽")
                ComboBoxCol.Items.Add("100")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("250")
                ComboBoxCol.Items.Add("300")
                ComboBoxCol.Items.Add("350")
                ComboBoxCol.Items.Add("400")
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            Case 4 'H
                ComboBoxCol.Items.Add("同墙宽")
                ComboBoxCol.Items.Add("100")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("250")
                ComboBoxCol.Items.Add("300")
                ComboBoxCol.Items.Add("350")
                ComboBoxCol.Items.Add("400")
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            Case 5 '构造柱名称
                For Each item In m_columnTList
                    ComboBoxCol.Items.Add(item.Name)
                Next
            Case 6 '纵向角筋
                ComboBoxCol.Items.Add("12C22")
            Case 7 '箍筋
                ComboBoxCol.Items.Add("A8@200")
                ComboBoxCol.Items.Add("A8@100/200")
        End Select
        ' Hosting the box inside the grid lets the grid-relative cell rectangle be used directly
        ' as its position and size.
        RulesGrid.Controls.Add(ComboBoxCol)
        ComboBoxCol.Left = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
        ComboBoxCol.Top = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
        ComboBoxCol.Width = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
        ComboBoxCol.Height = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
        ComboBoxCol.Text = CStr(RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value)
        ComboBoxCol.Visible = True
        ComboBoxCol.Focus()
    End Sub

    ''' <summary>
    ''' Commits the combo box text to the cell. For columns 1 to 4 the text must be an integer: at
    ''' least 0 for wall widths and at least 1 for B and H, unless B or H is 同墙宽. Wall ranges may
    ''' touch but not overlap: min must be below its own max and not below the previous row's max.
    ''' For example, with rows 0 to 250 and 250 to 350, setting the second min to 200 is rejected.
    ''' Any failure shows a message and leaves the cell and the list unchanged.
    ''' </summary>
    Private Sub ExitComboBox(RowIndex As Integer, ColumnIndex As Integer)
        Select Case ColumnIndex
            Case 1, 2, 3, 4
                If Not (ComboBoxCol.Items(0).ToString = "同墙宽" AndAlso ComboBoxCol.Text = "同墙宽") AndAlso ComboBoxCol.Items(0).ToString <> "GZ(200x200)" Then
                    '数字判断
                    If (ColumnIndex = 3 OrElse ColumnIndex = 4) AndAlso IsNumeric(ComboBoxCol.Text) AndAlso CInt(ComboBoxCol.Text) < 1 Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                    If Not IsNumeric(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                    If CInt(ComboBoxCol.Text) < 0 Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                    ' CInt rounds but CDbl does not, so fractions fail this test; for example
                    ' "12.5" gives 12 against 12.5.
                    If CInt(ComboBoxCol.Text) <> CDbl(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                End If
                '大小判断
                If ColumnIndex = 1 Then
                    If CDbl(ComboBoxCol.Text) >= CDbl(RulesGrid.Rows(RowIndex).Cells(2).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Exit Sub
                    End If
                    If RulesGrid.Rows.Count > 1 AndAlso RowIndex <> 0 Then
                        If CDbl(ComboBoxCol.Text) < CDbl(RulesGrid.Rows(RowIndex - 1).Cells(2).Value) Then
                            MsgBox("数据交叉！", , "错误")
                            Exit Sub
                        End If
                    End If
                ElseIf ColumnIndex = 2 Then
                    If CDbl(ComboBoxCol.Text) <= CDbl(RulesGrid.Rows(RowIndex).Cells(1).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Exit Sub
                    End If
                    If RulesGrid.Rows.Count > 1 AndAlso RowIndex <> RulesGrid.Rows.Count - 1 Then
                        If CDbl(ComboBoxCol.Text) > CDbl(RulesGrid.Rows(RowIndex + 1).Cells(1).Value) Then
                            MsgBox("数据交叉！", , "错误")
                            Exit Sub
                        End If
                    End If
                End If
                ' ToUpper leaves digits and 同墙宽 unchanged.
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text.ToUpper

                ' Height takes the B text and Width the H text, so the label reads as GZ(BxH). For
                ' example, B 200 and H 同墙宽 give "GZ(200xH)", and both 同墙宽 give the default
                ' "GZ(BxH)". Wall width edits reach m_ColumnRuleList only when RefreshRules runs.
                Dim Height As String = ""
                Dim Width As String = ""
                If ColumnIndex = 3 OrElse ColumnIndex = 4 Then
                    If CStr(RulesGrid.Rows(RowIndex).Cells(3).Value) = "同墙宽" Then
                        m_ColumnRuleList(RowIndex).B = -1
                        Height = "B"
                    Else
                        m_ColumnRuleList(RowIndex).B = RulesGrid.Rows(RowIndex).Cells(3).Value
                        Height = m_ColumnRuleList(RowIndex).B
                    End If
                    If CStr(RulesGrid.Rows(RowIndex).Cells(4).Value) = "同墙宽" Then
                        m_ColumnRuleList(RowIndex).H = -1
                        Width = "H"
                    Else
                        m_ColumnRuleList(RowIndex).H = RulesGrid.Rows(RowIndex).Cells(4).Value
                        Width = m_ColumnRuleList(RowIndex).H
                    End If
                    RulesGrid.Rows(RowIndex).Cells(5).Value = "GZ(" & Height & "x" & Width & ")"
                End If
            ' Columns 6 and 7 take the typed text without checks.
            Case Else
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End Select

    End Sub

    ''' <summary>
    ''' Reads the symbol's parameters named exactly h and b. AsValueString returns display text, so
    ''' CInt works only when that text is a plain number. A parameter that is missing leaves the
    ''' ByRef argument unchanged.
    ''' </summary>
    Private Sub GetColumnHB(columnType As FamilySymbol, ByRef h As Integer, ByRef b As Integer)
        Dim paraIterator As ParameterSetIterator = columnType.Parameters.ForwardIterator
        While paraIterator.MoveNext
            With TryCast(paraIterator.Current, Parameter)
                Select Case .Definition.Name
                    Case "h"
                        h = CInt(.AsValueString)
                    Case "b"
                        b = CInt(.AsValueString)
                End Select
            End With
        End While
    End Sub

    ''' <summary>
    ''' All writes happen in one transaction. First, any stored rule key whose number is at or past
    ''' the row count is blanked. For example, with three rules stored and two rows left, 布置构造柱2
    ''' becomes empty and GetRule skips it from then on. Each rule is then written as "min,max,B,H"
    ''' under its index, and the three settings fields are saved. Any failure, including a key with
    ''' text after the prefix that is not a number, rolls everything back.
    ''' </summary>
    Public Sub SetRule()
        Dim set_data = New Transaction(doc, "保存数据集")
        Try
            set_data.Start()
            Dim pdic As Dictionary(Of String, String) = m_data.GetPropertyDic
            Dim names As String() = pdic.Keys.ToArray  '属性全称
            For i = 0 To pdic.Count - 1
                If Not pdic.Keys(i).Contains("布置构造柱") Then Continue For
                Dim columnindex = CInt(pdic.Keys(i).Replace("布置构造柱", ""))
                ' Blanking compares with the grid's row count while the writes below use the
                ' list's count; these agree while rows and rules stay matched.
                If columnindex >= RulesGrid.Rows.Count Then
                    m_data.SetPropertyValue(pdic.Keys(i), "")
                End If
            Next
            For i As Integer = 0 To m_ColumnRuleList.Count - 1
                Dim rule As ColumnRuleData = m_ColumnRuleList(i)
                Dim name As String = "布置构造柱" & i.ToString
                Dim value As String = rule.WallWidthMin & "," & rule.WallWidthMax & "," & rule.B & "," & rule.H
                m_data.SetPropertyValue(name, value)
            Next
            SaveRule(m_data, strValue1, strValue2, strValue3)
            set_data.Commit()
        Catch ex As Exception
            set_data.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared counterpart of SetRule that works on any document, storage and rule list without a
    ''' form. Here the old keys are compared with the list's own count, and the settings come from a
    ''' dictionary shaped like the one the dictionary overload of GetRule builds.
    ''' </summary>
    Public Shared Sub SetGzzRule(ByVal doc As Document, ByVal data As DataSaveInDataStorage, ColumnRuleList As List(Of ColumnRuleData), ByVal pdic As Dictionary(Of String, Dictionary(Of String, String)))
        Dim set_data = New Transaction(doc, "保存数据集")
        Try
            set_data.Start()
            Dim pdic1 As Dictionary(Of String, String) = data.GetPropertyDic
            For i = 0 To pdic1.Count - 1
                If Not pdic1.Keys(i).Contains("布置构造柱") Then Continue For
                Dim columnindex = CInt(pdic1.Keys(i).Replace("布置构造柱", ""))
                If columnindex >= ColumnRuleList.Count Then
                    data.SetPropertyValue(pdic1.Keys(i), "")
                End If
            Next
            For i As Integer = 0 To ColumnRuleList.Count - 1
                Dim rule As ColumnRuleData = ColumnRuleList(i)
                Dim name As String = "布置构造柱" & i.ToString
                Dim value As String = rule.WallWidthMin & "," & rule.WallWidthMax & "," & rule.B & "," & rule.H
                data.SetPropertyValue(name, value)
            Next
            ' The three setting entries of pdic, looked up by key, are saved as the three setting
            ' strings. Without them the stored settings are left as they are.
            If pdic.ContainsKey("构造柱规则1") AndAlso pdic.ContainsKey("构造柱规则2") AndAlso pdic.ContainsKey("构造柱规则3") Then
                SaveRule(data, pdic("构造柱规则1").First.Value, pdic("构造柱规则2").First.Value, pdic("构造柱规则3").First.Value)
            End If
            set_data.Commit()
        Catch ex As Exception
            set_data.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
    Private Sub SetRuleText()

    End Sub

    ''' <summary>
    ''' The values go to ColumnMycForm as text and come back through CInt, which rounds fractions
    ''' and throws on non-numeric text. Because KD, JJ and GD are Shared, the new values apply to
    ''' every form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim ColumnMYC As New ColumnMycForm
        ColumnMYC.TextBox1.Text = KD.ToString
        ColumnMYC.TextBox2.Text = JJ.ToString
        ColumnMYC.TextBox3.Text = GD.ToString
        If ColumnMYC.ShowDialog = Windows.Forms.DialogResult.OK Then
            KD = CInt(ColumnMYC.TextBox1.Text)
            JJ = CInt(ColumnMYC.TextBox2.Text)
            GD = CInt(ColumnMYC.TextBox3.Text)
        End If
    End Sub


    ''' <summary>
    ''' Draws a light gray border one pixel inside the grid's edge; the -1 keeps the right and
    ''' bottom lines inside the drawn area.
    ''' </summary>
    Private Sub RulesGrid_Paint(sender As Object, e As PaintEventArgs) Handles RulesGrid.Paint
        '边框
        Using pn As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            e.Graphics.DrawRectangle(pn, New System.Drawing.Rectangle(0, 0, Me.RulesGrid.Width - 1, Me.RulesGrid.Height - 1))
        End Using
    End Sub

    Private Sub BtnSetrule_Click(sender As Object, e As EventArgs)
        m_ColumnRuleList = RefreshRules(m_ColumnRuleList)
    End Sub

    ''' <summary>
    ''' Collects the three settings strings, rebuilds the rules from the grid and asks the handler
    ''' to save. Booleans joined with strings become "True" or "False", which GetRuleText reads back
    ''' with CBool; seven unticked boxes give "False,False,False,False,False,False,False". Raise
    ''' only queues the handler, so the saving runs after this method returns, and it depends on the
    ''' fields being set here first.
    ''' </summary>
    Private Sub AutoColumnForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim value1 As Boolean = CheckBox9.Checked
        Dim value2 As Boolean = CheckBox2.Checked
        Dim value3 As Boolean = CheckBox3.Checked
        Dim value4 As Boolean = CheckBox4.Checked
        Dim value5 As Boolean = CheckBox5.Checked
        Dim value6 As Boolean = CheckBox6.Checked
        Dim value7 As Boolean = CheckBox7.Checked
        strValue1 = value1 & "," & value2 & "," & value3 & "," & value4 & "," & value5 & "," & value6 & "," & value7
        Dim value8 As String = ComboBox1.Text
        Dim value9 As String = ComboBox2.Text
        Dim value10 As String = ComboBox3.Text
        Dim value11 As String = ComboBox4.Text
        Dim value12 As String = ComboBox5.Text
        Dim value13 As String = ComboBox6.Text
        Dim value14 As String = ComboBox7.Text
        Dim value15 As String = ComboBox8.Text
        strValue2 = value8 & "," & value9 & "," & value10 & "," & value11 & "," & value12 & "," & value13 & "," & value14 & "," & value15
        Dim value21 As String = TextBox1.Text
        Dim value22 As String = TextBox2.Text
        Dim value23 As String = TextBox3.Text
        Dim value24 As String = TextBox4.Text
        Dim value25 As String = TextBox5.Text
        Dim value26 As String = TextBox6.Text
        Dim value27 As String = TextBox7.Text
        strValue3 = value21 & "," & value22 & "," & value23 & "," & value24 & "," & value25 & "," & value26 & "," & value27
        m_ColumnRuleList = RefreshRules(m_ColumnRuleList)
        m_Handler.isSave = True
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Enter, character 13, commits the edit and hides the box. Tab, character 9, also commits,
    ''' then opens the box on the grid's first selected cell with the same skips as
    ''' RulesGrid_CellClick, so the user can move through cells by keyboard.
    ''' </summary>
    Private Sub ComboBoxCol_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBoxCol.KeyPress
        If Asc(e.KeyChar) = 13 Then '回车
            '处理下拉框值
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ElseIf Asc(e.KeyChar) = 9 Then
            '处理下拉框值
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            If RulesGrid.SelectedCells.Count = 0 Then Exit Sub
            Dim cell As DataGridViewCell = RulesGrid.SelectedCells(0)
            If cell.RowIndex = -1 Then Exit Sub
            If cell.RowIndex = -1 OrElse cell.ColumnIndex = 5 Then Exit Sub
            m_ClickRow = cell.RowIndex
            If cell.ColumnIndex = -1 OrElse cell.ColumnIndex = 0 Then Exit Sub
            m_Cell = cell
            ShowComboBox(cell.RowIndex, cell.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Pick placement: the same empty-grid check and rule rebuild as auto placement, but no level
    ''' dialog and m_bPickObject True.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Exit Sub
        End If
        m_bPickObject = True
        m_ColumnRuleList = RefreshRules(m_ColumnRuleList)
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Overwrites all three settings keys, empty strings included. Callers must have a transaction
    ''' open, as SetRule and SetGzzRule do.
    ''' </summary>
    Public Shared Sub SaveRule(data As DataSaveInDataStorage, Value1 As String, Value2 As String, Value3 As String)
        data.SetPropertyValue("构造柱规则1", Value1)
        data.SetPropertyValue("构造柱规则2", Value2)
        data.SetPropertyValue("构造柱规则3", Value3)
    End Sub
#Region "验证输入内容"
    ''' <summary>
    ''' Each settings box saves its text on Enter and checks it on Leave. Text that is not numeric
    ''' or is below 0 brings back the saved text, so the box never keeps a value that GetRuleText
    ''' would later fail to read as a number.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If Not (IsNumeric(TextBox1.Text) AndAlso CDbl(TextBox1.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox1.Text = OldValue
        End If
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        OldValue = TextBox1.Text
    End Sub

    Private Sub TextBox2_Enter(sender As Object, e As EventArgs) Handles TextBox2.Enter
        OldValue = TextBox2.Text
    End Sub

    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        If Not (IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox2.Text = OldValue
        End If
    End Sub

    Private Sub TextBox6_Enter(sender As Object, e As EventArgs) Handles TextBox6.Enter
        OldValue = TextBox6.Text
    End Sub

    Private Sub TextBox6_Leave(sender As Object, e As EventArgs) Handles TextBox6.Leave
        If Not (IsNumeric(TextBox6.Text) AndAlso CDbl(TextBox6.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox6.Text = OldValue
        End If
    End Sub

    Private Sub TextBox3_Enter(sender As Object, e As EventArgs) Handles TextBox3.Enter
        OldValue = TextBox3.Text
    End Sub

    Private Sub TextBox3_Leave(sender As Object, e As EventArgs) Handles TextBox3.Leave
        If Not (IsNumeric(TextBox3.Text) AndAlso CDbl(TextBox3.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox3.Text = OldValue
        End If
    End Sub

    Private Sub TextBox7_Enter(sender As Object, e As EventArgs) Handles TextBox7.Enter
        OldValue = TextBox7.Text
    End Sub

    Private Sub TextBox7_Leave(sender As Object, e As EventArgs) Handles TextBox7.Leave
        If Not (IsNumeric(TextBox7.Text) AndAlso CDbl(TextBox7.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox7.Text = OldValue
        End If
    End Sub

    Private Sub TextBox4_Enter(sender As Object, e As EventArgs) Handles TextBox4.Enter
        OldValue = TextBox4.Text
    End Sub

    Private Sub TextBox4_Leave(sender As Object, e As EventArgs) Handles TextBox4.Leave
        If Not (IsNumeric(TextBox4.Text) AndAlso CDbl(TextBox4.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox4.Text = OldValue
        End If
    End Sub

    Private Sub TextBox5_Enter(sender As Object, e As EventArgs) Handles TextBox5.Enter
        OldValue = TextBox5.Text
    End Sub

    Private Sub TextBox5_Leave(sender As Object, e As EventArgs) Handles TextBox5.Leave
        If Not (IsNumeric(TextBox5.Text) AndAlso CDbl(TextBox5.Text) >= 0) Then
            MsgBox("请输入大于0的数字！", , "提示")
            TextBox5.Text = OldValue
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Init makes this same call on the shared handler after loading, with this form and
    ''' SplitContainer1.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click, Label9.Click
        PubModule.m_Handler.SetingClick(Me, SplitContainer1)
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        PubModule.m_Handler.SetingClick(Me, SplitContainer1)
    End Sub

    ''' <summary>
    ''' RestoreData is called on PubModule's handler, not on m_Handler, which the FormClosing
    ''' handler uses for saving.
    ''' </summary>
    Private Sub AutoColumnForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        PubModule.m_Handler.RestoreData()
    End Sub
End Class
