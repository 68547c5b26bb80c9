' Hosts a Revit form for editing beam layout rules and handing them to an external-event handler
' that does the model work. Init sets the form up for one beam kind, finds the matching "CX"
' family or loads it from disk, and fills RulesGrid from rules saved in data storage, or from two
' default rules. Each grid cell is edited through one floating ComboBoxCol: a click places it over
' the cell, and leaving it checks the text and writes it back. The action buttons rebuild
' m_BeamRuleList from the grid, record the selected rule and the pick mode, then raise m_ExEvent.
' The shared GetXXRule and SetXXRuleDic methods read and write the rules as a delimited string.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Public Class AutoFLForm

    ''' <summary>
    ''' Shared, so it is read through the class rather than a form instance; holds the grid row
    ''' index of the rule chosen when an action button was pressed.
    ''' </summary>
    Public Shared m_SelectRule As Integer = 0          ' 选中规则
    Public Shared m_AddWallName As Boolean = False          '是否包含墙体名称
    ''' <summary>
    ''' Count of rows this form has inserted; new rows go in at this index, so the grid and this
    ''' counter must change together on add, copy and delete.
    ''' </summary>
    Private m_RulesNum As Integer = 0                   ' 规则个数
    Private m_beamTList As IList(Of Element) = Nothing  ' 梁族类型
    Private m_familyFL As Family = Nothing               ' 梁族
    ' 梁参数 梁宽，梁高，底部标高
    Public m_BeamRuleList As List(Of BeamFLRuleData)
    Public m_bPickObject As String = ""

    Public m_levels As IList(Of Level)                 '所有标高
    Public m_selectLevels As New List(Of Level)        '选中的标高

    ''' <summary>
    ''' Row index used by delete and copy; -1 means no valid row, and delete then falls back to the
    ''' last row.
    ''' </summary>
    Private m_ClickRow As Integer = 0
    ''' <summary>
    ''' Cell being edited through ComboBoxCol; Nothing when no edit is open, which stops the Leave
    ''' handler from writing to the grid.
    ''' </summary>
    Private m_Cell As DataGridViewCellEventArgs = Nothing
    ''' <summary>
    ''' Beam kind passed to Init; the form branches on "反梁" against all other values.
    ''' </summary>
    Dim beamType As String '梁/反梁,暗梁

    ''' <summary>
    ''' Only one of m_Handler and m_Handler1 is created in Init, depending on beamType, and
    ''' m_ExEvent wraps that one.
    ''' </summary>
    Public m_Handler As AutoFLEx
    Public m_Handler1 As AutoALEx
    Public m_ExEvent As ExternalEvent
    Public m_datastorage As DataSaveInDataStorage

    '-----------------------------
    Private Sub ShowComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        ComboBoxCol.Items.Clear()

        Select ColumnIndex
            Case 1
                ComboBoxCol.Items.Add("同墙宽")
                ComboBoxCol.Items.Add("100")
                ComboBoxCol.Items.Add("120")
                ComboBoxCol.Items.Add("200")
            Case 2
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("250")
                ComboBoxCol.Items.Add("300")
            Case 3
                ' The first preset in column 3 is the same-as-wall keyword that RefreshRules turns
                ' into 0, so it must match the text checked there.
                If beamType = "反梁" Then
                    ComboBoxCol.Items.Add("同墙底")
                    ComboBoxCol.Items.Add("-100")
                    ComboBoxCol.Items.Add("100")
                Else
                    ComboBoxCol.Items.Add("同墙顶")
                    ComboBoxCol.Items.Add("-100")
                    ComboBoxCol.Items.Add("100")
                End If

        End Select

        RulesGrid.Controls.Add(ComboBoxCol)
        ComboBoxCol.Left = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
        ComboBoxCol.Top = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
        ComboBoxCol.Width = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
        ComboBoxCol.Height = RulesGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
        ComboBoxCol.Text = RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value
        ComboBoxCol.Visible = True
        ComboBoxCol.Focus()
    End Sub

    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        If Not m_Cell Is Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As Object, e As System.EventArgs) Handles ComboBoxCol.Leave
        '选择列表，离开事件 
        If Not m_Cell Is Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False
    End Sub

    ''' <summary>
    ''' Checks the combo text for the column and copies it into the cell only when it passes; on
    ''' failure a message box is shown and the cell keeps its old value.
    ''' </summary>
    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        Select ColumnIndex
            Case 0
                ' 名称数据类型检查
                If ComboBoxCol.Text = "" Then
                    MsgBox("格式的输入有误！", , "错误")
                    Exit Sub
                End If
            Case 1
                ' 梁宽数据类型检查
                If ComboBoxCol.Text <> "同墙宽" Then
                    ' Width must be a positive whole number unless it is the keyword; CInt = CDbl
                    ' rejects fractions, so "120.5" gives 120 against 120.5 and fails, while "120"
                    ' passes.
                    If Not (IsNumeric(ComboBoxCol.Text) AndAlso CInt(ComboBoxCol.Text) = CDbl(ComboBoxCol.Text) AndAlso CInt(ComboBoxCol.Text) > 0) Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                End If
            Case 2
                ' 梁高数据类型检查
                If Not (IsNumeric(ComboBoxCol.Text) AndAlso CInt(ComboBoxCol.Text) = CDbl(ComboBoxCol.Text) AndAlso CInt(ComboBoxCol.Text) > 0) Then
                    MsgBox("格式的输入有误！", , "错误")
                    Exit Sub
                End If
            Case 3
                ' Column 3 accepts any number, including negatives such as -100, or the keyword
                ' that fits the beam kind.
                If beamType = "反梁" Then
                    If ComboBoxCol.Text <> "同墙底" Then
                        ' 底部数据类型检查
                        If Not IsNumeric(ComboBoxCol.Text) Then
                            MsgBox("格式的输入有误！", , "错误")
                            Exit Sub
                        End If
                    End If
                Else
                    If ComboBoxCol.Text <> "同墙顶" Then
                        ' 底部数据类型检查
                        If Not IsNumeric(ComboBoxCol.Text) Then
                            MsgBox("格式的输入有误！", , "错误")
                            Exit Sub
                        End If
                    End If
                End If
        End Select

        RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
    End Sub

    Private Sub RulesGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles RulesGrid.CellClick
        ' A click on the column header row is ignored; a click on the row header still sets the
        ' row used by delete and copy but opens no editor.
        If e.RowIndex = -1 Then Exit Sub
        m_ClickRow = e.RowIndex
        If e.ColumnIndex = -1 Then Exit Sub
        m_Cell = e
        ShowComboBox(e.RowIndex, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' Appends a default rule at index m_RulesNum: name "FL", width as the wall, height 200, and
    ''' the same-as-wall offset for this beam kind.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        If RulesGrid.Rows.Count = 0 Then m_ClickRow = 0

        RulesGrid.Rows.Insert(m_RulesNum)
        RulesGrid.Rows(m_RulesNum).Cells(0).Value = "FL"
        RulesGrid.Rows(m_RulesNum).Cells(1).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(2).Value = 200
        If beamType = "反梁" Then
            RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙底"
        Else
            RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙顶"
        End If
        m_RulesNum += 1
    End Sub

    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        If RulesGrid.Rows.Count = 0 Then Exit Sub
        ' After the previous delete removed the last row, m_ClickRow is -1, so this delete takes
        ' the current last row.
        If m_ClickRow = -1 Then m_ClickRow = RulesGrid.Rows.Count - 1
        RulesGrid.Rows.RemoveAt(m_ClickRow)

        ' If the removed row was the last one, the index now points past the end and is reset to
        ' -1.
        If RulesGrid.RowCount - 1 < m_ClickRow Then m_ClickRow = -1
        m_RulesNum -= 1
    End Sub

    ''' <summary>
    ''' Needs exactly one selected cell, whose row becomes the active rule; the grid is then copied
    ''' into m_BeamRuleList before the handler is flagged and the event raised.
    ''' </summary>
    Private Sub BtnByWall_Click(sender As Object, e As EventArgs) Handles BtnByWall.Click
        If RulesGrid.SelectedCells.Count <> 1 Then
            MsgBox("请先选中布置规则", , "提示")
            Exit Sub
        End If
        m_SelectRule = RulesGrid.SelectedCells(0).RowIndex

        '再把rules存
        m_bPickObject = "按墙"
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If
        m_AddWallName = CheckBox2.Checked
        m_ExEvent.Raise()

    End Sub

    Private Sub BtnByRoom_Click(sender As Object, e As EventArgs) Handles BtnByRoom.Click
        If RulesGrid.SelectedCells.Count <> 1 Then
            MsgBox("请先选中布置规则", , "提示")
            Exit Sub
        End If
        m_SelectRule = RulesGrid.SelectedCells(0).RowIndex

        m_bPickObject = "按房间"
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If

        m_AddWallName = CheckBox2.Checked
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Clears the passed list and refills it from every grid row, returning the same list; "同墙宽"
    ''' becomes the width marker -5555 and either same-as-wall offset becomes 0, while other cells
    ''' are converted implicitly from the cell value.
    ''' </summary>
    Private Function RefreshRules(rules As List(Of BeamFLRuleData)) As List(Of BeamFLRuleData)
        rules.Clear()
        For i = 0 To RulesGrid.Rows.Count - 1
            Dim rule As New BeamFLRuleData
            rule.Name = RulesGrid.Rows(i).Cells(0).Value.ToString
            If RulesGrid.Rows(i).Cells(1).Value.ToString = "同墙宽" Then
                rule.B = -5555
            Else
                rule.B = RulesGrid.Rows(i).Cells(1).Value
            End If

            rule.H = RulesGrid.Rows(i).Cells(2).Value

            ' Both keywords map to 0, so a typed offset of 0 is shown as the keyword the next time
            ' Init loads the rules.
            If RulesGrid.Rows(i).Cells(3).Value.ToString = "同墙底" OrElse RulesGrid.Rows(i).Cells(3).Value.ToString = "同墙顶" Then
                rule.Bottom = 0
            Else
                rule.Bottom = RulesGrid.Rows(i).Cells(3).Value
            End If

            rule.BeamFamily = m_familyFL
            rules.Add(rule)
        Next

        Return rules

    End Function

    ''' <summary>
    ''' Duplicates the clicked row's width, height and offset into a new row at the end, with a
    ''' fresh name.
    ''' </summary>
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If RulesGrid.Rows.Count = 0 Then
            Exit Sub
        End If
        If m_ClickRow = -1 Then
            If RulesGrid.Rows.Count <> 0 Then m_ClickRow = 0
        End If
        RulesGrid.Rows.Insert(m_RulesNum)

        '生成不重复的名称
        Dim i As Integer = 1
        Dim str As String = "FL"
        While (True)
            Dim isFind As Boolean = False
            For j = 0 To RulesGrid.Rows.Count - 1
                If RulesGrid.Rows(j).Cells(0).Value Is Nothing Then Continue For
                If RulesGrid.Rows(j).Cells(0).Value.ToString = str & i Then
                    isFind = True
                    Exit For
                End If
            Next
            If isFind Then
                i += 1
            Else
                Exit While
            End If
        End While

        RulesGrid.Rows(m_RulesNum).Cells(0).Value = str & i
        RulesGrid.Rows(m_RulesNum).Cells(1).Value = RulesGrid.Rows(m_ClickRow).Cells(1).Value
        RulesGrid.Rows(m_RulesNum).Cells(2).Value = RulesGrid.Rows(m_ClickRow).Cells(2).Value
        RulesGrid.Rows(m_RulesNum).Cells(3).Value = RulesGrid.Rows(m_ClickRow).Cells(3).Value

        m_RulesNum += 1
    End Sub

    ''' <summary>
    ''' Manual placement runs like the other actions but refuses a rule whose width is the
    ''' wall-width keyword.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If RulesGrid.SelectedCells.Count <> 1 Then
            MsgBox("请先选中布置规则。", , "提示")
            Exit Sub
        End If
        If RulesGrid.Rows(RulesGrid.SelectedCells(0).RowIndex).Cells(1).Value.ToString = "同墙宽" Then
            MsgBox("手动布置的梁宽不支持同墙宽，请选择一个非同墙宽的规则，重新进行手动布置。", , "提示")
            Exit Sub
        End If
        m_SelectRule = RulesGrid.SelectedCells(0).RowIndex
        m_bPickObject = "手动"
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If
        m_ExEvent.Raise()
    End Sub

    Private Sub RulesGrid_Paint(sender As Object, e As PaintEventArgs) Handles RulesGrid.Paint
        ' Draws a one-pixel grey border just inside the grid's bounds on each repaint.
        Using borderPen = New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            e.Graphics.DrawRectangle(borderPen, New System.Drawing.Rectangle(0, 0, RulesGrid.Width - 1, RulesGrid.Height - 1))
        End Using
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If RulesGrid.SelectedCells.Count <> 1 Then
            MsgBox("请先选中布置规则。", , "提示")
            Exit Sub
        End If
        m_SelectRule = RulesGrid.SelectedCells(0).RowIndex
        m_bPickObject = "批量"
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If
        m_AddWallName = CheckBox2.Checked
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Stores the current grid rules through the handler without choosing a pick mode.
    ''' </summary>
    Private Sub BtnSet_Click(sender As Object, e As EventArgs) Handles BtnSet.Click
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If

    End Sub

    ''' <summary>
    ''' Returns False only when the family is not in the project and its .rfa file is missing. For
    ''' "暗梁" it relabels column 3 as a top height, hides the name column and the batch button, and
    ''' uses AutoALEx; any other value uses AutoFLEx.
    ''' </summary>
    Public Function Init(doc As Document, beamType As String, datastorage As DataSaveInDataStorage) As Boolean
        '初始化所有标高
        m_levels = RevitFloorClass.GetFloorLevels(doc)
        Me.beamType = beamType
        If beamType = "暗梁" Then
            RulesGrid.Columns(3).HeaderText = "顶部高度(mm)"
            RulesGrid.Columns(0).Visible = False
            Me.Text = "布置暗梁"
            CheckBox2.Visible = True
            BtnByWall.Text = "选结构墙布置"
            Button2.Visible = False
            m_Handler1 = New AutoALEx
            m_ExEvent = ExternalEvent.Create(m_Handler1)
            m_Handler1.BeamForm = Me
        Else
            m_Handler = New AutoFLEx
            BtnByWall.Text = "选建筑墙布置"
            m_ExEvent = ExternalEvent.Create(m_Handler)
            m_Handler.BeamForm = Me
        End If
        ' 搜索所有的族梁类型（找到族）
        Dim Collector As New FilteredElementCollector(doc)
        Collector.OfClass(GetType(Family))
        m_beamTList = Collector.ToElements()
        m_datastorage = datastorage

        ' 检查项目文件中是否有梁族
        If Not m_beamTList Is Nothing AndAlso m_beamTList.Count Then
            For Each elem In m_beamTList
                ' The family is matched by the exact name "CX" plus the beam kind, such as "CX反梁".
                If TypeOf elem Is Family AndAlso elem.Name = "CX" & beamType Then
                    m_familyFL = elem
                    Exit For
                End If
            Next
        End If

        If m_familyFL Is Nothing Then
            ' The fallback file sits in RFA\<Revit version number>\ beside the running assembly;
            ' Dir$ returns an empty string when the file does not exist.
            Dim familyPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\RFA\" & doc.Application.VersionNumber & "\CX" & beamType & ".rfa"
            If Dir$(familyPath) = "" Then
                MsgBox("缺少 CX" & beamType & ".rfa" & " 文件", , "提示")
                Return False
            End If
            ' Loading a family changes the document, so it is wrapped in its own transaction.
            Dim tran4 As New Transaction(doc, "LoadFamily")
            tran4.Start()
            doc.LoadFamily(familyPath, m_familyFL)
            tran4.Commit()
        End If

        If beamType = "反梁" Then
            GetFLRule(m_datastorage, m_familyFL, m_BeamRuleList)
        Else
            GetALRule(m_datastorage, m_familyFL, m_BeamRuleList)
        End If

        ' With nothing stored, two default rules are used, one with wall width and one 200 wide,
        ' both 200 high with offset 0; their names are left unset.
        If m_BeamRuleList Is Nothing OrElse m_BeamRuleList.Count = 0 Then
            m_BeamRuleList = New List(Of BeamFLRuleData)
            Dim rule1 As New BeamFLRuleData(), rule2 As New BeamFLRuleData()
            rule1.bCheck = True
            rule1.B = -5555
            rule1.H = 200
            rule1.Bottom = 0
            rule1.BeamFamily = m_familyFL

            rule2.bCheck = True
            rule2.B = 200
            rule2.H = 200
            rule2.Bottom = 0
            rule2.BeamFamily = m_familyFL

            m_BeamRuleList.Add(rule1)
            m_BeamRuleList.Add(rule2)
        End If

        ' Each rule is written to the grid at m_RulesNum, and the counter grows, so rules added
        ' later append after these rows.
        For Each rule In m_BeamRuleList
            RulesGrid.Rows.Insert(m_RulesNum)
            RulesGrid.Rows(m_RulesNum).Cells(0).Value = rule.Name '编号

            If rule.B = -5555 Then
                RulesGrid.Rows(m_RulesNum).Cells(1).Value = "同墙宽" '梁宽
            Else
                RulesGrid.Rows(m_RulesNum).Cells(1).Value = rule.B '梁宽
            End If

            RulesGrid.Rows(m_RulesNum).Cells(2).Value = rule.H '梁高

            If rule.Bottom = 0 Then
                If beamType = "反梁" Then
                    RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙底" '底部标高
                Else
                    RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙顶" '顶部标高
                End If

            Else
                RulesGrid.Rows(m_RulesNum).Cells(3).Value = rule.Bottom '底部标高
            End If

            rule.BeamFamily = m_familyFL
            m_RulesNum += 1

        Next
        Return True
    End Function

    ''' <summary>
    ''' Parses the "pub_fl_rule" string, with rules separated by "*" and fields "Name,B,H,Bottom"
    ''' separated by ","; "A,-5555,200,0*B,200,250,100*" gives two rules, and the empty piece after
    ''' the trailing "*" is skipped. A missing or empty value leaves a new empty list.
    ''' </summary>
    Public Shared Sub GetFLRule(datastorage As DataSaveInDataStorage, familyFL As Family, ByRef BeamRuleList As List(Of BeamFLRuleData))
        BeamRuleList = New List(Of BeamFLRuleData)
        Dim rule As String
        rule = datastorage.GetProperValue("pub_fl_rule")
        If Not rule Is Nothing AndAlso rule <> "" Then
            Dim rs As String() = rule.Split("*")
            For Each r As String In rs
                If r = "" Then Continue For
                Dim rule_data As BeamFLRuleData = New BeamFLRuleData()
                Dim valus As String() = r.Split(",")
                rule_data.bCheck = True
                rule_data.Name = valus(0)
                rule_data.B = valus(1)
                rule_data.H = valus(2)
                rule_data.Bottom = valus(3)
                rule_data.BeamFamily = familyFL

                BeamRuleList.Add(rule_data)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as GetFLRule but for "pub_al_rule", whose rules have no name field: "B,H,Bottom".
    ''' </summary>
    Public Shared Sub GetALRule(datastorage As DataSaveInDataStorage, familyFL As Family, ByRef BeamRuleList As List(Of BeamFLRuleData))
        BeamRuleList = New List(Of BeamFLRuleData)
        Dim rule As String
        rule = datastorage.GetProperValue("pub_al_rule")
        If Not rule Is Nothing AndAlso rule <> "" Then
            Dim rs As String() = rule.Split("*")
            For Each r As String In rs
                If r = "" Then Continue For
                Dim rule_data As BeamFLRuleData = New BeamFLRuleData()
                Dim valus As String() = r.Split(",")
                rule_data.bCheck = True
                rule_data.B = valus(0)
                rule_data.H = valus(1)
                rule_data.Bottom = valus(2)
                rule_data.BeamFamily = familyFL

                BeamRuleList.Add(rule_data)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Wraps the raw stored string, without parsing it, in a nested dictionary under "fl"; the
    ''' result is empty when nothing is stored.
    ''' </summary>
    Public Shared Sub GetFLRule(datastorage As DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))
        pdic = New Dictionary(Of String, Dictionary(Of String, String))
        Dim rule As String
        rule = datastorage.GetProperValue("pub_fl_rule")
        If Not rule Is Nothing AndAlso rule <> "" Then
            Dim dic2 As New Dictionary(Of String, String)
            dic2.Add("fl", rule)
            pdic.Add("fl", dic2)
        End If
    End Sub

    Public Shared Sub GetALRule(datastorage As DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))
        pdic = New Dictionary(Of String, Dictionary(Of String, String))
        Dim rule As String
        rule = datastorage.GetProperValue("pub_al_rule")
        If Not rule Is Nothing AndAlso rule <> "" Then
            Dim dic2 As New Dictionary(Of String, String)
            dic2.Add("al", rule)
            pdic.Add("al", dic2)
        End If
    End Sub


    ''' <summary>
    ''' Flags the reverse-beam handler and raises the event, so the handler runs later on Revit's
    ''' side rather than within this call.
    ''' </summary>
    Private Sub SetFLRule()
        m_Handler.isSetRule = True
        m_ExEvent.Raise()
    End Sub
    Private Sub SetALRule()
        m_Handler1.isSetRule = True
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Writes the rules in the format GetFLRule reads, ending each rule with "*", inside a
    ''' transaction because the storage write changes the document.
    ''' </summary>
    Public Shared Sub SetFLRuleDic(doc As Document, data As DataSaveInDataStorage, BeamRuleList As List(Of BeamFLRuleData))

        Dim tran5 As Transaction = New Transaction(doc, "fl_ts")
        tran5.Start()
        Dim str3 As String = ""
        For Each rule As BeamFLRuleData In BeamRuleList

            Dim str2 As String = rule.Name.ToString() & "," & rule.B.ToString() & "," & rule.H.ToString() & "," & rule.Bottom.ToString()
            str3 = str3 & str2 & "*"

        Next
        data.SetPropertyValue("pub_fl_rule", str3)
        tran5.Commit()
    End Sub

    ''' <summary>
    ''' Writes only B, H and Bottom per rule, matching what GetALRule reads back.
    ''' </summary>
    Public Shared Sub SetALRuleDic(doc As Document, data As DataSaveInDataStorage, BeamRuleList As List(Of BeamFLRuleData))

        Dim tran5 As Transaction = New Transaction(doc, "al_ts")
        tran5.Start()
        Dim str3 As String = ""
        For Each rule As BeamFLRuleData In BeamRuleList

            Dim str2 As String = rule.B.ToString() & "," & rule.H.ToString() & "," & rule.Bottom.ToString()
            str3 = str3 & str2 & "*"

        Next
        data.SetPropertyValue("pub_al_rule", str3)
        tran5.Commit()
    End Sub

    ''' <summary>
    ''' Copies the grid into m_BeamRuleList and flags the handler, so edits are handed over even if
    ''' no action button was used.
    ''' </summary>
    Private Sub AutoFLForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        If beamType = "反梁" Then
            SetFLRule()
        Else
            SetALRule()
        End If

    End Sub

    Private Sub AutoFLForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub
End Class
