' Lets the user edit a table of opening-width ranges, each with an H and a DTL value, and hands
' the work to an `AutoGLEx` handler through a Revit `ExternalEvent`. `Init` must run before the
' form is shown. It links the handler to the form, finds or loads the family named CX过梁, creates
' the `DataSaveInDataStorage` object, and fills `RulesGrid` from stored rules or three defaults.
' Stored rules are comma-joined strings under keys that contain 布置过梁. The buttons and the closing
' handler rebuild the shared `m_BeamRuleList` from the grid, set `m_bPickObject`, `m_selectLevels`
' or `m_Handler.isSave`, and then raise the event. Grid cells are edited through one floating
' combo box: `m_Cell` marks the cell being edited, and `ExitComboBox` checks the text and writes
' it back.
Option Explicit On
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik

Public Class AutoGLForm
    ''' <summary>
    ''' Row counter used as the insert index for the next grid row. `Init`, `BtnAdd_Click`,
    ''' `BtnDelete_Click` and `Button3_Click` each move it with the rows they add or remove, so it
    ''' tracks `RulesGrid.Rows.Count`.
    ''' </summary>
    Private m_RulesNum As Integer = 0
    ''' <summary>
    ''' Receives every `Family` element in the document from `GetGlFamily`; here it is only passed
    ''' to that lookup.
    ''' </summary>
    Private m_beamTList As IList(Of Element) = Nothing
    ''' <summary>
    ''' Family found or loaded by `GetGlFamily`; it is assigned to `BeamFamily` on every rule this
    ''' form builds.
    ''' </summary>
    Private m_familyGL As Family = Nothing

    ''' <summary>
    ''' Shared fields keep their values across instances of the form in the same session. `Init`
    ''' copies `m_bDownFloor` into `CheckBox1`, and `Button1_Click` overwrites the rest from
    ''' `DownFloorSetForm`.
    ''' </summary>
    Public Shared m_bDownFloor As Boolean = False
    Public Shared m_BLorJL As String = "JL"
    Public Shared m_JL As Double = 150
    Public Shared m_BL As Double = 1.5
    Public Shared m_XY1 As String = "<"
    Public Shared m_XY As String = "<"
    Public Shared m_BeamLocation1 As String = "过梁顶"
    Public Shared m_BeamLocation As String = "过梁顶"

    ''' <summary>
    ''' Shared rule list. `RefreshRules` clears and refills the same instance in place, while
    ''' `GetRule` and `Button3_Click` replace it with a new list.
    ''' </summary>
    Public Shared m_BeamRuleList As List(Of BeamGLRuleData)
    ''' <summary>
    ''' True when the event is raised from `Button2_Click_1`; false when it is raised from
    ''' `BtnOk_Click` after levels were chosen.
    ''' </summary>
    Public m_bPickObject As Boolean = False
    Public m_levels As List(Of Level) = New List(Of Level)
    Public m_selectLevels As List(Of Level) = New List(Of Level)
    ''' <summary>
    ''' Row last touched in the grid, or -1 when none is remembered; `BtnDelete_Click` removes this
    ''' row.
    ''' </summary>
    Private m_ClickRow As Integer = -1
    ''' <summary>
    ''' Cell currently covered by the combo box. Nothing means no edit is pending, so `Leave` and
    ''' `KeyPress` skip the write-back.
    ''' </summary>
    Private m_Cell As DataGridViewCell = Nothing
    Private doc As Document
    Public m_Handler As AutoGLEx
    Public m_ExEvent As ExternalEvent
    Public m_data As DataSaveInDataStorage
    ''' <summary>
    ''' The handler and event are created and linked first. If the family cannot be found or loaded,
    ''' `Init` returns False before the storage is created or the grid is filled.
    ''' </summary>
    Public Function Init(doc As Document) As Boolean
        Me.m_Handler = New AutoGLEx()

        Me.m_ExEvent = ExternalEvent.Create(Me.m_Handler)

        Me.m_Handler.BeamForm = Me
        Me.doc = doc
        Me.CheckBox1.Checked = m_bDownFloor
        If Not GetGlFamily(doc, m_familyGL, Me.m_beamTList) Then
            MsgBox("缺少 CX过梁.rfa 文件", , "提示")
            Return False
        End If
        ' The storage object is built inside its own transaction, which is committed before
        ' `GetRule` reads from it.
        Dim t As Transaction = New Transaction(doc, "生成数据集")
        Try
            t.Start()
            Me.m_data = New DataSaveInDataStorage(doc)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

        ' With nothing stored, three defaults are used: 0–1200 with H 120, 1200–2100 with H 150,
        ' and 2100–5000 with H 180, all with DTL 250. Each minimum equals the previous maximum,
        ' which `ExitComboBox` accepts.
        GetRule()
        If m_BeamRuleList Is Nothing OrElse m_BeamRuleList.Count = 0 Then
            m_BeamRuleList = New List(Of BeamGLRuleData)()
            Dim c1 As New BeamGLRuleData()
            Dim c2 As New BeamGLRuleData()
            Dim c3 As New BeamGLRuleData()
            c1.bCheck = True
            c1.OpeningMin = 0
            c1.OpeningMax = 1200
            c1.H = 120
            c1.DTL = 250
            c1.BeamFamily = Me.m_familyGL

            c2.bCheck = True
            c2.OpeningMin = 1200
            c2.OpeningMax = 2100
            c2.H = 150
            c2.DTL = 250
            c2.BeamFamily = Me.m_familyGL

            c3.bCheck = True
            c3.OpeningMin = 2100
            c3.OpeningMax = 5000
            c3.H = 180
            c3.DTL = 250
            c3.BeamFamily = Me.m_familyGL
            m_BeamRuleList.Add(c1)
            m_BeamRuleList.Add(c2)
            m_BeamRuleList.Add(c3)
        End If

        ' Grid columns map in order to `bCheck`, `OpeningMin`, `OpeningMax`, `H`, `DTL`, `pjType`,
        ' `gjUp`, `gjDown`, `fbGj`, `guJ` and `gjType`. Stored rules only set the first five
        ' fields, so columns 5–10 show whatever `BeamGLRuleData` holds by default.
        For Each r In m_BeamRuleList
            Me.RulesGrid.Rows.Insert(Me.m_RulesNum)
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(0).Value = r.bCheck
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(1).Value = r.OpeningMin
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(2).Value = r.OpeningMax
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(3).Value = r.H
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(4).Value = r.DTL
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(5).Value = r.pjType
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(6).Value = r.gjUp
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(7).Value = r.gjDown
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(8).Value = r.fbGj
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(9).Value = r.guJ
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(10).Value = r.gjType
            r.BeamFamily = Me.m_familyGL
            Me.m_RulesNum += 1
        Next

        Return True
    End Function

    ''' <summary>
    ''' Takes the first `Family` named CX过梁 in the document. If there is none, it loads
    ''' `&lt;assembly folder&gt;\RFA\&lt;VersionNumber&gt;\CX過梁.rfa`. It returns False only when
    ''' that file is absent.
    ''' </summary>
    Public Shared Function GetGlFamily(doc As Document, ByRef familyGL As Family, ByRef beamTList As IList(Of Element)) As Boolean

        Dim col As New FilteredElementCollector(doc)
        col.OfClass(GetType(Family))

        beamTList = col.ToElements()

        If Not beamTList Is Nothing AndAlso beamTList.Count <> 0 Then
            For Each f As Family In beamTList
                If f.Name = "CX过梁" Then
                    familyGL = f
                    Exit For
                End If
            Next
        End If

        If familyGL Is Nothing Then
            Dim filePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\RFA\" + doc.Application.VersionNumber + "\CX过梁.rfa"
            ' `Dir` returns an empty string when no file matches the path, which is the only
            ' failing case here.
            Dim filePath2 As String = Dir(filePath)
            If filePath2 = "" Then
                Return False
            End If
            ' `LoadFamily` needs an open transaction, and it sets `familyGL` through its out
            ' parameter. Because this opens its own transaction, no other transaction may be open
            ' on `doc` when it runs.
            Dim t As New Transaction(doc, "LoadFamily")

            t.Start()

            doc.LoadFamily(filePath, familyGL)

            t.Commit()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Replaces `m_BeamRuleList` with a fresh list read from `m_data`, so `Init` must set `m_data`
    ''' first.
    ''' </summary>
    Private Sub GetRule()
        m_BeamRuleList = New List(Of BeamGLRuleData)
        GetGlRule(Me.m_data, Me.m_familyGL, m_BeamRuleList)
    End Sub
    ''' <summary>
    ''' Each non-empty value under a 布置过梁 key reads as "min,max,H,DTL". For example,
    ''' "1200,2100,150,250" gives `OpeningMin` 1200, `OpeningMax` 2100, `H` 150 and `DTL` 250. Rules
    ''' follow the dictionary's enumeration order, not the number in the key. A value with fewer
    ''' than four parts, or a part `CInt` cannot convert, throws, and nothing here catches it.
    ''' </summary>
    Public Shared Sub GetGlRule(data As DataSaveInDataStorage, familyGL As Family, ByRef BeamRuleList As List(Of BeamGLRuleData))
        Dim list = data.GetPropertyDic()
        For Each l In list
            If Not l.Key.Contains("布置过梁") Then
                Continue For
            End If
            Dim key As String = l.Key
            Dim vstr As String = data.GetProperValue(key)
            If vstr = "" Then
                Continue For
            End If
            Dim vv() As String = vstr.Split(",")
            Dim r1 As New BeamGLRuleData()
            r1.bCheck = True
            r1.OpeningMin = CInt(vv(0).Trim())
            r1.OpeningMax = CInt(vv(1).Trim())
            r1.H = CInt(vv(2).Trim())
            r1.DTL = CInt(vv(3).Trim())
            r1.BeamFamily = familyGL
            BeamRuleList.Add(r1)
        Next
    End Sub
    ''' <summary>
    ''' Copies raw strings instead of parsing them. Each key maps to a one-entry dictionary holding
    ''' that same key and its value. `Dictionary.Add` throws if `pdic` already holds the key.
    ''' </summary>
    Public Shared Sub GetGlRule(data As DataSaveInDataStorage, ByRef pdic As Dictionary(Of String, Dictionary(Of String, String)))
        Dim list = data.GetPropertyDic()
        For Each l In list
            If Not l.Key.Contains("布置过梁") Then
                Continue For
            End If
            Dim key As String = l.Key
            Dim vstr As String = data.GetProperValue(key)
            If vstr = "" Then
                Continue For
            End If
            Dim pdic1 As New Dictionary(Of String, String)
            pdic1.Add(key, vstr)
            pdic.Add(key, pdic1)
        Next
    End Sub

    ''' <summary>
    ''' Level mode. The grid is copied into the rule list, then `SelectLevelForm` picks levels. Only
    ''' OK stores the checked levels and raises the event. Cancel leaves the selection empty and
    ''' raises nothing.
    ''' </summary>
    Private Sub BtnOk_Click(sender As System.Object, e As System.EventArgs) Handles BtnOk.Click
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Return
        End If
        m_selectLevels.Clear()
        m_bPickObject = False
        m_BeamRuleList = RefreshRules(m_BeamRuleList)

        m_levels = RevitFloorClass.GetFloorLevels(doc)

        Dim dlg As SelectLevelForm = New SelectLevelForm
        dlg.Init(m_levels, Me.doc)
        Dim dResult As DialogResult = dlg.ShowDialog()
        If dResult = DialogResult.OK Then
            m_selectLevels = dlg.m_CheckLevels
            m_ExEvent.Raise()
        ElseIf dResult = DialogResult.Cancel Then
            m_selectLevels.Clear()
        End If
    End Sub

    Private Sub BtnPick_Click(sender As System.Object, e As System.EventArgs)

        m_bPickObject = True
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        m_bDownFloor = Me.CheckBox1.Checked
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Header clicks are ignored. Columns 6 and 9 are locked when column 5 reads 单排配筋, and column 8
    ''' is locked when it reads 矩形配筋. `m_ClickRow` is set before the column 0 and column 10 exits,
    ''' so clicking the checkbox still marks the row for `BtnDelete_Click`.
    ''' </summary>
    Private Sub RulesGrid_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles RulesGrid.CellClick
        If e.RowIndex = -1 Then
            Return
        End If
        If (e.ColumnIndex = 6 OrElse e.ColumnIndex = 9) AndAlso Convert.ToString(RulesGrid.Rows(e.RowIndex).Cells(5).Value) = "单排配筋" Then
            Return
        End If
        If e.ColumnIndex = 8 AndAlso Convert.ToString(RulesGrid.Rows(e.RowIndex).Cells(5).Value) = "矩形配筋" Then
            Return
        End If
        m_ClickRow = e.RowIndex
        If e.ColumnIndex = -1 OrElse e.ColumnIndex = 0 Then
            Return
        End If
        If e.ColumnIndex = 10 Then
            Return
        End If
        m_Cell = RulesGrid.Rows(e.RowIndex).Cells(e.ColumnIndex)
        ShowComboBox(e.RowIndex, e.ColumnIndex)

    End Sub

    ''' <summary>
    ''' Choosing an item only hides the box. The value reaches the cell through `ExitComboBox`,
    ''' which is called from `Leave` or from Enter/Tab in `KeyPress`.
    ''' </summary>
    Private Sub ComboBoxCol_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        If m_Cell IsNot Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As System.Object, e As System.EventArgs) Handles ComboBoxCol.Leave
        If m_Cell IsNot Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False
    End Sub

    ''' <summary>
    ''' Columns 1–4 and 6–9 use an editable drop-down, so free text is allowed and checked later.
    ''' Column 5 switches to `DropDownList`, limiting it to its two entries. The box is added to the
    ''' grid's controls, so the cell's display rectangle gives its position directly. It starts with
    ''' the cell's current text.
    ''' </summary>
    Private Sub ShowComboBox(RowIndex As Integer, ColumnIndex As Integer)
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
            Case 3
                ComboBoxCol.Items.Add("90")
                ComboBoxCol.Items.Add("190")
                ComboBoxCol.Items.Add("290")
            Case 4
                ComboBoxCol.Items.Add("240")
                ComboBoxCol.Items.Add("250")
                ComboBoxCol.Items.Add("280")
                ComboBoxCol.Items.Add("300")
            Case 5
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDownList
                ComboBoxCol.Items.Add("矩形配筋")
                ComboBoxCol.Items.Add("单排配筋")
            Case 6, 7
                ComboBoxCol.Items.Add("2C22")
                ComboBoxCol.Items.Add("2C22+2C20")
                ComboBoxCol.Items.Add("4C20 2/2")
                ComboBoxCol.Items.Add("2C22/2C20")
                ComboBoxCol.Items.Add("2C22+2C20/2C22+2C20")
            Case 8
                ComboBoxCol.Items.Add("A10@100")
            Case 9
                ComboBoxCol.Items.Add("A8@100")
                ComboBoxCol.Items.Add("A8@100/200")
        End Select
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
    ''' Columns 1–4 must hold whole, non-negative numbers, and column 3 must be at least 1. A row's
    ''' minimum must be below its own maximum and not below the previous row's maximum. A row's
    ''' maximum must be above its own minimum and not above the next row's minimum. On any failure a
    ''' message is shown and the cell keeps its old value.
    ''' </summary>
    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        Select Case ColumnIndex
            Case 1 To 4
                If Not (IsNumeric(ComboBoxCol.Text)) Then
                    MsgBox("格式的输入有误！", , "错误")
                    Return
                End If
                If CInt(ComboBoxCol.Text) < 0 Then
                    MsgBox("格式的输入有误！", , "错误")
                    Return
                End If
                ' Rejects fractions: for "12.5", `CInt` gives 12 while `CDbl` gives 12.5, so the
                ' comparison fails. "12.0" passes.
                If CInt(ComboBoxCol.Text) <> CDbl(ComboBoxCol.Text) Then
                    MsgBox("格式的输入有误！", , "错误")
                    Return
                End If
                If ColumnIndex = 3 AndAlso CInt(ComboBoxCol.Text) < 1 Then
                    MsgBox("格式的输入有误！", , "错误")
                    Return
                End If
                If ColumnIndex = 1 Then
                    ' For example, with rows [0,1200] and [1200,2100], setting the second row's
                    ' minimum to 1100 fails here or in the next check because 1100 < 1200, while
                    ' 1200 is accepted.
                    If CDbl(ComboBoxCol.Text) >= CDbl(RulesGrid.Rows(RowIndex).Cells(2).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Return
                    End If

                    If RulesGrid.Rows.Count > 1 Then
                        If RowIndex <> 0 Then
                            If CDbl(ComboBoxCol.Text) < CDbl(RulesGrid.Rows(RowIndex - 1).Cells(2).Value) Then
                                MsgBox("数据交叉！", , "错误")
                                Return
                            End If
                        End If

                    End If

                ElseIf ColumnIndex = 2 Then
                    If CDbl(ComboBoxCol.Text) <= CDbl(RulesGrid.Rows(RowIndex).Cells(1).Value) Then
                        MsgBox("数据交叉！", , "错误")
                        Return
                    End If
                    If RulesGrid.Rows.Count > 1 Then
                        If RowIndex <> RulesGrid.Rows.Count - 1 Then
                            If CDbl(ComboBoxCol.Text) > CDbl(RulesGrid.Rows(RowIndex + 1).Cells(1).Value) Then
                                MsgBox("数据交叉！", , "错误")
                                Return
                            End If
                        End If
                    End If
                End If
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text.ToUpper
            ' Columns 5–10 are written as typed, with no checks.
            Case Else
                RulesGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End Select

    End Sub

    ''' <summary>
    ''' A new row starts where the last row ends and spans 500. For example, after a last maximum of
    ''' 5000 it covers 5000–5500; in an empty grid it covers 0–1200.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As System.Object, e As System.EventArgs) Handles BtnAdd.Click
        Dim min As Double = 0
        Dim max As Double = 1200

        ' The last row is read through `m_RulesNum`, so that counter must match the grid's row
        ' count.
        If m_RulesNum <> 0 Then
            min = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value)
            max = CInt(RulesGrid.Rows(m_RulesNum - 1).Cells(2).Value) + 500
        End If

        Me.RulesGrid.Rows.Insert(Me.m_RulesNum)
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(0).Value = True
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(1).Value = min
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(2).Value = max
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(3).Value = "120"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(4).Value = "250"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(5).Value = "矩形配筋"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(6).Value = "2C20"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(7).Value = "2C22"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(8).Value = "A10@100"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(9).Value = "A8@100"
        Me.RulesGrid.Rows(Me.m_RulesNum).Cells(10).Value = "2"

        Dim c As New BeamGLRuleData()
        c.bCheck = CBool(Me.RulesGrid.Rows(Me.m_RulesNum).Cells(0).Value)
        c.OpeningMin = CInt(Me.RulesGrid.Rows(Me.m_RulesNum).Cells(1).Value)
        c.OpeningMax = CInt(Me.RulesGrid.Rows(Me.m_RulesNum).Cells(2).Value)
        c.H = CInt(Me.RulesGrid.Rows(m_RulesNum).Cells(3).Value)
        c.DTL = CInt(Me.RulesGrid.Rows(m_RulesNum).Cells(4).Value)
        c.BeamFamily = Me.m_familyGL
        c.pjType = Me.RulesGrid.Rows(m_RulesNum).Cells(5).Value.ToString()
        c.gjUp = Me.RulesGrid.Rows(m_RulesNum).Cells(6).Value.ToString()
        c.gjDown = Me.RulesGrid.Rows(m_RulesNum).Cells(7).Value.ToString()
        c.fbGj = Me.RulesGrid.Rows(m_RulesNum).Cells(8).Value.ToString()
        c.guJ = Me.RulesGrid.Rows(m_RulesNum).Cells(9).Value.ToString()
        c.gjType = Me.RulesGrid.Rows(m_RulesNum).Cells(10).Value.ToString()
        Me.m_RulesNum += 1
    End Sub

    ''' <summary>
    ''' Removes the remembered row, or the last row when none is remembered or the index is past the
    ''' end. The index is reset to -1 when it no longer exists, so the next delete takes the last
    ''' row.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As System.Object, e As System.EventArgs) Handles BtnDelete.Click
        If RulesGrid.Rows.Count = 0 Then
            Return
        End If
        If m_ClickRow = -1 OrElse m_ClickRow >= RulesGrid.Rows.Count Then
            m_ClickRow = RulesGrid.Rows.Count - 1
        End If
        RulesGrid.Rows.RemoveAt(m_ClickRow)
        Me.m_RulesNum -= 1
        If Not RulesGrid.Rows.Count > m_ClickRow Then
            m_ClickRow = -1
        End If

    End Sub

    ''' <summary>
    ''' Clears the list passed in and refills it from the grid in row order, returning the same
    ''' instance. Unchecked rows are kept with `bCheck` False. Only columns 0–4 are copied, so the
    ''' reinforcement columns do not reach the rules.
    ''' </summary>
    Private Function RefreshRules(rules As List(Of BeamGLRuleData)) As List(Of BeamGLRuleData)
        rules.Clear()
        For i As Integer = 0 To Me.RulesGrid.Rows.Count - 1
            Dim c As New BeamGLRuleData()
            c.bCheck = CBool(Me.RulesGrid.Rows(i).Cells(0).Value)
            c.OpeningMin = CInt(Me.RulesGrid.Rows(i).Cells(1).Value)
            c.OpeningMax = CInt(Me.RulesGrid.Rows(i).Cells(2).Value)
            c.H = CInt(Me.RulesGrid.Rows(i).Cells(3).Value)
            c.DTL = CInt(Me.RulesGrid.Rows(i).Cells(4).Value)
            c.BeamFamily = Me.m_familyGL
            rules.Add(c)
        Next
        Return rules
    End Function
    ''' <summary>
    ''' Writes each rule as key 布置过梁 plus its index, with value "min,max,H,DTL". For example, the
    ''' first default rule becomes key 布置过梁0 with value "0,1200,120,250". All writes share one
    ''' transaction, and any exception rolls them all back.
    ''' </summary>
    Public Sub SetRule()
        Dim t As New Transaction(doc, "保存数据集")
        Try
            t.Start()
            Dim listWindiwtRule = Me.m_data.GetPropertyDic()
            Dim ary() = listWindiwtRule.Keys.ToArray()
            For i As Integer = 0 To listWindiwtRule.Count - 1
                Dim key As String = listWindiwtRule.Keys(i)
                If i >= Me.RulesGrid.Rows.Count AndAlso key.Contains("布置过梁") Then
                    Me.m_data.SetPropertyValue(key, "")
                End If
            Next
            For i As Integer = 0 To Me.m_BeamRuleList.Count - 1
                Dim br As BeamGLRuleData = Me.m_BeamRuleList(i)
                Dim key As String = "布置过梁" & i.ToString()

                Dim val As String = br.OpeningMin & "," & br.OpeningMax & "," & br.H & "," & br.DTL
                Me.m_data.SetPropertyValue(key, val)
            Next
            t.Commit()

        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same key and value format as SetRule. Every stored 布置过梁 key is blanked first,
    ''' so only the new list is read back.
    ''' </summary>
    Public Shared Sub SetGLRule(doc As Document, data As DataSaveInDataStorage, BeamRuleList As List(Of BeamGLRuleData))
        ' Opens its own transaction, so no other transaction may be open on `doc`. An exception
        ' undoes both the blanking and the new writes.
        Dim t As New Transaction(doc, "保存数据集")
        Try
            t.Start()
            ' Every stored rule is blanked first, so keys past the new count do not come back;
            ' the readers skip empty values.
            For Each key In data.GetPropertyDic().Keys.ToList
                If key.Contains("布置过梁") Then data.SetPropertyValue(key, "")
            Next
            ' Keys are numbered from 0 in list order. On reading, `GetGlRule` follows dictionary
            ' order instead.
            For i As Integer = 0 To BeamRuleList.Count - 1
                Dim br As BeamGLRuleData = BeamRuleList(i)
                Dim key As String = "布置过梁" & i.ToString()

                Dim val As String = br.OpeningMin & "," & br.OpeningMax & "," & br.H & "," & br.DTL
                data.SetPropertyValue(key, val)
            Next
            t.Commit()

        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a one-pixel grey border around the grid. Width - 1 and Height - 1 keep the right and
    ''' bottom edges inside the drawable area. `Using` disposes the pen.
    ''' </summary>
    Private Sub RulesGrid_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles RulesGrid.Paint
        Using backPen As New Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            e.Graphics.DrawRectangle(backPen, New System.Drawing.Rectangle(0, 0, RulesGrid.Width - 1, RulesGrid.Height - 1))
        End Using

    End Sub

    ''' <summary>
    ''' On OK, `RadioButton1` selects "JL" and anything else selects "BL". `ComboBox1` goes to
    ''' `m_BeamLocation`, `ComboBox2` to `m_BeamLocation1`, `ComboBox3` to `m_XY` and `ComboBox4` to
    ''' `m_XY1`. `CDbl` throws if either text box does not hold a number.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim dlg As DownFloorSetForm = New DownFloorSetForm

        Dim dlgR As DialogResult = dlg.ShowDialog()

        If dlgR = Windows.Forms.DialogResult.OK Then
            If dlg.RadioButton1.Checked Then
                m_BLorJL = "JL"
            Else
                m_BLorJL = "BL"
            End If
            m_JL = CDbl(dlg.TextBox1.Text)
            m_BL = CDbl(dlg.TextBox2.Text)
            m_BeamLocation = dlg.ComboBox1.Text
            m_BeamLocation1 = dlg.ComboBox2.Text
            m_XY = dlg.ComboBox3.Text
            m_XY1 = dlg.ComboBox4.Text
        End If
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub BtnSetrule_Click(sender As System.Object, e As System.EventArgs)
        m_BeamRuleList = RefreshRules(m_BeamRuleList)
    End Sub

    ''' <summary>
    ''' Copies the grid into the rule list and flags the handler to save. `Raise` only queues the
    ''' handler, so the save runs later in Revit's API context, after this method returns.
    ''' </summary>
    Private Sub AutoGLForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        m_BeamRuleList = RefreshRules(m_BeamRuleList)
        Me.m_Handler.isSave = True
        Me.m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Enter (13) commits the edit and hides the box. Tab (9) commits the edit, then reopens the
    ''' box on the grid's first selected cell, using the same locks and column exits as
    ''' `RulesGrid_CellClick`. The style is reset to `DropDown` here, and `ShowComboBox` sets it
    ''' again on the next open.
    ''' </summary>
    Private Sub ComboBoxCol_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBoxCol.KeyPress
        If Asc(e.KeyChar) = 13 Then '回车
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ElseIf Asc(e.KeyChar) = 9 Then 'TAB
            If m_Cell IsNot Nothing Then
                ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex)
                m_Cell = Nothing
            End If
            ComboBoxCol.Visible = False
            ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
            If RulesGrid.SelectedCells.Count = 0 Then
                Return
            End If
            Dim c As DataGridViewCell = RulesGrid.SelectedCells(0)
            If c.RowIndex = -1 Then
                Return
            End If
            If (c.ColumnIndex = 6 OrElse c.ColumnIndex = 9) AndAlso RulesGrid.Rows(c.RowIndex).Cells(5).Value.ToString() = "单排配筋" Then
                Return
            End If
            If c.ColumnIndex = 8 AndAlso RulesGrid.Rows(c.RowIndex).Cells(5).Value.ToString() = "矩形配筋" Then
                Return
            End If
            m_ClickRow = c.RowIndex
            If c.ColumnIndex = -1 OrElse c.ColumnIndex = 0 Then
                Return
            End If
            If c.ColumnIndex = 10 Then
                Return
            End If
            m_Cell = c
            ShowComboBox(c.RowIndex, c.ColumnIndex)

        End If
    End Sub

    ''' <summary>
    ''' Pick mode. It has the same empty-grid check as `BtnOk_Click` but shows no level dialog, so
    ''' `m_selectLevels` keeps whatever the last `BtnOk_Click` left in it.
    ''' </summary>
    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If RulesGrid.Rows.Count = 0 Then
            MsgBox("请先选择类型再布置！", , "提示")
            Return
        End If

        m_bPickObject = True
        m_BeamRuleList = RefreshRules(m_BeamRuleList)


        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Loads rules stored under 布置窗台 keys into the grid. Only indices below the total number of
    ''' stored properties are probed. If none of them holds a value, a message is shown and the grid
    ''' is left unchanged.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim listWindiwtRule = Me.m_data.GetPropertyDic()
        Dim bIsExist As Boolean = False
        For i As Integer = 0 To listWindiwtRule.Count - 1
            Dim key As String = "布置窗台" & i.ToString()
            Dim vstr As String = Me.m_data.GetProperValue(key)
            If Not vstr = "" Then
                bIsExist = True
                Exit For
            End If
        Next
        If Not bIsExist Then
            MsgBox("窗台无任何已保存规则！", , "提示")

            Return
        End If

        m_BeamRuleList = New List(Of BeamGLRuleData)()

        ' Blank keys are skipped, so gaps in the numbering are allowed.
        For i As Integer = 0 To listWindiwtRule.Count - 1
            Dim key As String = "布置窗台" & i.ToString()
            Dim vstr As String = Me.m_data.GetProperValue(key)
            If vstr = "" Then
                Continue For
            End If
            Dim vv() As String = vstr.Split(",")
            Dim r1 As New BeamGLRuleData()
            r1.bCheck = True
            r1.OpeningMin = CInt(vv(0).Trim())
            r1.OpeningMax = CInt(vv(1).Trim())
            ' A stored H of -1 becomes 120. For example, "900,1800,-1,250" gives a rule from 900
            ' to 1800 with H 120 and DTL 250.
            If CInt(vv(2).Trim()) = -1 Then
                r1.H = 120
            Else
                r1.H = CInt(vv(2).Trim())
            End If
            r1.DTL = CInt(vv(3).Trim())
            m_BeamRuleList.Add(r1)
        Next
        ' The grid is cleared and the counter reset, so rows are inserted again from index 0. Only
        ' columns 0–4 are filled.
        RulesGrid.Rows.Clear()
        m_RulesNum = 0
        For Each r In m_BeamRuleList
            Me.RulesGrid.Rows.Insert(Me.m_RulesNum)
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(0).Value = r.bCheck
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(1).Value = r.OpeningMin
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(2).Value = r.OpeningMax
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(3).Value = r.H
            Me.RulesGrid.Rows(Me.m_RulesNum).Cells(4).Value = r.DTL
            r.BeamFamily = Me.m_familyGL

            Me.m_RulesNum += 1
        Next

    End Sub

    ''' <summary>
    ''' Calls `RestoreData` on the handler held in `FuncIxreVik.PubModule`, not on this form's
    ''' `m_Handler`.
    ''' </summary>
    Private Sub AutoGLForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub
End Class
