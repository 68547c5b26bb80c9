' Provides the window for editing the sill-placement rule table, where each row pairs an
' opening-width range with a height and a DTL value, and mirrors those rows into the shared
' m_BeamRuleList. Init finds or loads the CX窗台 family, creates the project data store, reads the
' rules stored under keys containing 布置窗台, and fills RulesGrid. A single floating ComboBoxCol is
' laid over the clicked cell for editing, and ExitComboBox validates its text and writes it back.
' The OK, pick and closing handlers rebuild the rule list from the grid with RefreshRules and then
' raise m_ExEvent, so m_Handler runs later inside Revit's API context. On closing, isSave is set
' on the handler before the raise.
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports FuncIxreVik

Public Class AutoCTForm

    ''' <summary>
    ''' Shared, so it lives beyond one form instance. Init, RefreshRules and Button2_Click replace
    ''' or refill it, and grid row i is kept at list index i, which BtnDelete_Click relies on.
    ''' </summary>
    Public Shared m_BeamRuleList As List(Of BeamCTRuleData)  '设置窗台的规则
    ''' <summary>
    ''' Set before each raise of m_ExEvent: False in BtnOk_Click, where levels are chosen, and True
    ''' in BtnPick_Click.
    ''' </summary>
    Public m_bPickObject As Boolean = False

    Public m_levels As New List(Of Level) '楼层信息
    Public m_selectLevels As New List(Of Level) '选择的楼层信息

    Public m_ExEvent As ExternalEvent
    Public m_Handler As AutoCTEx
    ''' <summary>
    ''' Number of rows inserted into RulesGrid and the index where the next row is inserted; add,
    ''' delete, Init and Button2_Click keep it equal to Rows.Count.
    ''' </summary>
    Dim m_RulesNum As Integer = 0  '规则行号
    Dim m_beamTList As IList(Of Element) = Nothing
    Dim m_familyCT As Family = Nothing
    ''' <summary>
    ''' Last clicked row, or -1; BtnDelete_Click removes this row, or the last row when the value is
    ''' -1.
    ''' </summary>
    Dim m_ClickRow As Integer = -1
    ''' <summary>
    ''' Cell currently covered by ComboBoxCol, or Nothing when no edit is pending; clearing it after
    ''' a commit stops Leave from writing the value back a second time.
    ''' </summary>
    Dim m_Cell As DataGridViewCell = Nothing

    Public m_data As DataSaveInDataStorage  'it is saved in project

    Dim doc As Document

    ''' <summary>
    ''' Returns False only when the CX窗台 family can be neither found nor loaded; otherwise it builds
    ''' the event pair, the data store and the grid rows.
    ''' </summary>
    Public Function Init(doc As Document) As Boolean
        '构建外部事件
        Me.m_Handler = New AutoCTEx()
        ' The external event is created here so that later button handlers can pass work back to
        ' Revit through Raise, with the handler holding a back reference to this form.
        Me.m_ExEvent = ExternalEvent.Create(Me.m_Handler)
        Me.m_Handler.BeamForm = Me
        ' 初始化查找对象
        Me.doc = doc


        If False = GetCTFamily(doc, m_familyCT, m_beamTList) Then
            MsgBox("缺少 CX窗台.rfa 文件",, "提示：")
            Return False
        End If


        '创建新的项目级别数据对象并获取存储为全部保存的属性集
        Dim t As New Transaction(doc, "生成数据集")
        Try

            ' Creating the storage object writes to the document, so it needs an open transaction;
            ' on an exception the transaction is rolled back and the message is shown.
            t.Start()
            m_data = New DataSaveInDataStorage(doc)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try


        GetRule()
        ' When nothing is stored, one default row is seeded: openings 0 to 1000, B and H at -1
        ' (shown as 同墙宽), and DTL 250.
        If m_BeamRuleList Is Nothing OrElse m_BeamRuleList.Count = 0 Then
            m_BeamRuleList = New List(Of BeamCTRuleData)
            Dim x = New BeamCTRuleData
            x.bCheck = True
            x.OpeningMin = 0
            x.OpeningMax = 1000
            x.B = -1
            x.H = -1
            x.DTL = 250

            x.BeamFamily = m_familyCT
            m_BeamRuleList.Add(x)
        End If

        For Each rule As BeamCTRuleData In m_BeamRuleList
            ' Rows are inserted at m_RulesNum, so row i matches list index i. Column 3 always
            ' shows 同墙宽; column 4 shows 同墙宽 when H is -1 and the number otherwise.
            RulesGrid.Rows.Insert(m_RulesNum)
            RulesGrid.Rows(m_RulesNum).Cells(0).Value = rule.bCheck
            RulesGrid.Rows(m_RulesNum).Cells(1).Value = rule.OpeningMin
            RulesGrid.Rows(m_RulesNum).Cells(2).Value = rule.OpeningMax
            RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
            If rule.H = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = rule.H
            End If
            RulesGrid.Rows(m_RulesNum).Cells(5).Value = rule.DTL

            ' Every loaded rule is bound to the family found above, since the stored strings carry
            ' no family.
            rule.BeamFamily = m_familyCT
            m_RulesNum += 1
        Next

        Return True
    End Function


    ''' <summary>
    ''' Scans all Family elements for the exact name CX窗台, and if it is absent loads it from the RFA
    ''' folder beside the executing assembly. Returns False only when that file is missing;
    ''' beamTList receives every family in the document.
    ''' </summary>
    Public Shared Function GetCTFamily(doc As Document, ByRef familyCT As Family, ByRef beamTList As IList(Of Element)) As Boolean
        ''需要加载CX窗台.rfa 
        Dim framilyFilter = New FilteredElementCollector(doc)
        framilyFilter.OfClass(GetType(Family))
        beamTList = framilyFilter.ToElements()
        If beamTList IsNot Nothing AndAlso beamTList.Count <> 0 Then
            For Each beamT As Family In beamTList
                If beamT.Name = "CX窗台" Then
                    familyCT = beamT
                    Exit For
                End If
            Next
        End If

        If familyCT Is Nothing Then   '未加载
            ' The subfolder name is the application's VersionNumber string, so one copy of the
            ' file is expected per Revit release.
            Dim filename = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\RFA\" + doc.Application.VersionNumber + "\CX窗台.rfa"
            ' Dir returns an empty string when the file does not exist.
            If Dir(filename) = "" Then
                Return False
            End If
            ' Loading a family changes the document, so it gets its own transaction; LoadFamily
            ' returns the loaded family through its out argument into familyCT.
            Dim t = New Transaction(doc, "LoadFamily")
            t.Start()
            doc.LoadFamily(filename, familyCT)
            t.Commit()
        End If
        Return True
    End Function


    ''' <summary>
    ''' Discards the current shared list and refills it from m_data, so grid edits that were not
    ''' saved are not kept in the list.
    ''' </summary>
    Private Sub GetRule()
        m_BeamRuleList = New List(Of BeamCTRuleData)
        GetCTRule(m_data, m_BeamRuleList)
    End Sub

    ''' <summary>
    ''' Parses each non-empty value whose key contains 布置窗台 as "min,max,H,DTL", so "0,1000,-1,250"
    ''' gives OpeningMin 0, OpeningMax 1000, H -1 and DTL 250. bCheck is always True and B is not
    ''' set because B is not stored. A value with fewer than four parts or non-integer parts throws.
    ''' </summary>
    Public Shared Sub GetCTRule(data As DataSaveInDataStorage, ByRef BeamRuleList As List(Of BeamCTRuleData))

        Dim m_BeamRuleList As Dictionary(Of String, String) = data.GetPropertyDic()
        For Each item As KeyValuePair(Of String, String) In m_BeamRuleList
            If item.Key.Contains("布置窗台") = False Then
                Continue For
            End If
            Dim key = item.Key
            Dim value = data.GetProperValue(key)  '获取属性值
            If value = "" Then
                Continue For
            End If

            Dim rule = value.Split(",")
            Dim x = New BeamCTRuleData
            x.bCheck = True
            x.OpeningMin = CInt(rule(0).Trim)
            x.OpeningMax = CInt(rule(1).Trim)
            x.H = CInt(rule(2).Trim)
            x.DTL = CInt(rule(3).Trim)
            BeamRuleList.Add(x)
        Next
    End Sub
    ''' <summary>
    ''' Overload that keeps raw strings: each matching non-empty key maps to a one-entry dictionary
    ''' holding that key and its unparsed value. Add throws if the caller's dictionary already has
    ''' the key.
    ''' </summary>
    Public Shared Sub GetCTRule(data As DataSaveInDataStorage, ByRef BeamRuleList As Dictionary(Of String, Dictionary(Of String, String)))


        Dim m_BeamRuleList As Dictionary(Of String, String) = data.GetPropertyDic()
        For Each item As KeyValuePair(Of String, String) In m_BeamRuleList
            If item.Key.Contains("布置窗台") = False Then
                Continue For
            End If
            Dim key = item.Key
            Dim value = data.GetProperValue(key)  '获取属性值
            If value = "" Then
                Continue For
            End If
            Dim RuleSubList = New Dictionary(Of String, String)
            RuleSubList.Add(key, value)

            BeamRuleList.Add(key, RuleSubList)
        Next

    End Sub
    ''' <summary>
    ''' 保存添加的规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Copies the grid into the rule list, asks for levels in a modal SelectLevelForm, and
        ' raises the event only on OK; Cancel leaves m_selectLevels empty.
        m_selectLevels.Clear()
        m_bPickObject = False
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        m_levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        Dim selForm = New SelectLevelForm
        selForm.Init(m_levels, doc)
        Dim re = selForm.ShowDialog()

        If re = Windows.Forms.DialogResult.OK Then
            m_selectLevels = selForm.m_CheckLevels
            ' Raise only queues the request and Revit calls the handler later, so the fields set
            ' above must still hold their values at that time.
            Me.m_ExEvent.Raise()
        ElseIf re = Windows.Forms.DialogResult.Cancel Then
            m_selectLevels.Clear()
        End If
    End Sub
    ''' <summary>
    ''' 选窗洞布置
    ''' </summary>
    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        ' The pick path skips level selection entirely.
        m_bPickObject = True
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        Me.m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Decides whether a click opens the floating editor. The header row and columns 0, 3 and 11
    ''' never open it. Columns 7 and 10 are skipped when column 6 reads 单排配筋, and column 9 is
    ''' skipped when it reads 矩形配筋.
    ''' </summary>
    Private Sub RulesGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles RulesGrid.CellClick
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        If (e.ColumnIndex = 7 OrElse e.ColumnIndex = 10) AndAlso RulesGrid.Rows(e.RowIndex).Cells(6).Value.ToString() = "单排配筋" Then
            Exit Sub
        End If
        If e.ColumnIndex = 9 AndAlso RulesGrid.Rows(e.RowIndex).Cells(6).Value.ToString() = "矩形配筋" Then
            Exit Sub
        End If
        If e.ColumnIndex = 3 Then
            Exit Sub
        End If
        ' Recorded even for column 0 clicks, so Delete targets the row the user clicked.
        m_ClickRow = e.RowIndex
        If e.ColumnIndex <> -1 AndAlso e.ColumnIndex <> 0 Then
            If e.ColumnIndex = 11 Then
                Exit Sub
            End If
            m_Cell = RulesGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ShowComboBox(e.RowIndex, e.ColumnIndex)
        End If
    End Sub


    ''' <summary>
    ''' Selecting an item only hides the editor; committing is left to the Leave and KeyPress
    ''' handlers, which write back only while m_Cell is set.
    ''' </summary>
    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        If m_Cell IsNot Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub


    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        If m_Cell IsNot Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False
    End Sub

    ''' <summary>
    ''' Fills ComboBoxCol with preset choices for the column, puts it over the cell and shows the
    ''' cell's current text. Columns 1-5 stay typeable so any number can be entered, while column 6
    ''' is limited to its two listed values.
    ''' </summary>
    Private Sub ShowComboBox(RowIndex As Integer, ColumnIndex As Integer)

        ' Reset on every call because column 6 switches the style to DropDownList.
        ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ComboBoxCol.Items.Clear()

        Select Case ColumnIndex
            Case 1, 2

                ComboBoxCol.Items.Add("0")
                ComboBoxCol.Items.Add("1000")
                ComboBoxCol.Items.Add("1500")
                ComboBoxCol.Items.Add("2000")
                ComboBoxCol.Items.Add("2500")
                ComboBoxCol.Items.Add("3000")


            Case 3, 4
                ComboBoxCol.Items.Add("同墙宽")
                ComboBoxCol.Items.Add("120")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("180")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("240")
                ComboBoxCol.Items.Add("300")
                ComboBoxCol.Items.Add("400")
            Case 5
                ComboBoxCol.Items.Add("120")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("180")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("240")
                ComboBoxCol.Items.Add("300")
                ComboBoxCol.Items.Add("400")
            Case 6
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDownList
                ComboBoxCol.Items.Add("矩形配筋")
                ComboBoxCol.Items.Add("单排配筋")
            Case 7, 8
                ComboBoxCol.Items.Add("2C22")
                ComboBoxCol.Items.Add("2C22+2C20")
                ComboBoxCol.Items.Add("4C20 2/2")
                ComboBoxCol.Items.Add("2C22/2C20")
                ComboBoxCol.Items.Add("2C22+2C20/2C22+2C20")
            Case 9
                ComboBoxCol.Items.Add("A10@100")
            Case 10
                ComboBoxCol.Items.Add("A8@100")
                ComboBoxCol.Items.Add("A8@100/200")
        End Select

        ' Parenting the box to the grid lets the grid-relative cell rectangle serve directly as
        ' its position.
        RulesGrid.Controls.Add(ComboBoxCol)

        ComboBoxCol.Left = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
        ComboBoxCol.Top = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
        ComboBoxCol.Width = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
        ComboBoxCol.Height = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height

        ComboBoxCol.Text = RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value
        ComboBoxCol.Visible = True
        ComboBoxCol.Focus()

    End Sub

    ''' <summary>
    ''' Validates the edited text before writing it back; on any failure a message is shown and the
    ''' cell keeps its old value. For columns 1-5 the text must be 同墙宽 (accepted only when the list
    ''' starts with it, i.e. columns 3 and 4) or a non-negative whole number. For example, "12.5"
    ''' fails because CInt gives 12 and 12 &lt;&gt; 12.5.
    ''' </summary>
    Private Sub ExitComboBox(RowIndex As Integer, ColumnIndex As Integer)
        Select Case ColumnIndex
            Case 1, 2, 3, 4, 5
                ' The empty branch lets 同墙宽 bypass every numeric check.
                If ComboBoxCol.Items(0).ToString() = "同墙宽" AndAlso ComboBoxCol.Text = "同墙宽" Then
                Else
                    If Not IsNumeric(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！",, "错误")
                        Return
                    End If

                    ' Column 3 additionally needs a value of at least 1.
                    If ColumnIndex = 3 AndAlso CInt(ComboBoxCol.Text) < 1 Then
                        MsgBox("格式的输入有误！",, "错误")
                        Return
                    End If


                    If Not IsNumeric(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！",, "错误")
                        Return
                    End If

                    If CInt(ComboBoxCol.Text) < 0 Then
                        MsgBox("格式的输入有误！",, "错误")
                        Return
                    End If

                    If CInt(ComboBoxCol.Text) <> CDbl(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！",, "错误")
                        Return
                    End If
                End If

                ' Ranges must not overlap. A minimum must be below its own row's maximum and not
                ' below the previous row's maximum: with a previous max of 1000 and an own max of
                ' 1500, a minimum of 1000 is accepted, while 900 or 1500 are rejected.
                If ColumnIndex = 1 Then  '判断洞宽和洞长匹配数值是否交叉
                    If CDbl(ComboBoxCol.Text) >= CDbl(RulesGrid.Rows(RowIndex).Cells(2).Value) Then
                        MsgBox("数据交叉！",, "错误")
                        Return
                    End If
                    If RulesGrid.Rows.Count > 1 Then
                        If RowIndex <> 0 Then
                            If CDbl(ComboBoxCol.Text) < CDbl(RulesGrid.Rows(RowIndex - 1).Cells(2).Value) Then
                                MsgBox("数据交叉！",, "错误")
                                Return
                            End If
                        End If
                    End If

                ElseIf ColumnIndex = 2 Then
                    ' Mirror rule for the maximum: it must be above its own minimum and not above
                    ' the next row's minimum, so neighbouring rows may share a boundary value.
                    If CDbl(ComboBoxCol.Text) <= CDbl(RulesGrid.Rows(RowIndex).Cells(1).Value) Then
                        MsgBox("数据交叉！",, "错误")
                        Return
                    End If

                    If RulesGrid.Rows.Count > 1 Then
                        If RowIndex <> RulesGrid.Rows.Count - 1 Then
                            If CDbl(ComboBoxCol.Text) > CDbl(RulesGrid.Rows(RowIndex + 1).Cells(1).Value) Then
                                MsgBox("数据交叉！",, "错误")
                                Return
                            End If
                        End If
                    End If
                End If
                ' Stores the text string itself, not a parsed number; RefreshRules converts it
                ' later.
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text.ToUpper
            Case Else
                ' Columns 6 and above are stored as typed, with no validation.
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End Select

    End Sub
    ''' <summary>
    ''' 添加规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' The new row continues from the last one. After a row ending at 1000, the new row spans
        ' 1000 to 1500; with no rows it spans 0 to 1200.
        Dim minOpeinng As Double = 0, maxOpening As Double = 1200
        If m_RulesNum <> 0 Then
            minOpeinng = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value)
            maxOpening = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value) + 500
        End If
        RulesGrid.Rows.Insert(m_RulesNum)
        RulesGrid.Rows(m_RulesNum).Cells(0).Value = True
        RulesGrid.Rows(m_RulesNum).Cells(1).Value = minOpeinng
        RulesGrid.Rows(m_RulesNum).Cells(2).Value = maxOpening
        RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(5).Value = "250"

        ' The rule mirrors the new row so the list index stays equal to the row index; the column
        ' shown as 同墙宽 is stored as H -1, and the "250" string is converted implicitly into DTL.
        Dim rule As New BeamCTRuleData
        rule.bCheck = RulesGrid.Rows(m_RulesNum).Cells(0).Value
        rule.OpeningMin = RulesGrid.Rows(m_RulesNum).Cells(1).Value
        rule.OpeningMax = RulesGrid.Rows(m_RulesNum).Cells(2).Value
        rule.B = -1
        rule.H = -1

        rule.DTL = RulesGrid.Rows(m_RulesNum).Cells(5).Value
        rule.BeamFamily = m_familyCT

        m_BeamRuleList.Add(rule)
        m_RulesNum += 1

    End Sub
    ''' <summary>
    ''' 删除规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If RulesGrid.Rows.Count = 0 Then
            Exit Sub
        End If
        If m_ClickRow = -1 Then
            m_ClickRow = RulesGrid.Rows.Count - 1
        End If

        ' Removing the same index from the grid and the list keeps the two aligned.
        RulesGrid.Rows.RemoveAt(m_ClickRow)
        m_BeamRuleList.RemoveAt(m_ClickRow)
        m_RulesNum -= 1
        ' m_ClickRow is kept only if a row still sits at that index. For example, with 3 rows and
        ' row 2 deleted, 2 rows remain and it becomes -1, so the next delete takes the last row.
        If RulesGrid.Rows.Count > m_ClickRow Then
        Else
            m_ClickRow = -1
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the given list in place from every grid row and returns the same object. Column 3
    ''' is not read, so B stays unset, and H is -1 for 同墙宽. Cell values convert implicitly, so
    ''' editor text such as "1500" becomes a number.
    ''' </summary>
    Private Function RefreshRules(rules As List(Of BeamCTRuleData)) As List(Of BeamCTRuleData)
        rules.Clear()
        For iRow = 0 To RulesGrid.Rows.Count - 1
            Dim rule As New BeamCTRuleData
            rule.bCheck = RulesGrid.Rows(iRow).Cells(0).Value
            rule.OpeningMin = RulesGrid.Rows(iRow).Cells(1).Value
            rule.OpeningMax = RulesGrid.Rows(iRow).Cells(2).Value

            If CStr(RulesGrid.Rows(iRow).Cells(4).Value) = "同墙宽" Then
                rule.H = -1
            Else
                rule.H = RulesGrid.Rows(iRow).Cells(4).Value
            End If
            rule.DTL = RulesGrid.Rows(iRow).Cells(5).Value
            rule.BeamFamily = m_familyCT

            rules.Add(rule)
        Next

        Return rules
    End Function
    ''' <summary>
    ''' Writes the rule list in one transaction as 布置窗台&lt;index&gt; = "min,max,H,DTL". For example,
    ''' a second rule of 1000 to 1500 with H -1 and DTL 250 is stored as 布置窗台1 = "1000,1500,-1,250".
    ''' </summary>
    Public Sub SetRule()
        Dim t As New Transaction(doc, "保存数据集")
        Try

            t.Start()
            Dim dic = m_data.GetPropertyDic()
            Dim keyList = dic.Keys.ToArray
            ' Before writing, each entry whose position in the property dictionary is at or past
            ' the grid's row count and whose key contains 布置窗台 is blanked, and GetCTRule skips
            ' blank values.
            For index = 0 To dic.Count - 1
                ' Keys(index) takes the key at that position in the dictionary's enumeration
                ' order.
                Dim key = dic.Keys(index)
                If index >= RulesGrid.Rows.Count AndAlso key.Contains("布置窗台") Then
                    m_data.SetPropertyValue(key, "")
                End If
            Next

            For iRule = 0 To m_BeamRuleList.Count - 1
                Dim rule = m_BeamRuleList(iRule)
                Dim key = "布置窗台" + iRule.ToString
                Dim value = CStr(rule.OpeningMin) + "," +
                    CStr(rule.OpeningMax) + "," +
                    CStr(rule.H) + "," +
                    CStr(rule.DTL)
                m_data.SetPropertyValue(key, value)
            Next

            t.Commit()

        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' 集中设置规则
    ''' 重新集中设置规则清空之前所有的设置
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="data"></param>
    ''' <param name="BeamRuleList"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetCTRule(doc As Document, data As DataSaveInDataStorage, BeamRuleList As List(Of BeamCTRuleData))

        ' Same storage format as SetRule, but it works on any document, store and list without
        ' needing a form.
        Dim t As New Transaction(doc, "保存数据集")
        Try
            t.Start()
            ' Every stored rule is blanked first, so keys past the new count do not come back;
            ' GetCTRule skips empty values.
            For Each key In data.GetPropertyDic().Keys.ToList
                If key.Contains("布置窗台") Then data.SetPropertyValue(key, "")
            Next
            For iRule = 0 To BeamRuleList.Count - 1
                Dim rule = BeamRuleList(iRule)
                Dim key = "布置窗台" + iRule.ToString
                Dim value = CStr(rule.OpeningMin) + "," +
                    CStr(rule.OpeningMax) + "," +
                     CStr(rule.H) + "," +
                    CStr(rule.DTL)

                data.SetPropertyValue(key, value)
            Next
            t.Commit()

        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    Private Sub RulesGrid_Paint(sender As Object, e As PaintEventArgs) Handles RulesGrid.Paint
        ' Draws a one-pixel light-grey border; Width - 1 and Height - 1 keep the right and bottom
        ' edges inside the grid.
        Dim pen As New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(pen, New System.Drawing.Rectangle(0, 0, RulesGrid.Width - 1, RulesGrid.Height - 1))
    End Sub

    ''' <summary>
    ''' Replaces the table with the rules stored under the 布置过梁 prefix, in the same "min,max,H,DTL"
    ''' format. Suffixes are probed from 0 up to the total property count minus one. Only the grid
    ''' and the shared list change; nothing is stored until SetRule or SetCTRule runs.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ''  Sub调用梁的过梁配置  
        ''读取项目单位下所有的属性和值集合  
        Dim propertyDic As Dictionary(Of String, String) = m_data.GetPropertyDic()
        Dim bHaveLiangRule = False
        ''需要读取 "布置过梁0~..." 属性
        For iRule = 0 To propertyDic.Count - 1
            Dim key = "布置过梁" + iRule.ToString
            Dim value = m_data.GetProperValue(key)
            ''获取属性值 
            If value <> "" Then

                bHaveLiangRule = True
                Exit For
            End If
        Next
        ' With no stored rule the grid is left untouched.
        If bHaveLiangRule = False Then
            MsgBox("过梁无任何已保存规则！",, "提示")
            Return
        End If

        m_BeamRuleList = New List(Of BeamCTRuleData)

        For iRule = 0 To propertyDic.Count - 1
            Dim key = "布置过梁" + iRule.ToString
            Dim value = m_data.GetProperValue(key)  '获取属性值
            If value = "" Then
                Continue For
            End If
            Dim rule = value.Split(",")
            Dim x = New BeamCTRuleData
            x.bCheck = True
            x.OpeningMin = CInt(rule(0).Trim)
            x.OpeningMax = CInt(rule(1).Trim)
            x.H = CInt(rule(2).Trim)
            x.DTL = CInt(rule(3).Trim)
            m_BeamRuleList.Add(x)
        Next

        ' Clearing the grid and resetting m_RulesNum restarts row insertion at index 0.
        RulesGrid.Rows.Clear()
        m_RulesNum = 0
        For Each rule As BeamCTRuleData In m_BeamRuleList
            RulesGrid.Rows.Insert(m_RulesNum)
            RulesGrid.Rows(m_RulesNum).Cells(0).Value = rule.bCheck
            RulesGrid.Rows(m_RulesNum).Cells(1).Value = rule.OpeningMin
            RulesGrid.Rows(m_RulesNum).Cells(2).Value = rule.OpeningMax
            RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
            If rule.H = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = rule.H
            End If
            RulesGrid.Rows(m_RulesNum).Cells(5).Value = rule.DTL

            rule.BeamFamily = m_familyCT
            m_RulesNum += 1
        Next

    End Sub

    Private Sub BtnSetrule_Click(sender As Object, e As EventArgs)
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

    End Sub

    ''' <summary>
    ''' Copies the grid into the rule list and sets isSave on the handler before the raise, so the
    ''' queued call knows a save was requested.
    ''' </summary>
    Private Sub AutoCTForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        m_Handler.isSave = True
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Enter (13) commits and hides the editor. Tab (9) commits, then reopens the editor on the
    ''' first selected cell, using the same skip rules as RulesGrid_CellClick.
    ''' </summary>
    Private Sub ComboBoxCol_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBoxCol.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ' Restores the typeable style that column 6 may have switched off.
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ElseIf Asc(e.KeyChar) = 9 Then
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            If RulesGrid.SelectedCells.Count = 0 Then
                Return
            End If
            Dim cell As DataGridViewCell = RulesGrid.SelectedCells(0)
            If cell.RowIndex = -1 Then
                Return
            End If
            If cell.RowIndex = -1 Then
                Return
            End If
            If (cell.ColumnIndex = 7 OrElse cell.ColumnIndex = 10) AndAlso RulesGrid.Rows(cell.RowIndex).Cells(6).Value.ToString() = "单排配筋" Then
                Exit Sub
            End If
            If cell.ColumnIndex = 9 AndAlso RulesGrid.Rows(cell.RowIndex).Cells(6).Value.ToString() = "矩形配筋" Then
                Exit Sub
            End If
            If cell.ColumnIndex = 3 Then
                Exit Sub
            End If
            m_ClickRow = cell.RowIndex
            If cell.ColumnIndex <> -1 AndAlso cell.ColumnIndex <> 0 Then
                If cell.ColumnIndex = 11 Then
                    Exit Sub
                End If
                m_Cell = cell
                ShowComboBox(cell.RowIndex, cell.ColumnIndex)
            End If
        End If
    End Sub

    Private Sub AutoCTForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Calls RestoreData on the handler kept in PubModule, which is a separate object from this
        ' form's m_Handler.
        PubModule.m_Handler.RestoreData()
    End Sub
End Class
