' Edits a list of clear-height ranges, each with a fill pattern and colour, in a grid bound
' directly to ClearHightData.ColorSetting, so adding, deleting and editing rows change that list
' in place. On load it fills the pattern combo box from the document's drafting fill patterns and
' orders the rows by minimum height, using the direction saved in IsOrder. Cell validation keeps
' each minimum at or below its maximum and stops ranges from overlapping or repeating. OK records
' the current row direction in IsOrder for the next time the form opens.
Imports Autodesk.Revit.DB
Imports DevExpress.Data
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Drawing.Imaging

Public Class ConfiguraColorFrm
    Public doc As Document
    Public ClearHightData As ClearHightSetting
    Public ReadOnly hashColor As HashSet(Of Integer) = New HashSet(Of Integer) From {2949120, 564224, 4622868, 10062343, 14164238, 1055715}
    Public hashExitColor As New HashSet(Of Integer)
    ''' <summary>
    ''' Shared, so the direction saved by OK carries over to later instances of the form.
    ''' </summary>
    Public Shared IsOrder As Boolean = True
    Private Sub ConfiguraColorFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '获取填充图案类型
        Dim listFill As New List(Of String)
        ' Collects every fill pattern element in doc; ones whose pattern does not target drafting
        ' are skipped below.
        Dim listpatter As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(FillPatternElement)).ToElements.ToList
        For Each Element As Element In listpatter
            Dim pattern As FillPattern = DirectCast(Element, FillPatternElement).GetFillPattern
            If pattern.Target <> FillPatternTarget.Drafting Then
                Continue For
            End If
            Dim n As String = Element.Name
            If n Is Nothing Or n Is vbNullString Then
                Continue For
            End If
            listFill.Add(n)
        Next
        '排序
        listFill.Sort()
        '添加无替换字符
        listFill.Add("<无替换>")
        For i As Integer = 0 To listFill.Count - 1
            Me.ComboBox.Items.Add(listFill(i))
        Next
        '加载数据
        Dim list As List(Of DataClass) = ClearHightData.ColorSetting

        gcColorSetting.DataSource = list
        '排序:按照上次确定时的顺序，升序或降序排列
        If IsOrder = True Then
            ' The list is the same object as ClearHightData.ColorSetting, so this reorders the
            ' stored settings, not just the grid.
            list.Sort(Function(minHieght, maxHieght) minHieght.HeightMin.CompareTo(maxHieght.HeightMin))
        Else
            list.Sort(Function(minHieght, maxHieght) maxHieght.HeightMin.CompareTo(minHieght.HeightMin))
        End If
        ' Removes any column sort on the view so rows appear in the list order set above.
        gvwColorSetting.ClearSorting()
    End Sub

    Private Sub AddBtn_Click(sender As Object, e As EventArgs) Handles AddBtn.Click
        Dim minHeight As Double = 0
        Dim maxHeight As Double = Double.MinValue
        Dim data As New List(Of DataClass)
        ' A sorted copy used only to find the top range; the new row is still appended to the end
        ' of ColorSetting.
        data.AddRange(gcColorSetting.DataSource)

        data.Sort(Function(minHieght, maxHieght) minHieght.HeightMin.CompareTo(maxHieght.HeightMin))

        If data.Count = 0 Then
            minHeight = 0
            maxHeight = 500
        Else
            ' The range with the largest minimum decides whether there is room left; for example,
            ' a top row of 99000–99499 blocks adding.
            If data(data.Count - 1).HeightMax >= 99499 Then
                MessageBox.Show(Me, "净高值范围为0-99999之间，无法继续添加。", "颜色配置", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' Continues from the top range, so a top row of 1000–1500 gives a new row of
            ' 1500–2000; an empty list starts at 0–500.
            minHeight = data(data.Count - 1).HeightMax
            maxHeight = minHeight + 500
        End If
        Dim t As New DataClass
        t.HeightMin = minHeight
        t.HeightMax = maxHeight
        t.Fillstyle = "实体填充"
        '随机生成颜色
        Dim random As New Random
        t.Fillcolor = Drawing.Color.FromArgb(random.Next(-255255255, 0))
        ClearHightData.ColorSetting.Add(t)
        gvwColorSetting.RefreshData()
        ' data.Count is the number of rows before the add, which is the row handle of the appended
        ' row when the view follows list order.
        gvwColorSetting.FocusedRowHandle = data.Count
    End Sub

    Private Sub gvwColorSetting_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles gvwColorSetting.ValidatingEditor
        ' Reads the edited row's other bound value, then swaps in the pending editor value for
        ' whichever height column is being edited.
        gvwColorSetting.CloseEditor()
        Dim focusedColumn As DevExpress.XtraGrid.Columns.GridColumn = gvwColorSetting.FocusedColumn
        Dim focusedRowIndex As Integer = gvwColorSetting.FocusedRowHandle

        Dim selectedRow As DataClass = DirectCast(gvwColorSetting.GetRow(focusedRowIndex), DataClass)
        Dim maxHeight As Double = selectedRow.HeightMax
        Dim minHeight As Double = selectedRow.HeightMin
        If focusedColumn.Equals(gdcMinHeight) Then
            minHeight = CDbl(e.Value)
        ElseIf focusedColumn.Equals(gdcMaxHeight) Then
            maxHeight = CDbl(e.Value)
        End If
        ' For a row of 0–500, entering a minimum of 600 fails here before any check against other
        ' rows.
        If minHeight > maxHeight Then
            e.Valid = False
            e.ErrorText = "净高(mm)<=不能小于净高(mm)>"
            Return
        End If
        If focusedColumn.FieldName.ToString().ToLower = "heightmax" OrElse focusedColumn.FieldName.ToString().ToLower = "heightmin" Then '如果修改的是这两列，则进行判断

            Dim value As Double = CDbl(e.Value.ToString)
            Dim isMax As Boolean = focusedColumn.FieldName.ToString().ToLower = "heightmax"
            For i As Integer = 0 To gvwColorSetting.RowCount - 1
                If i = focusedRowIndex Then
                    Continue For
                End If
                Dim row As DataClass = DirectCast(gvwColorSetting.GetRow(i), DataClass)
                ' Ranges are treated as min <= value < max. With a row of 0–500, entering 500
                ' elsewhere passes but 499 is rejected. A new maximum is tested as min < value <= max.
                If (Not isMax AndAlso row.HeightMin <= value AndAlso row.HeightMax > value) OrElse (isMax AndAlso row.HeightMin < value AndAlso row.HeightMax >= value) Then
                    e.Valid = False
                    e.ErrorText = "数值范围与其他净高范围冲突，请重新设置！"
                    Exit For
                ElseIf row.HeightMin = minHeight AndAlso row.HeightMax = maxHeight Then
                    e.Valid = False
                    e.ErrorText = "存在和当前数值相同的净高设置，请重新设置！"
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub DelBtn_Click(sender As Object, e As EventArgs) Handles DelBtn.Click
        Dim index As Integer = Me.gvwColorSetting.FocusedRowHandle
        Dim row As DataClass = DirectCast(gvwColorSetting.GetRow(gvwColorSetting.FocusedRowHandle), DataClass)
        ' Removes the focused row's object from the stored list; the grid is refreshed to show it.
        ClearHightData.ColorSetting.Remove(row)
        gvwColorSetting.RefreshData()
        ' Moves focus to the row above unless the first row was deleted.
        If index >= 1 Then
            gvwColorSetting.FocusedRowHandle = index - 1
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        ' Closes without reverting; changes already made to ClearHightData.ColorSetting remain.
        Close()
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' With two or more rows, a first-row minimum below the last-row minimum (for example 0 vs
        ' 1000) stores ascending order; otherwise the earlier setting is kept.
        If gvwColorSetting.RowCount >= 2 Then
            Dim minheightData As DataClass = DirectCast(gvwColorSetting.GetRow(0), DataClass)
            Dim maxHeightData As DataClass = DirectCast(gvwColorSetting.GetRow(gvwColorSetting.RowCount - 1), DataClass)
            IsOrder = minheightData.HeightMin < maxHeightData.HeightMin
        End If
        Close()
    End Sub

    '验证是否为数字
    Private Sub gvwColorSetting_KeyPress(sender As Object, e As KeyPressEventArgs) Handles gvwColorSetting.KeyPress
        ' Allows only digit characters and backspace, so a decimal point or minus sign cannot be
        ' typed.
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> CChar(vbBack) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same digit-and-backspace filter, applied to a repository text editor.
    ''' </summary>
    Private Sub RepositoryItemTextEdit1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RepositoryItemTextEdit1.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> CChar(vbBack) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same digit-and-backspace filter for the second repository text editor.
    ''' </summary>
    Private Sub RepositoryItemTextEdit2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RepositoryItemTextEdit2.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> CChar(vbBack) Then
            e.Handled = True
        End If
    End Sub
End Class
