' Backs an inspection grid that lists recognised model items with their issues, and lets the user
' filter, edit and batch-edit the rows. Edits are handed on to a Revit-side handler.
' InspectRowClass is the grid row type, and its Size and Ply setters validate by Kind, so grid
' edits and batch edits pass the same checks. Every handler action sets m_RevitHandler.mIObj to
' this form before calling EventRaise, so the handler works on this instance. InspectClass records
' which CAD or Revit object was found and which IssueEnum values apply to it, and is built through
' its shared factory methods.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADGJ = CADIntoLibIxreVik

Imports FuncIxreVik.PubModule

Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views


Imports RevitLibIxreVik
Imports FuncIxreVik
Imports RebarChange.InputTextDecideClass


Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata

    ''' <summary>
    ''' Row object bound to the inspection grid. It sorts by Issue through IComparable, which is
    ''' what List.Sort uses in the filter handler.
    ''' </summary>
    Public Class InspectRowClass
        Implements IComparable
        Private _id As Integer
        ''' <summary>
        ''' Its text is tested for "id" throughout the form, and only rows that pass can be edited
        ''' or batch-modified.
        ''' </summary>
        Private _elem As Object
        Private _kind As String
        Private _name As String = ""
        Private _size As String = ""
        Private _Ply As String = ""
        Private _Type As String = ""
        Private _Other As String = ""
        ''' <summary>
        ''' Unlike the other text fields, this starts as Nothing rather than "", so readers guard it
        ''' with String.IsNullOrEmpty.
        ''' </summary>
        Private _Issue As String
        Public Property ID() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property
        Public Property Elem() As Object
            Get
                Return _elem
            End Get
            Set(ByVal value As Object)
                _elem = value
            End Set
        End Property

        Public Property Kind() As String
            Get
                Return _kind

            End Get
            Set(ByVal value As String)
                _kind = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _name

            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property
        Public Property Size() As String
            Get
                Return _size
            End Get
            Set(ByVal value As String)
                ' Validation applies only to the listed kinds and to values other than "无" and
                ' "异形", so Kind must be assigned before Size. Any other kind stores the value
                ' unchecked.
                If (Kind = "门窗" OrElse Kind.Contains("梁") OrElse Kind = "独立基础" OrElse Kind = "桩基" OrElse Kind = "柱") AndAlso value <> "无" AndAlso value <> "异形" Then
                    ' An empty value is rejected with a message and the previous size is kept.
                    If String.IsNullOrEmpty(value) Then
                        MsgBox("输入的数据不是数字，设置为默认值", vbInformation, "错误信息")
                        _size = _size
                        Return
                    End If
                    ' All multiplication spellings are normalised to a lowercase x. For example,
                    ' "600*400" and "600X400" both become "600x400", the form Width and Height
                    ' split on.
                    value = value.Replace("*", "x").Replace("X", "x").Replace("×", "x")
                    ' Accepts either a single whole number or x-separated parts. A minus sign or
                    ' decimal point anywhere rejects the whole value, so "600.5" and "-600" are
                    ' refused.
                    If (value.Contains("x") OrElse IsNumeric(value)) AndAlso Not value.Contains("-") AndAlso Not value.Contains(".") Then
                        If value.Contains("x") Then
                            ' Each part must be numeric. For "600x400" both parts pass, but
                            ' "600xab" fails on "ab" and keeps the old size.
                            Dim x = value.Split("x")
                            For Each itm In x
                                If Not (IsNumeric(itm) AndAlso Not itm.ToString().Contains("-")) Then
                                    MsgBox("输入的数据不是数字，设置为默认值", vbInformation, "错误信息")
                                    _size = _size
                                    Return
                                End If
                            Next
                        End If
                    Else
                        MsgBox("输入的数据不是数字，设置为默认值", vbInformation, "错误信息")
                        _size = _size
                        Return
                    End If
                End If
                _size = value
            End Set
        End Property
        Public Property Ply() As String
            Get
                Return _Ply
            End Get
            Set(ByVal value As String)
                Dim isNum As Boolean = True
                ' Thickness or length is checked only for these kinds, and "无" and the
                ' table-generated marker text are accepted as is.
                If (Kind = "独立基础" OrElse Kind = "桩基" OrElse Kind = "道面" OrElse Kind.Contains("墙")) AndAlso value <> "无" AndAlso value <> "表转化生成，不支持修改" Then
                    ' Rejects non-numeric text and anything containing a minus sign. A decimal
                    ' such as "2.5" still passes here, unlike in Size.
                    If Not IsNumeric(value) OrElse value.Contains("-") Then
                        MsgBox("输入的数据不是数字，设置为默认值", vbInformation, "错误信息")
                        _Ply = _Ply
                        Return
                    End If
                End If
                _Ply = value
            End Set
        End Property
        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property
        Public Property Other() As String
            Get
                Return _Other
            End Get
            Set(ByVal value As String)
                _Other = value
            End Set
        End Property
        Public Property Issue() As String
            Get
                Return _Issue
            End Get
            Set(ByVal value As String)
                _Issue = value
            End Set
        End Property

        Friend Function Width() As Double
            ' Takes the first x-separated part and divides by 304.8, converting millimetres to
            ' Revit's internal feet. For example, "600x400" gives 600/304.8 ≈ 1.9685. A single
            ' number such as "500" yields the same value from both Width and Height.
            Return CDbl(_size.Split("x").First) / 304.8
        End Function
        Friend Function Height() As Double
            ' Takes the last part, so "600x400" gives 400/304.8 ≈ 1.3123.
            Return CDbl(_size.Split("x").Last) / 304.8
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim selectBarInfo As InspectRowClass = obj
            ' Ordinal comparison, so rows group by the exact Issue text, compared character by
            ' character and case-sensitive.
            Return String.Compare(Issue, selectBarInfo.Issue, StringComparison.Ordinal)
        End Function

    End Class

    ''' <summary>
    ''' Reports 1 when the two Issue strings match and -1 otherwise, so it never reports two rows as
    ''' equal.
    ''' </summary>
    Private Class SortInspectCompare
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim rowX As InspectRowClass = x
            Dim rowY As InspectRowClass = y
            If rowX.Issue = rowY.Issue Then
                Return 1
            Else
                Return -1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Shared by all the filter check boxes. It rebuilds the grid contents from the currently
    ''' highlighted category label whenever any of them changes.
    ''' </summary>
    Private Sub chbNonName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbHUnName.CheckedChanged, chbName.CheckedChanged, chbNonLine.CheckedChanged, chbNonName.CheckedChanged, chbNonSize.CheckedChanged, chbNoChange.CheckedChanged, chbSucce.CheckedChanged

        ' This local list shadows the form field of the same name, which is read explicitly
        ' through Me below.
        Dim newRowList As New List(Of InspectRowClass)

        Dim selectLab As Label = Nothing
        ' The selected category is the label inside a GroupBox tagged "main" whose colour matches
        ' LightSkyBlue on red, green and blue, ignoring alpha. If several match, the last one
        ' found wins.
        For Each itm In Controls
            Dim grp = TryCast(itm, GroupBox)
            If grp Is Nothing Then Continue For
            If CStr(grp.Tag) <> "main" Then Continue For

            For Each labItm In grp.Controls
                Dim lab = TryCast(labItm, Label)
                If lab Is Nothing Then Continue For
                If lab.BackColor.R = System.Drawing.Color.LightSkyBlue.R AndAlso lab.BackColor.G = System.Drawing.Color.LightSkyBlue.G AndAlso lab.BackColor.B = System.Drawing.Color.LightSkyBlue.B Then
                    selectLab = lab
                End If
            Next
        Next
        ' With no highlighted label there is no category to filter by, so the grid is left
        ' unchanged.
        If selectLab Is Nothing Then Return

        ' When the highlighted label is the current Kind and Types is set, the source is the full
        ' rowList. Otherwise the form's newRowList is used.
        If Kind = selectLab.Text AndAlso Types Then
            GetData(newRowList, Me.rowList)
        Else
            GetData(newRowList, Me.newRowList)
        End If

        ' Clearing DataSource first makes the grid drop its old binding before the new list is
        ' attached.
        gvInspect.DataSource = Nothing
        gvInspect.DataSource = newRowList
        GridView1.RefreshData()
        ' Sorts in place through InspectRowClass.CompareTo, ordering rows by Issue.
        newRowList.Sort()
    End Sub

    Private Sub chbResColor_CheckedChanged(sender As Object, e As EventArgs) Handles chbResColor.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(5)
    End Sub
    Private Sub btnCel_Click(sender As Object, e As EventArgs) Handles btnCel.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub btnBatch_Click(sender As Object, e As EventArgs) Handles btnBatch.Click
        ' All edits below apply to every selected row, while the dialog is pre-filled from the
        ' first selected row only.
        Dim indexs = GridView1.GetSelectedRows()
        If indexs Is Nothing OrElse indexs.Length = 0 Then Return
        ' Rooms get a name-only dialog. Every other kind gets the general batch form.
        If Kind = "房间" Then
            Dim row = DirectCast(GridView1.GetRow(indexs(0)), InspectRowClass)

            Dim roomNameForm As New RoomModifyBatch
            Dim nameList As New List(Of String)
            ' Offers each room name once, taken from rows whose comma-separated Issue list
            ' contains the correct-room marker. The backwards walk means later rows contribute
            ' their names first.
            For i = rowList.Count - 1 To 0 Step -1
                Dim itm = rowList(i)
                If String.IsNullOrEmpty(itm.Issue) Then Continue For
                Dim WrongTypeArr = itm.Issue.Split(",")
                If WrongTypeArr.Contains("无问题，正确布置房间") AndAlso Not nameList.Contains(itm.Name) Then
                    nameList.Add(itm.Name)
                    roomNameForm.ComboBoxEdit1.Properties.Items.Add(itm.Name)
                End If
            Next

            ' Rows are renamed only when the dialog returns OK with a non-empty name, and only
            ' rows whose Elem text contains "id".
            If roomNameForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                If roomNameForm.ComboBoxEdit1.Text <> "" Then
                    For Each index As Integer In indexs
                        row = GridView1.GetRow(index)
                        If row.Elem.ToString.Contains("id") Then
                            row.Name = roomNameForm.ComboBoxEdit1.Text
                        End If
                    Next
                    GridView1.RefreshData()
                End If
            End If
        Else
            Dim row = DirectCast(GridView1.GetRow(indexs(0)), InspectRowClass)
            Dim bachForm As New InspectBatchForm
            Dim nameList As New List(Of String)
            ' "不修改" is the no-change choice. Any field left on it is skipped when the edits are
            ' applied.
            bachForm.combeName.Properties.Items.Add("不修改")
            bachForm.txtPly.Properties.Items.Add("不修改")
            bachForm.cmbType.Items.Add("不修改")
            For i = rowList.Count - 1 To 0 Step -1
                Dim itm = rowList(i)
                If String.IsNullOrEmpty(itm.Issue) Then Continue For
                ' This tests the first selected row rather than itm, so when that row fails the
                ' "id" test no names or thicknesses are offered at all.
                If Not row.Elem.ToString.Contains("id") Then Continue For

                ' Names come only from rows whose Issue does not include the no-name marker, and
                ' each is added once.
                If Not itm.Issue.Contains("无名称") AndAlso Not nameList.Contains(itm.Name) Then
                    nameList.Add(itm.Name)
                    bachForm.combeName.Properties.Items.Add(itm.Name)
                End If
                ' Only numeric Ply values are offered, each once.
                If IsNumeric(itm.Ply) AndAlso Not bachForm.txtPly.Properties.Items.Contains(itm.Ply) Then
                    bachForm.txtPly.Properties.Items.Add(itm.Ply)
                End If
            Next

            ' Sets which inputs and labels the batch form shows for this Kind. "门窗" leaves the
            ' form at its defaults.
            Select Case Kind
                Case "独立基础"
                    bachForm.combeName.Text = row.Name
                    bachForm.txtPly.Text = row.Ply
                    bachForm.txtSize.Text = row.Size
                Case "桩基"
                    bachForm.Label2.Text = "桩基长度(mm)"
                    bachForm.combeName.Text = row.Name
                    bachForm.txtPly.Text = row.Ply
                    bachForm.txtSize.Text = row.Size
                Case "柱", "基础梁", "梁"
                    bachForm.txtPly.Visible = False
                    bachForm.Label2.Visible = False
                    bachForm.combeName.Text = row.Name
                    bachForm.txtSize.Text = row.Size
                Case "建筑墙", "结构墙"
                    bachForm.combeName.Text = row.Name
                    bachForm.Label2.Text = "墙厚(mm)"
                    bachForm.Label3.Text = "类型"
                    bachForm.txtPly.Text = row.Ply
                    bachForm.txtSize.Visible = False
                    bachForm.cmbType.Visible = True
                    bachForm.cmbType.Items.Add("建筑墙")
                    bachForm.cmbType.Items.Add("结构墙")
                    bachForm.cmbType.Text = row.Type
                Case "门窗"

                Case "道面"
                    bachForm.combeName.Text = row.Name
                    bachForm.Label2.Text = "板厚(mm)"
                    bachForm.txtPly.Text = row.Ply
                    bachForm.Label3.Visible = False
                    bachForm.txtSize.Visible = False
                    bachForm.cmbType.Visible = False
            End Select
            ' A non-editable first row leaves the dialog read-only, although it still opens.
            If Not row.Elem.ToString.Contains("id") Then
                bachForm.combeName.Enabled = False
                bachForm.txtPly.Enabled = False
                bachForm.txtSize.Enabled = False
                bachForm.cmbType.Enabled = False
            End If
            If bachForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each index As Integer In indexs
                    row = GridView1.GetRow(index)
                    If row.Elem.ToString.Contains("id") Then
                        If bachForm.combeName.Text <> "不修改" Then
                            row.Name = bachForm.combeName.Text
                        End If
                        If bachForm.txtSize.Text <> "不修改" Then
                            ' Goes through the Size setter, so an invalid size shows a message for
                            ' each affected row and keeps that row's old value. Ply below behaves
                            ' the same way.
                            row.Size = bachForm.txtSize.Text
                        End If
                        If bachForm.txtPly.Text <> "不修改" Then
                            row.Ply = bachForm.txtPly.Text
                        End If
                        If bachForm.cmbType.Text <> "不修改" Then
                            row.Type = bachForm.cmbType.Text
                        End If
                    End If
                Next
            End If

            ' Refreshes for every outcome, including Cancel.
            GridView1.RefreshData()
        End If
    End Sub

    Private Sub GridView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        ' Only mouse-driven double-clicks are handled, because the hit test needs coordinates.
        Dim mouse = TryCast(e, MouseEventArgs)
        If mouse Is Nothing Then Return

        Dim hitinfo = GridView1.CalcHitInfo(New System.Drawing.Point(mouse.X, mouse.Y))
        ' A negative handle is not a data row, so there is nothing to pass on.
        If hitinfo.RowHandle < 0 Then Return

        Dim row = GridView1.GetRow(hitinfo.RowHandle)

        m_RevitHandler.mIObj = Me
        ' Passes the clicked row object itself, rather than a numeric code, to the Revit handler.
        m_RevitHandler.EventRaise(row)
    End Sub
    Private Sub RepositoryItemTextEdit1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Uses the focused row instead of a hit test, then passes that row to the handler in the
        ' same way as the grid double-click.
        Dim focusIndex = GridView1.FocusedRowHandle
        If focusIndex < 0 Then Return

        Dim row = GridView1.GetRow(focusIndex)
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(row)
    End Sub
    Private Sub GridView1_ShowingEditor(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GridView1.ShowingEditor
        ' colIndexList is built but not read in this method.
        Dim colIndexList As New List(Of Integer) From {1, 2, 3, 4, 5}
        '禁用存在/同名的模型构件红字不能进行二次归并
        If Not GridView1.GetRowCellValue(GridView1.FocusedRowHandle, "Elem").ToString.Contains("id") OrElse (GridView1.GetRowCellValue(GridView1.FocusedRowHandle, "Size").ToString.Contains("异形") AndAlso GridView1.FocusedColumn.FieldName = "Size") Then
            ' Blocks the in-place editor when the focused row's Elem fails the "id" test, or when
            ' the column being edited is Size and the size is marked "异形".
            e.Cancel = True
        End If


    End Sub


    Private Sub InspectForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_RevitHandler.mIObj = Me
        ' Closing raises the same request code as the cancel button, so both paths end in the same
        ' handler action.
        m_RevitHandler.EventRaise(3)
        ' Drops the shared form reference only if it still points at this form, so a newer form
        ' registered there is left alone.
        If FuncIxreVik.PubModule.m_Handler.m_Form Is Me Then FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub

    Private Sub btnDeleColor_Click(sender As Object, e As EventArgs) Handles btnDeleColor.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(4)
    End Sub

    Private Sub btnMergeRoom_Click(sender As Object, e As EventArgs) Handles btnMergeRoom.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(6)
    End Sub

    Private Sub btnDivisionRoom_Click(sender As Object, e As EventArgs) Handles btnDivisionRoom.Click
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(7)
    End Sub

    Private Sub GridView1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles GridView1.KeyPress
        ' Key filtering for the grid and the size editor is delegated to InputTextlimited with
        ' InputType.Size.
        InputTextlimited(e, InputType.Size)
    End Sub

    Private Sub RepositoryItemTextEdit2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RepositoryItemTextEdit2.KeyPress
        InputTextlimited(e, InputType.Size)
    End Sub


    Private Sub GridView1_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged

    End Sub

    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        ' Reapplies the highlight colours on every focus change.
        GridView1.Appearance.SelectedRow.BackColor = System.Drawing.Color.DarkBlue
        GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.DarkBlue
        ' A new bold font is created only while the focused-row font is not yet bold, so repeated
        ' focus changes reuse it.
        If Not GridView1.Appearance.FocusedRow.GetFont().Bold Then GridView1.Appearance.FocusedRow.Font = New Font("Tahoma", 9, FontStyle.Bold)
        GridView1.Appearance.FocusedRow.ForeColor = System.Drawing.Color.White
        GridView1.Appearance.SelectedRow.ForeColor = System.Drawing.Color.White
    End Sub
End Class

''' <summary>
''' Holds one inspection result. InsId, TextObj or NoUseObj is set depending on what was found, and
''' ErrList holds the issues found for it.
''' </summary>
Public Class InspectClass
    ''' <summary>
    ''' 基本元素，字体/标注/元素/梁（阵列梁由梁去搜索生成的）
    ''' </summary>
    Public InsId As ElementId
    ''' <summary>
    ''' Can hold several ids for one result, alongside the single InsId.
    ''' </summary>
    Public InsIdList As New List(Of ElementId)
    Public TextObj As CadLib.TextObjectBlock
    Public NoUseObj As CadLib.GraphicsBlock
    ''独立基础/桩基/梁/柱/板/墙/门窗/道面/房间
    Public Type As String
    ''' <summary>
    ''' An empty list marks an item with no recorded issue, which is how AddCorrectData's results
    ''' look.
    ''' </summary>
    Public ErrList As New List(Of IssueEnum)
    ''' <summary>
    ''' Maps the object's type to its issue: a text block is a name error, a graphics block a
    ''' non-line error, and a Revit Element or ElementId a no-name error. An object of any other
    ''' type returns an item with no object and an empty ErrList.
    ''' </summary>
    Public Shared Function AddNonData(obj As Object) As InspectClass
        Dim inspectItm As New InspectClass
        If TypeOf obj Is CadLib.TextObjectBlock Then
            inspectItm.TextObj = obj
            inspectItm.ErrList.Add(IssueEnum.NameErr)
        ElseIf TypeOf obj Is CadLib.GraphicsBlock Then
            inspectItm.NoUseObj = obj
            inspectItm.ErrList.Add(IssueEnum.NonLineErr)
        ElseIf TypeOf obj Is Element Then
            ' Only the Element's Id is kept, so the result does not hold on to the Element itself.
            inspectItm.InsId = CType(obj, Element).Id
            inspectItm.ErrList.Add(IssueEnum.NonNameErr)
        ElseIf TypeOf obj Is ElementId Then
            inspectItm.InsId = obj
            inspectItm.ErrList.Add(IssueEnum.NonNameErr)
        End If
        Return inspectItm
    End Function

    ''' <summary>
    ''' Only graphics blocks are recorded here. Any other input gives an empty item.
    ''' </summary>
    Public Shared Function AddNonOnHostData(obj As Object) As InspectClass
        Dim inspectItm As New InspectClass
        If TypeOf obj Is CadLib.GraphicsBlock Then
            inspectItm.NoUseObj = obj
            inspectItm.ErrList.Add(IssueEnum.NonOnHostErr)
        End If
        Return inspectItm
    End Function
    ''' <summary>
    ''' Same pattern as AddNonOnHostData, but records NotChangeErr.
    ''' </summary>
    Public Shared Function AddNotChangeData(obj As Object) As InspectClass
        Dim inspectItm As New InspectClass
        If TypeOf obj Is CadLib.GraphicsBlock Then
            inspectItm.NoUseObj = obj
            inspectItm.ErrList.Add(IssueEnum.NotChangeErr)
        End If
        Return inspectItm
    End Function
    ''' <summary>
    ''' Stores only the id and adds no issue, so an empty ErrList means the item is correct.
    ''' </summary>
    Public Shared Function AddCorrectData(obj As Object) As InspectClass
        Dim inspectItm As New InspectClass
        If TypeOf obj Is Element Then
            inspectItm.InsId = CType(obj, Element).Id
        ElseIf TypeOf obj Is ElementId Then
            inspectItm.InsId = obj
        End If

        Return inspectItm
    End Function
End Class
