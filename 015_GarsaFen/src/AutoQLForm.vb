' Provides the WinForms dialog for Revit where users edit ring-beam placement rules and start
' placement. Each rule row maps a wall-width range to a beam width and height, with -1 standing
' for 同墙宽. The rules live both in the RulesGrid and in the shared m_BeamRuleList, and RefreshRules
' or ExitComboBox copy grid values back into the list. Init must run first: it loads the CX圈梁
' family, reads saved rules from the DataSaveInDataStorage and fills the grid. Placement and
' saving happen later in the AutoQLEx handler, which the buttons and FormClosing trigger through
' m_ExEvent.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Public Class AutoQLForm
    ''' <summary>
    ''' Count of rows inserted into RulesGrid, used as the insert position for the next row. Init
    ''' and BtnAdd_Click raise it and BtnDelete_Click lowers it, so it tracks RulesGrid.Rows.Count.
    ''' </summary>
    Dim m_RulesNum As Integer = 0
    ''' <summary>
    ''' Shared, so every form instance and any code reading AutoQLForm.m_BeamRuleList sees the same
    ''' list. Index i lines up with grid row i and with the stored key 布置圈梁i.
    ''' </summary>
    Public Shared m_BeamRuleList As List(Of BeamQLRuleData)
    Dim m_beamTList As IList(Of Element) = Nothing
    Dim m_familyQL As Family = Nothing
    ''' <summary>
    ''' False asks the handler to place by the levels picked in BtnOk_Click; True is set by
    ''' Button1_Click (pick-object mode).
    ''' </summary>
    Public m_bPickObject As Boolean = False
    Public m_levels As New List(Of Level)
    ''' <summary>
    ''' Filled from SelectLevelForm.m_CheckLevels when the level dialog returns OK, and cleared on
    ''' every BtnOk press.
    ''' </summary>
    Public m_selectLevels As New List(Of Level)
    ''' <summary>
    ''' Row last clicked in the grid, or -1 for none; BtnDelete_Click removes this row, or the last
    ''' row when it is -1.
    ''' </summary>
    Dim m_ClickRow As Integer = -1
    ''' <summary>
    ''' Grid cell that the floating ComboBoxCol is editing; Nothing when no edit is open, so Leave
    ''' and KeyPress commit at most once.
    ''' </summary>
    Dim m_Cell As DataGridViewCell = Nothing
    ''' <summary>
    ''' Mode description text rebuilt by SetFs from the radio buttons and text boxes, then parsed
    ''' back by RefreshRules; after GetRule it may hold whatever was stored under 圈梁规则.
    ''' </summary>
    Dim m_fs As String = ""
    Dim m_fsIndex As Integer = 1
    Shared m_WallHs As List(Of Integer)
    Shared m_BottomHs As List(Of Integer)

    Dim doc As Autodesk.Revit.DB.Document
    ' Handler
    Public m_Handler As AutoQLEx
    ''' <summary>
    ''' Raising this queues m_Handler to run inside Revit's API context, because a modeless form's
    ''' own event handlers can't change the model directly.
    ''' </summary>
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Mirrors ccbWallH.Checked and is refreshed on every SetFs call.
    ''' </summary>
    Public isccwall As Boolean
    Public isclick As Boolean = True

    ''' <summary>
    ''' Sets up the form for one document and returns False only when the CX圈梁 family is neither in
    ''' the document nor in the RFA folder. The handler must exist before the grid fills, because
    ''' the buttons raise m_ExEvent.
    ''' </summary>
    Public Function Init(ByVal doc As Document) As Boolean
        m_Handler = New AutoQLEx
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.BeamForm = Me

        Me.doc = doc
        ' Collects every Family in the document and takes the first one named exactly CX圈梁 as the
        ' beam family for all rules.
        Dim collector As New FilteredElementCollector(doc)
        collector.OfClass(GetType(Family))
        m_beamTList = collector.ToElements()

        If Not m_beamTList Is Nothing AndAlso m_beamTList.Count <> 0 Then
            For Each t As Family In m_beamTList
                If t.Name = "CX圈梁" Then
                    m_familyQL = t
                    Exit For
                End If
            Next
        End If

        ' Falls back to <assembly folder>\RFA\<Revit VersionNumber>\CX圈梁.rfa, so every Revit
        ' version needs its own copy next to the add-in.
        If m_familyQL Is Nothing Then
            Dim s As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\RFA\" + doc.Application.VersionNumber + "\CX圈梁.rfa"
            ' Dir returns an empty string when no file matches, which ends Init before any
            ' transaction opens.
            If Dir(s) = "" Then
                MsgBox("缺少 CX圈梁.rfa 文件", , "提示：")
                Return False
            End If

            Dim t As Transaction = New Transaction(doc, "LoadFamily")
            t.Start()
            doc.LoadFamily(s, m_familyQL)
            t.Commit()
        End If

        ' The storage object is built and read inside an open transaction; any exception rolls it
        ' back and is shown, and Init then carries on with whatever GetRule had set.
        Dim t1 = New Transaction(doc, "生成数据集")
        Try
            t1.Start()
            m_data = New RevitLibIxreVik.DataSaveInDataStorage(doc)
            GetRule(m_data, m_fs, m_BeamRuleList)
            t1.Commit()
        Catch ex As Exception
            t1.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

        ' InitUi reads m_data, so it must follow the storage creation above.
        InitUi()
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitProperty)

        '加载默认
        If m_BeamRuleList Is Nothing OrElse m_BeamRuleList.Count = 0 Then
            ' With nothing stored, one default rule is created: walls 0–200 wide, beam size
            ' following the wall, wall height 4000 and overhang 200.
            m_BeamRuleList = New List(Of BeamQLRuleData)
            Dim r As BeamQLRuleData = New BeamQLRuleData
            r.bCheck = True
            r.WallWidthMin = 0
            r.WallWidthMax = 200
            ' -1 for B or H is the marker for 同墙宽; the grid shows the text and RefreshRules and
            ' ExitComboBox turn it back into -1.
            r.B = -1
            r.H = -1
            r.WallHight = 4000
            ' -55555 is the marker RefreshRules also uses when the height text is 半高.
            r.BottomH = -55555
            r.DTL = 200
            r.FS = m_fs
            r.FSIndex = 1
            r.BeamFamily = m_familyQL
            m_BeamRuleList.Add(r)
        End If

        ' Each stored rule becomes one grid row in list order. Rules loaded from storage also get
        ' the document's beam family here, because GetRule does not set it.
        For Each r As BeamQLRuleData In m_BeamRuleList
            RulesGrid.Rows.Insert(m_RulesNum)
            RulesGrid.Rows(m_RulesNum).Cells(0).Value = r.bCheck
            RulesGrid.Rows(m_RulesNum).Cells(1).Value = r.WallWidthMin
            RulesGrid.Rows(m_RulesNum).Cells(2).Value = r.WallWidthMax

            If r.B = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(3).Value = r.B
            End If

            If r.H = -1 Then
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
            Else
                RulesGrid.Rows(m_RulesNum).Cells(4).Value = r.H
            End If

            r.BeamFamily = m_familyQL
            m_RulesNum += 1
        Next

        ' Column 5 shows the mode text; CellClick still opens an empty combo box over it, but
        ' users can't type into the cell itself.
        RulesGrid.Columns(5).ReadOnly = True
        Return True
    End Function

    ''' <summary>
    ''' Restores the radio buttons, the checkbox and the six text boxes from the comma list under
    ''' 圈梁规则: mode number, checkbox, then TextBox1 to TextBox6.
    ''' </summary>
    Public Sub InitUi()
        Dim str = m_data.GetProperValue("圈梁规则")
        If str = "" Then
            RadioButton1.Checked = True
            ccbWallH.Checked = False
            TextBox1.Text = "4"
            TextBox2.Text = "半高"
            TextBox3.Text = "200"
            TextBox4.Text = "4"
            TextBox5.Text = "3"
            TextBox6.Text = "200"
        Else
            ' Assumes at least eight comma fields, for example "1,False,4,半高,200,4,3,200"; fewer
            ' fields make the indexing throw. A mode number outside 1–3 leaves the radio buttons
            ' as they are.
            Dim s = str.Split(","c)
            Dim num = CInt(s(0).Trim())
            If num = 1 Then
                RadioButton1.Checked = True
            ElseIf num = 2 Then
                RadioButton2.Checked = True
            ElseIf num = 3 Then
                RadioButton3.Checked = True
            End If
            ccbWallH.Checked = CBool(s(1).Trim())
            TextBox1.Text = s(2).Trim()
            TextBox2.Text = s(3).Trim()
            TextBox3.Text = s(4).Trim()
            TextBox4.Text = s(5).Trim()
            TextBox5.Text = s(6).Trim()
            TextBox6.Text = s(7).Trim()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds BeamRuleList from every non-empty 布置圈梁&lt;n&gt; property, in the dictionary's
    ''' enumeration order. fs is overwritten only when 圈梁规则 is non-empty.
    ''' </summary>
    Public Shared Sub GetRule(ByVal data As RevitLibIxreVik.DataSaveInDataStorage,
                              ByRef fs As String, ByRef BeamRuleList As List(Of BeamQLRuleData))
        BeamRuleList = New List(Of BeamQLRuleData)
        Dim pdic As Dictionary(Of String, String) = data.GetPropertyDic

        For Each kv In pdic
            ' Substring match, so any key containing 布置圈梁 counts as a rule key.
            If Not kv.Key.Contains("布置圈梁") Then
                Continue For
            End If

            Dim s As String = kv.Key
            Dim ruleStr = data.GetProperValue(s)

            ' SetRule blanks stale rule keys instead of removing them, so blank values are skipped
            ' here.
            If ruleStr = "" Then
                Continue For
            End If

            Dim ss As String() = ruleStr.Split(","c)
            Dim r As BeamQLRuleData = New BeamQLRuleData
            r.bCheck = True
            ' Field order is min,max,H,B,DTL,FSIndex, the same order SetRule writes;
            ' "0,200,-1,-1,200,1" gives a 0–200 rule with both sizes following the wall width.
            r.WallWidthMin = CInt(ss(0).Trim())
            r.WallWidthMax = CInt(ss(1).Trim())
            r.H = CInt(ss(2).Trim())
            r.B = CInt(ss(3).Trim())
            r.DTL = CInt(ss(4).Trim())
            r.FSIndex = CInt(ss(5).Trim())
            BeamRuleList.Add(r)
        Next

        ' The rules themselves never store FS, only FSIndex; the full mode text comes from this
        ' single property.
        Dim fsStr = data.GetProperValue("圈梁规则")
        If fsStr <> "" Then
            fs = fsStr
        End If
    End Sub

    ''' <summary>
    ''' Copies the raw stored strings into a two-level dictionary in which each entry holds exactly
    ''' one key/value pair. SetQlRule can later write them back through it.
    ''' </summary>
    Public Shared Sub GetRule(ByVal data As RevitLibIxreVik.DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))
        pdic = New Dictionary(Of String, Dictionary(Of String, String))
        Dim alldic As Dictionary(Of String, String) = data.GetPropertyDic

        For Each kv In alldic
            If Not kv.Key.Contains("布置圈梁") Then
                Continue For
            End If

            Dim s As String = kv.Key
            Dim ruleStr = data.GetProperValue(s)

            If ruleStr = "" Then
                Continue For
            End If

            ' Adding a key that is already in pdic would throw, but dictionary keys are already
            ' unique.
            Dim kdic As New Dictionary(Of String, String)
            kdic.Add(s, ruleStr)
            pdic.Add(kv.Key, kdic)
        Next

        Dim fsStr = data.GetProperValue("圈梁规则")

        If fsStr <> "" Then
            Dim rdic As New Dictionary(Of String, String)
            rdic.Add("圈梁规则", fsStr)
            pdic.Add("圈梁规则", rdic)
        End If
    End Sub

    ''' <summary>
    ''' Same save as the Shared SetRule, except the mode text comes from the 圈梁规则 entry built by the
    ''' second GetRule overload.
    ''' </summary>
    Public Shared Sub SetQlRule(ByVal doc As Document, ByVal data As RevitLibIxreVik.DataSaveInDataStorage, ByVal BeamRuleList As List(Of BeamQLRuleData), ByVal pdic As Dictionary(Of String, Dictionary(Of String, String)))
        Dim t = New Transaction(doc, "保存数据集")
        Try
            t.Start()

            Dim p As Dictionary(Of String, String) = data.GetPropertyDic
            Dim arry = p.Keys.ToArray
            ' First blanks every 布置圈梁<n> whose n is at or past the new rule count; saving 2 rules
            ' over 3 stored ones blanks 布置圈梁2, which GetRule then skips.
            For i As Integer = 0 To p.Count - 1
                Dim s = p.Keys(i)
                If Not s.Contains("布置圈梁") Then
                    Continue For
                End If

                Dim b = s.Replace("布置圈梁", "")
                ' A key whose remainder isn't an integer makes CInt throw, and the whole save is
                ' rolled back.
                Dim oldIndex = CInt(b)

                If oldIndex >= BeamRuleList.Count AndAlso s.Contains("布置圈梁") Then
                    data.SetPropertyValue(s, "")
                End If
            Next

            ' Keys are rewritten from index 0, so list order becomes storage order.
            For i As Integer = 0 To BeamRuleList.Count - 1
                Dim r As BeamQLRuleData = BeamRuleList(i)
                Dim s = "布置圈梁" + i.ToString
                Dim str = CStr(r.WallWidthMin) + "," + CStr(r.WallWidthMax) + "," + r.H.ToString + "," + r.B.ToString + "," + r.DTL.ToString + "," + r.FSIndex.ToString
                data.SetPropertyValue(s, str)
            Next

            ' pdic must hold the 圈梁规则 entry. Without it the lookup throws, and the save is then
            ' rolled back.
            data.SetPropertyValue("圈梁规则", pdic("圈梁规则").First.Value)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCol.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Losing focus commits the edit through ExitComboBox and hides the editor.
    ''' </summary>
    Private Sub ComboBoxCol_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCol.Leave
        If Not m_Cell Is Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If

        ComboBoxCol.Visible = False
        ' Resets the style that ShowComboBox may have set to DropDownList for column 6.
        ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

    ''' <summary>
    ''' Fills ComboBoxCol with the presets for the clicked column and places it over that cell as an
    ''' in-place editor. Column 5 and columns without a Case get an empty list.
    ''' </summary>
    Private Sub ShowComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        ComboBoxCol.Items.Clear()
        Select Case ColumnIndex
            Case 1, 2
                ComboBoxCol.Items.Add("0")
                ComboBoxCol.Items.Add("100")
                ComboBoxCol.Items.Add("120")
                ComboBoxCol.Items.Add("150")
                ComboBoxCol.Items.Add("180")
                ComboBoxCol.Items.Add("200")
                ComboBoxCol.Items.Add("250")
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
            ' Only column 6 is restricted to its two presets; the other columns keep DropDown and
            ' accept typed text.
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
            Case 12
                ComboBoxCol.Items.Add("G 2C14")
                ComboBoxCol.Items.Add("2C14")
            Case 13
                ComboBoxCol.Items.Add("A6@200")
        End Select
        ' The combo box is added to the grid's own controls, so the display rectangle of the cell
        ' serves directly as its position and size.
        RulesGrid.Controls.Add(ComboBoxCol)
        ComboBoxCol.Left = RulesGrid.GetCellDisplayRectangle(ColumnIndex,
            RowIndex, False).Left
        ComboBoxCol.Top = RulesGrid.GetCellDisplayRectangle(ColumnIndex,
            RowIndex, False).Top
        ComboBoxCol.Width = RulesGrid.GetCellDisplayRectangle(ColumnIndex,
            RowIndex, False).Width
        ComboBoxCol.Height = RulesGrid.GetCellDisplayRectangle(ColumnIndex,
            RowIndex, False).Height
        ' Starts from the cell's current value, so pressing Enter without typing writes it back
        ' unchanged.
        ComboBoxCol.Text = CStr(RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value)
        ComboBoxCol.Visible = True
        ComboBoxCol.Focus()
    End Sub

    ''' <summary>
    ''' Validates the editor text for the cell and writes it back, then copies columns 0–4 of that
    ''' row into m_BeamRuleList(RowIndex). A rejected value shows a message and leaves both the cell
    ''' and the list unchanged.
    ''' </summary>
    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        Select Case ColumnIndex
            Case 1, 2, 3, 4
                ' Skips the number checks when a width or height column is set to 同墙宽, or when the
                ' first preset contains 方式.
                If (ComboBoxCol.Items(0).ToString = "同墙宽" AndAlso ComboBoxCol.Text = "同墙宽") OrElse
                ComboBoxCol.Items(0).ToString.Contains("方式") Then
                Else
                    If (ColumnIndex = 3 OrElse ColumnIndex = 4) AndAlso ComboBoxCol.Text = "" Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If

                    ' Beam sizes must be at least 1, while the wall-width columns 1 and 2 may be
                    ' 0.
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

                    ' Rejects fractions: for 120.5, CInt gives 120 and CDbl gives 120.5, so they
                    ' differ.
                    If CInt(ComboBoxCol.Text) <> CDbl(ComboBoxCol.Text) Then
                        MsgBox("格式的输入有误！", , "错误")
                        Exit Sub
                    End If
                End If

                ' Keeps the ranges ordered without overlap: a new minimum must be below this row's
                ' maximum and not below the previous row's maximum. With row 0 at 0–200, row 1's
                ' minimum can't be under 200.
                If ColumnIndex = 1 Then
                    If CDbl(ComboBoxCol.Text) >= CDbl(RulesGrid.Rows(RowIndex).Cells(2).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Exit Sub
                    End If

                    If RulesGrid.Rows.Count > 1 AndAlso Not RowIndex = 0 Then
                        If CDbl(ComboBoxCol.Text) < CDbl(RulesGrid.Rows(RowIndex - 1).Cells(2).Value) Then
                            MsgBox("数据交叉！", , "错误")
                            Exit Sub
                        End If
                    End If
                ElseIf ColumnIndex = 2 Then
                    ' A new maximum must exceed this row's minimum and not pass the next row's
                    ' minimum.
                    If CDbl(ComboBoxCol.Text) <= CDbl(RulesGrid.Rows(RowIndex).Cells(1).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Exit Sub
                    End If

                    If RulesGrid.Rows.Count > 1 AndAlso Not RowIndex = RulesGrid.Rows.Count - 1 Then
                        If CDbl(ComboBoxCol.Text) > CDbl(RulesGrid.Rows(RowIndex + 1).Cells(1).Value) Then
                            MsgBox("数据交叉！", , "错误")
                            Exit Sub
                        End If
                    End If
                End If

                ' Columns 1–4 are stored upper-cased, and the text 同墙宽 comes through unchanged.
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text.ToUpper
            Case Else
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End Select

        ' Only columns 0–4 are copied back into the rule; the grid row index is assumed to match
        ' the list index.
        m_BeamRuleList(RowIndex).bCheck = CBool(RulesGrid.Rows(RowIndex).Cells(0).Value)
        m_BeamRuleList(RowIndex).WallWidthMin = CInt(RulesGrid.Rows(RowIndex).Cells(1).Value)
        m_BeamRuleList(RowIndex).WallWidthMax = CInt(RulesGrid.Rows(RowIndex).Cells(2).Value)

        If CStr(RulesGrid.Rows(RowIndex).Cells(3).Value) = "同墙宽" Then
            m_BeamRuleList(RowIndex).B = -1
        Else
            m_BeamRuleList(RowIndex).B = CInt(RulesGrid.Rows(RowIndex).Cells(3).Value)
        End If

        If CStr(RulesGrid.Rows(RowIndex).Cells(4).Value) = "同墙宽" Then
            m_BeamRuleList(RowIndex).H = -1
        Else
            m_BeamRuleList(RowIndex).H = CInt(RulesGrid.Rows(RowIndex).Cells(4).Value)
        End If
    End Sub

    ''' <summary>
    ''' Each mode radio button swaps in its own preview picture.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Dim backImage As System.Drawing.Bitmap = My.Resources.fashion1
        Dim img As System.Drawing.Image = System.Drawing.Image.FromHbitmap(backImage.GetHbitmap())
        PictureBox1.Image = img
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Dim backImage As System.Drawing.Bitmap = My.Resources.fashion2
        Dim img As System.Drawing.Image = System.Drawing.Image.FromHbitmap(backImage.GetHbitmap())
        PictureBox1.Image = img
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        Dim backImage As System.Drawing.Bitmap = My.Resources.fashion3
        Dim img As System.Drawing.Image = System.Drawing.Image.FromHbitmap(backImage.GetHbitmap())
        PictureBox1.Image = img
    End Sub

    '布置圈梁
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' Placement needs at least one rule row.
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Exit Sub
        End If

        ' Clears any earlier level choice and picking flag before the rules are rebuilt from the
        ' grid.
        m_selectLevels.Clear()
        m_bPickObject = False
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        ' Only the levels the user checks in SelectLevelForm are passed on; Cancel leaves
        ' m_selectLevels empty and nothing is raised.
        m_levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        Dim selectLevelform As New SelectLevelForm
        selectLevelform.Init(m_levels, doc)
        Dim result As DialogResult = selectLevelform.ShowDialog()
        If result = DialogResult.OK Then
            m_selectLevels = selectLevelform.m_CheckLevels
            ' The handler runs later and reads m_BeamRuleList, m_selectLevels and m_bPickObject
            ' from this form.
            m_ExEvent.Raise()
        ElseIf result = DialogResult.Cancel Then
            m_selectLevels.Clear()
        End If
    End Sub

    Private Sub BtnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Switches to picking mode before rebuilding the rules and raising the handler.
        m_bPickObject = True
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Opens the in-place editor for the clicked cell after skipping header clicks and cells that
    ''' the row's column 6 rebar type makes irrelevant.
    ''' </summary>
    Private Sub RulesGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles RulesGrid.CellClick
        If e.RowIndex = -1 Then
            Exit Sub
        End If

        ' Columns 7, 10, 12 and 13 don't apply to 单排配筋 and column 9 doesn't apply to 矩形配筋, so no
        ' editor opens for them. Column 6 must hold a value, or ToString throws.
        If (e.ColumnIndex = 7 OrElse e.ColumnIndex = 10 OrElse e.ColumnIndex = 12 OrElse e.ColumnIndex = 13) AndAlso
            RulesGrid.Rows(e.RowIndex).Cells(6).Value.ToString = "单排配筋" Then
            Exit Sub
        End If

        If e.ColumnIndex = 9 AndAlso RulesGrid.Rows(e.RowIndex).Cells(6).Value.ToString = "矩形配筋" Then
            Exit Sub
        End If

        m_ClickRow = e.RowIndex

        ' The row header (-1), the checkbox column 0 and column 11 are left to the grid's own
        ' editing.
        If Not (e.ColumnIndex = -1 OrElse e.ColumnIndex = 0 OrElse e.ColumnIndex = 11) Then
            m_Cell = RulesGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            Select Case m_BeamRuleList(e.RowIndex).FSIndex
                Case 1
                Case 2
            End Select
            ShowComboBox(e.RowIndex, e.ColumnIndex)
        End If
    End Sub

    '添加
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        ' Appends a rule whose range starts where the last row ends: after a row ending at 200 the
        ' new row is 200–250. The first row gets 0–200.
        Dim wmin As Double = 0
        Dim wmiax As Double = 200

        If Not m_RulesNum = 0 Then
            wmin = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value)
            wmiax = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value) + 50
        End If

        RulesGrid.Rows.Insert(m_RulesNum)
        RulesGrid.Rows(m_RulesNum).Cells(0).Value = True
        RulesGrid.Rows(m_RulesNum).Cells(1).Value = wmin
        RulesGrid.Rows(m_RulesNum).Cells(2).Value = wmiax
        RulesGrid.Rows(m_RulesNum).Cells(3).Value = "同墙宽"
        RulesGrid.Rows(m_RulesNum).Cells(4).Value = "同墙宽"
        ' The mode text is shown in read-only column 5 and is also kept in the new rule's FS.
        RulesGrid.Rows(m_RulesNum).Cells(5).Value = m_fs

        Dim r As BeamQLRuleData = New BeamQLRuleData
        r.bCheck = CBool(RulesGrid.Rows(m_RulesNum).Cells(0).Value)
        r.WallWidthMin = CInt(RulesGrid.Rows(m_RulesNum).Cells(1).Value)
        r.WallWidthMax = CInt(RulesGrid.Rows(m_RulesNum).Cells(2).Value)
        r.B = -1
        r.H = -1
        r.WallHight = 4000
        r.BottomH = -55555
        r.DTL = 200
        r.FS = m_fs

        ' FSIndex follows the mode marker in m_fs; text with none of 方式1–3 leaves the class
        ' default.
        If r.FS.Contains("方式1") Then
            r.FSIndex = 1
        ElseIf r.FS.Contains("方式2") Then
            r.FSIndex = 2
        ElseIf r.FS.Contains("方式3") Then
            r.FSIndex = 3
        End If

        r.BeamFamily = m_familyQL
        m_BeamRuleList.Add(r)
        m_RulesNum += 1
    End Sub

    ''' <summary>
    ''' Rebuilds every rule from the grid and the current mode settings and returns the cleared
    ''' list. Callers pass m_BeamRuleList, so the list cleared here and the one appended to are the
    ''' same.
    ''' </summary>
    Private Function RefreshRules(ByVal rules As List(Of BeamQLRuleData)) As List(Of BeamQLRuleData)
        rules.Clear()
        ' SetFs runs first, so the parsing below uses the current radio button and text box
        ' values.
        SetFs()

        For i As Integer = 0 To RulesGrid.Rows.Count - 1
            Dim r As BeamQLRuleData = New BeamQLRuleData
            r.bCheck = CBool(RulesGrid.Rows(i).Cells(0).Value)
            r.WallWidthMin = CInt(RulesGrid.Rows(i).Cells(1).Value)
            r.WallWidthMax = CInt(RulesGrid.Rows(i).Cells(2).Value)

            If CStr(RulesGrid.Rows(i).Cells(3).Value) = "同墙宽" Then
                r.B = -1
            Else
                r.B = CInt(RulesGrid.Rows(i).Cells(3).Value)
            End If

            If CStr(RulesGrid.Rows(i).Cells(4).Value) = "同墙宽" Then
                r.H = -1
            Else
                r.H = CInt(RulesGrid.Rows(i).Cells(4).Value)
            End If

            ' These defaults stay only when m_fs holds none of the three mode markers.
            r.WallHight = 4000
            r.BottomH = -55555
            r.DTL = 200
            r.FS = m_fs

            If r.FS.Contains("方式1") Then
                r.FSIndex = 1

                ' Mode 1 example: "方式1：墙高超过4m时，墙1.5(m)处布置，挑长200mm" gives WallHight 4000, BottomH
                ' 1500 and DTL 200. Metres are multiplied by 1000.
                Dim str As String = Split(m_fs, "方式1：墙高超过")(1)
                r.WallHight = CInt(CDbl(Split(str, "m时，墙")(0)) * 1000)
                str = Split(str, "m时，墙")(1)

                ' The text 半高 maps to the marker -55555 instead of a height.
                If Split(str, "(m)处布置，挑长")(0) = "半高" Then
                    r.BottomH = -55555
                Else
                    r.BottomH = CInt(CDbl(Split(str, "(m)处布置，挑长")(0)) * 1000)
                End If

                str = Split(str, "(m)处布置，挑长")(1)
                r.DTL = CInt(Split(str, "mm")(0))
            ElseIf r.FS.Contains("方式2") Then
                r.FSIndex = 2
                ' Mode 2 keeps only the threshold: "…墙高超过4m时，洞口顶布置" gives WallHight 4000, with
                ' fixed BottomH -55555 and DTL 200.
                Dim str As String = Split(m_fs, "方式2：墙高超过")(1)

                r.WallHight = CInt(CDbl(Split(str, "m时，洞")(0)) * 1000)
                r.BottomH = -55555
                r.DTL = 200
            ElseIf r.FS.Contains("方式3") Then
                r.FSIndex = 3
                ' Mode 3 example: "方式3：墙顶布置，每隔3m布置，挑长200mm" gives BottomH 3000 and DTL 200.
                Dim str As String = Split(m_fs, "方式3：墙顶布置，每隔")(1)

                r.BottomH = CInt(CDbl(Split(str, "m布置，挑长")(0)) * 1000)
                str = Split(str, "m布置，挑长")(1)
                r.DTL = CInt(Split(str, "mm")(0))
                ' In mode 3 WallHight is set equal to the spacing, 3000 in the example above.
                r.WallHight = r.BottomH
            End If

            r.BeamFamily = m_familyQL
            m_BeamRuleList.Add(r)
        Next

        Return rules
    End Function

    '删除
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        ' Removes the clicked row, or the last row when none is clicked, from both the grid and
        ' m_BeamRuleList so their indexes stay aligned.
        If RulesGrid.Rows.Count = 0 Then
            Exit Sub
        End If

        ' With no row selected, the last row is the one removed.
        If m_ClickRow = -1 Then
            m_ClickRow = RulesGrid.Rows.Count - 1
        End If

        RulesGrid.Rows.RemoveAt(m_ClickRow)
        m_BeamRuleList.RemoveAt(m_ClickRow)
        m_RulesNum -= 1

        ' Clears the selection once it falls past the end, so the next delete takes the last row
        ' again.
        If Not RulesGrid.Rows.Count > m_ClickRow Then
            m_ClickRow = -1
        End If
    End Sub

    ''' <summary>
    ''' Builds m_fs from the checked radio button; the wording must match the separators
    ''' RefreshRules splits on. With no button checked, m_fs keeps its previous text.
    ''' </summary>
    Private Sub SetFs()
        If RadioButton1.Checked Then
            m_fs = "方式1：墙高超过" + TextBox1.Text + "m时，墙" + TextBox2.Text + "(m)处布置，挑长" + TextBox3.Text + "mm"
        ElseIf RadioButton2.Checked Then
            m_fs = "方式2：墙高超过" + TextBox4.Text + "m时，洞口顶布置"
        ElseIf RadioButton3.Checked Then
            m_fs = "方式3：墙顶布置，每隔" + TextBox5.Text + "m布置，挑长" + TextBox6.Text + "mm"
        End If

        ' isccwall is refreshed even when no radio button is checked.
        isccwall = ccbWallH.Checked
    End Sub

    ''' <summary>
    ''' Saves the current rules and the form state into m_data in one transaction, using the same
    ''' key scheme as the Shared SetRule; a failure rolls everything back.
    ''' </summary>
    Public Sub SetRule()
        Dim t = New Transaction(doc, "保存数据集")
        Try
            t.Start()

            Dim p As Dictionary(Of String, String) = m_data.GetPropertyDic
            Dim arry = p.Keys.ToArray

            For i As Integer = 0 To p.Count - 1
                Dim s = p.Keys(i)

                If Not s.Contains("布置圈梁") Then
                    Continue For
                End If

                Dim b = s.Replace("布置圈梁", "")
                Dim oldIndex = CInt(b)

                ' Stale keys are judged against the grid row count rather than the list count.
                If oldIndex >= RulesGrid.Rows.Count Then
                    m_data.SetPropertyValue(s, "")
                End If
            Next

            For i As Integer = 0 To m_BeamRuleList.Count - 1
                Dim r As BeamQLRuleData = m_BeamRuleList.Item(i)
                Dim s = "布置圈梁" + i.ToString
                Dim str = CStr(r.WallWidthMin) + "," + CStr(r.WallWidthMax) + "," + r.H.ToString + "," + r.B.ToString + "," + r.DTL.ToString + "," + r.FSIndex.ToString
                m_data.SetPropertyValue(s, str)
            Next

            ' SetUi runs next and writes strValue to the same key, so what stays stored under 圈梁规则
            ' is the comma list InitUi parses.
            m_data.SetPropertyValue("圈梁规则", m_fs)
            SetUi()
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Form-independent save: blanks rule keys at or past BeamRuleList.Count, writes 布置圈梁0…n-1 as
    ''' min,max,H,B,DTL,FSIndex, then stores fs under 圈梁规则.
    ''' </summary>
    Public Shared Sub SetRule(ByVal doc As Document, ByVal data As RevitLibIxreVik.DataSaveInDataStorage, ByVal fs As String, ByVal BeamRuleList As List(Of BeamQLRuleData))
        Dim t = New Transaction(doc, "保存数据集")
        Try
            t.Start()

            Dim p As Dictionary(Of String, String) = data.GetPropertyDic
            Dim arry = p.Keys.ToArray

            For i As Integer = 0 To p.Count - 1
                Dim s = p.Keys(i)

                If Not s.Contains("布置圈梁") Then
                    Continue For
                End If

                Dim b = s.Replace("布置圈梁", "")
                Dim oldIndex = CInt(b)

                If oldIndex >= BeamRuleList.Count AndAlso s.Contains("布置圈梁") Then
                    data.SetPropertyValue(s, "")
                End If
            Next

            For i As Integer = 0 To BeamRuleList.Count - 1
                Dim r As BeamQLRuleData = BeamRuleList.Item(i)
                Dim s = "布置圈梁" + i.ToString
                Dim str = CStr(r.WallWidthMin) + "," + CStr(r.WallWidthMax) + "," + r.H.ToString + "," + r.B.ToString + "," + r.DTL.ToString + "," + r.FSIndex.ToString
                data.SetPropertyValue(s, str)
            Next

            data.SetPropertyValue("圈梁规则", fs)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' strValue is set only in FormClosing; before that it is the empty string.
    ''' </summary>
    Private Sub SetUi()
        m_data.SetPropertyValue("圈梁规则", strValue)
    End Sub

    ''' <summary>
    ''' Draws a one-pixel light-grey border around the grid.
    ''' </summary>
    Private Sub RulesGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RulesGrid.Paint
        Dim p As Pen = New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(p, New System.Drawing.Rectangle(0, 0, RulesGrid.Width - 1, RulesGrid.Height - 1))
    End Sub

    Private Sub BtnSetrule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
    End Sub

    ''' <summary>
    ''' On close, snapshots the form state into strValue, rebuilds the rules and asks the handler to
    ''' save rather than place.
    ''' </summary>
    Private Sub AutoQLForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim num As Integer
        If RadioButton1.Checked Then
            num = 1
        ElseIf RadioButton2.Checked Then
            num = 2
        ElseIf RadioButton3.Checked Then
            num = 3
        End If

        ' Order must match InitUi: mode number, checkbox, then TextBox1 to TextBox6. With no radio
        ' button checked, the number is 0.
        strValue = CStr(num) + "," + CStr(ccbWallH.Checked) + "," + TextBox1.Text + "," + TextBox2.Text + "," + TextBox3.Text + "," + TextBox4.Text + "," + TextBox5.Text + "," + TextBox6.Text
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        ' The handler reads isSave when it runs after this event is raised.
        m_Handler.isSave = True

        m_ExEvent.Raise()
    End Sub


    ''' <summary>
    ''' Enter commits the edit like Leave does, and Tab commits it then opens the editor on the
    ''' grid's current selected cell, using the same skip rules as CellClick.
    ''' </summary>
    Private Sub ComboBoxCol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxCol.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                If Not m_Cell Is Nothing Then
                    ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                    m_Cell = Nothing
                End If

                ComboBoxCol.Visible = False
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            ' After the commit the editor is hidden, so the selected cell decides where editing
            ' continues.
            Case 9
                If Not m_Cell Is Nothing Then
                    ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                    m_Cell = Nothing
                End If

                ComboBoxCol.Visible = False
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown

                If RulesGrid.SelectedCells.Count = 0 Then
                    Exit Sub
                End If

                Dim cell As DataGridViewCell = RulesGrid.SelectedCells(0)
                If cell.RowIndex = -1 Then
                    Exit Sub
                End If

                If (cell.ColumnIndex = 7 OrElse cell.ColumnIndex = 10 OrElse cell.ColumnIndex = 12 OrElse cell.ColumnIndex = 13) AndAlso
                    RulesGrid.Rows(cell.RowIndex).Cells(6).Value.ToString = "单排配筋" Then
                    Exit Sub
                End If

                If cell.ColumnIndex = 9 AndAlso RulesGrid.Rows(cell.RowIndex).Cells(6).Value.ToString = "矩形配筋" Then
                    Exit Sub
                End If

                m_ClickRow = cell.RowIndex

                If Not (cell.ColumnIndex = -1 OrElse cell.ColumnIndex = 0 OrElse cell.ColumnIndex = 11) Then
                    m_Cell = cell
                    Select Case m_BeamRuleList(cell.RowIndex).FSIndex
                        Case 1
                        Case 2
                    End Select
                    ShowComboBox(cell.RowIndex, cell.ColumnIndex)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Same as BtnOk but picks objects instead of levels, so no level dialog is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Exit Sub
        End If

        m_bPickObject = True
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Allows digits, backspace and '.', so decimals such as 1.5 m can be typed; TextBox5 and
    ''' TextBox6 allow whole numbers only.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not e.KeyChar = Chr(8) AndAlso Not e.KeyChar = "."c Then ' 判断输入的是否为数字和退格
            e.Handled = True                    ' 如果不是则不响应相应事件
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not e.KeyChar = Chr(8) Then ' 判断输入的是否为数字和退格
            e.Handled = True                    ' 如果不是则不响应相应事件
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not e.KeyChar = Chr(8) AndAlso Not e.KeyChar = "."c Then ' 判断输入的是否为数字和退格
            e.Handled = True                    ' 如果不是则不响应相应事件
        End If
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not e.KeyChar = Chr(8) AndAlso Not e.KeyChar = "."c Then ' 判断输入的是否为数字和退格
            e.Handled = True                    ' 如果不是则不响应相应事件
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not e.KeyChar = Chr(8) Then ' 判断输入的是否为数字和退格
            e.Handled = True                    ' 如果不是则不响应相应事件
        End If
    End Sub

    ''' <summary>
    ''' On leaving, anything that isn't a non-zero number is reverted to the text the box held on
    ''' Enter.
    ''' </summary>
    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Leave
        If IsNumeric(TextBox1.Text) AndAlso Not TextBox1.Text = "" AndAlso Not CDbl(TextBox1.Text) = 0 Then
        Else
            MsgBox("格式的输入有误！", , "错误")
            TextBox1.Text = OldValue
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The wall position accepts a positive number or the exact text 半高, which RefreshRules turns
    ''' into -55555.
    ''' </summary>
    Private Sub TextBox2_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.Leave
        Dim b As String = "半高"
        If IsNumeric(TextBox2.Text) AndAlso CDbl(TextBox2.Text) > 0 Then
        Else
            If Not TextBox2.Text = "半高" Then
                MsgBox("请输入半高或者正数！", , "错误")
                TextBox2.Text = OldValue
                Exit Sub
            End If
        End If

    End Sub

    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox3.Leave
        If IsNumeric(TextBox3.Text) AndAlso Not TextBox3.Text = "" AndAlso Not CDbl(TextBox3.Text) = 0 Then
        Else
            MsgBox("格式的输入有误！", , "错误")
            TextBox3.Text = OldValue
            Exit Sub
        End If
    End Sub

    Private Sub TextBox4_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.Leave
        If IsNumeric(TextBox4.Text) AndAlso Not TextBox4.Text = "" AndAlso Not CDbl(TextBox4.Text) = 0 Then
        Else
            MsgBox("格式的输入有误！", , "错误")
            TextBox4.Text = OldValue
            Exit Sub
        End If
    End Sub

    Private Sub TextBox5_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox5.Leave
        If IsNumeric(TextBox5.Text) AndAlso Not TextBox5.Text = "" AndAlso Not CDbl(TextBox5.Text) = 0 Then
        Else
            MsgBox("格式的输入有误！", , "错误")
            TextBox5.Text = OldValue
            Exit Sub
        End If
    End Sub

    Private Sub TextBox6_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.Leave
        If IsNumeric(TextBox6.Text) AndAlso Not TextBox6.Text = "" AndAlso Not CDbl(TextBox6.Text) = 0 Then
        Else
            MsgBox("格式的输入有误！", , "错误")
            TextBox6.Text = OldValue

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' One field serves all six text boxes: each Enter handler captures the box's text and the
    ''' matching Leave handler restores it. This works because only one box has focus at a time.
    ''' </summary>
    Public OldValue As String = ""
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Enter
        OldValue = TextBox1.Text
    End Sub
    Private Sub TextBox2_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.Enter
        OldValue = TextBox2.Text
    End Sub

    Private Sub TextBox3_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox3.Enter
        OldValue = TextBox3.Text
    End Sub

    Private Sub TextBox4_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.Enter
        OldValue = TextBox4.Text
    End Sub

    Private Sub TextBox5_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox5.Enter
        OldValue = TextBox5.Text
    End Sub

    Private Sub TextBox6_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.Enter
        OldValue = TextBox6.Text
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click, Label9.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitProperty)
    End Sub

    Private Sub AutoQLForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub

    ''' <summary>
    ''' Storage for the rule properties, set in Init and used by InitUi, SetRule and SetUi.
    ''' </summary>
    Public m_data As RevitLibIxreVik.DataSaveInDataStorage
    ''' <summary>
    ''' Comma-list snapshot of the form state, built in FormClosing and written by SetUi.
    ''' </summary>
    Private strValue As String = ""
End Class
