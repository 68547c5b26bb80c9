' Edits three comma-separated lists of wall material names, read from parameters of the first
' element that the lookup in init returns, with one DataGridView per list: dgvTQ, dgvQTQ and
' dgvLB. init must run before the form is shown: it reads each parameter, splits it on commas, and
' SetDGV loads the pieces as numbered rows, locking rows that hold a fixed default name. The add,
' delete and cell-edit handlers keep each grid's numbering contiguous, refuse to delete default
' rows and reject duplicate names. Button3 joins each grid back into TQStr, QTQStr and LBstr and
' closes with DialogResult.OK; nothing here writes them back to the document.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Namespace NewUserControlProjectGongJinag
Public Class WallMaterialForm

    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Private m_select As WallMaterialData
    Private m_Ex1Event As ExternalEvent

    ''' <summary>
    ''' Set in init to the first element from the lookup; all three material parameters are read
    ''' from it.
    ''' </summary>
    Public WallMaterial As TextNoteType = Nothing
    ''' <summary>
    ''' TQStr, QTQStr and LBstr are outputs only: Button3 fills them with the comma-joined names of
    ''' dgvTQ, dgvQTQ and dgvLB, and nothing else in the form assigns them.
    ''' </summary>
    Public TQStr As String
    Public QTQStr As String
    Public LBstr As String

    ''' <summary>
    ''' The grids stay empty until this runs, so call it before showing the form; it takes
    ''' ListTag(0), so the lookup must return at least one element.
    ''' </summary>
    Public Sub init(doc As Document)
        '初始化数据
        m_activeDoc = doc

        Dim ListTag As List(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementType(m_activeDoc, "墙体材质类型")
        Me.WallMaterial = ListTag(0)
        '获取对应参数墙体材质的值,置入表格
        Dim tqstr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(Me.WallMaterial, "砼墙材质", m_activeDoc)
        Dim qtqstr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(Me.WallMaterial, "砌体墙材质", m_activeDoc)
        Dim lbstr As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(Me.WallMaterial, "栏板材质", m_activeDoc)

        ' Split always returns at least one element, so every grid gets at least one row even for
        ' an empty value.
        Dim tqarr() As String = tqstr.Split(",")
        Dim qtqarr() As String = qtqstr.Split(",")
        Dim lbarr() As String = lbstr.Split(",")

        SetDGV(tqarr, qtqarr, lbarr)
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Column 0 gets RowCount + 1 so the new row continues the 1-based numbering; the name
        ' starts empty and its cell is selected for typing.
        dgvTQ.Rows.Add(dgvTQ.RowCount + 1, "")
        dgvTQ.Rows(dgvTQ.RowCount - 1).Cells(1).Selected = True
    End Sub

    ''' <summary>
    ''' Sets each grid's RowCount to its array length, replacing earlier rows, then writes the
    ''' 1-based number in column 0 and the name in column 1; rows holding a default name become
    ''' read-only so the default cannot be renamed. Example: tqitems {"混凝土", "C30"} gives row 1 混凝土
    ''' (locked) and row 2 C30 (editable).
    ''' </summary>
    Private Sub SetDGV(ByRef tqitems() As String, ByRef qtqitems() As String, ByRef lbitems() As String)
        If tqitems.Count > 0 Then
            dgvTQ.RowCount = tqitems.Count
            For i As Integer = 0 To dgvTQ.RowCount - 1
                dgvTQ.Rows(i).Cells(0).Value = i + 1
                dgvTQ.Rows(i).Cells(1).Value = tqitems(i)
                If tqitems(i) = "混凝土" Then
                    dgvTQ.Rows(i).ReadOnly = True
                End If
            Next
        End If
        If qtqitems.Count > 0 Then
            dgvQTQ.RowCount = qtqitems.Count
            For i As Integer = 0 To dgvQTQ.RowCount - 1
                dgvQTQ.Rows(i).Cells(0).Value = i + 1
                dgvQTQ.Rows(i).Cells(1).Value = qtqitems(i)
                ' dgvQTQ protects two default names, the same two that Button5 refuses to delete.
                If qtqitems(i) = "普通砖" OrElse qtqitems(i) = "加气砼" Then
                    dgvQTQ.Rows(i).ReadOnly = True
                End If
            Next
        End If
        If lbitems.Count > 0 Then
            dgvLB.RowCount = lbitems.Count
            For i As Integer = 0 To dgvLB.RowCount - 1
                dgvLB.Rows(i).Cells(0).Value = i + 1
                dgvLB.Rows(i).Cells(1).Value = lbitems(i)
                ' dgvLB protects two defaults, matching the check in Button7.
                If lbitems(i) = "混凝土" OrElse lbitems(i) = "砖" Then
                    dgvLB.Rows(i).ReadOnly = True
                End If
            Next
        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Closes without setting DialogResult to OK and leaves the three output strings as they
        ' were.
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The first row is taken as-is, even when empty. Later rows are appended only if they are
        ' non-blank after trimming, but the untrimmed text is what gets appended. Example: rows
        ' "A", "", " B" give "A, B".
        TQStr = If(dgvTQ.RowCount > 0, Convert.ToString(dgvTQ.Rows(0).Cells(1).Value), "")
        QTQStr = If(dgvQTQ.RowCount > 0, Convert.ToString(dgvQTQ.Rows(0).Cells(1).Value), "")
        LBstr = If(dgvLB.RowCount > 0, Convert.ToString(dgvLB.Rows(0).Cells(1).Value), "")

        If dgvTQ.RowCount > 0 Then
            If dgvTQ.RowCount > 1 Then
                For i As Integer = 1 To dgvTQ.RowCount - 1
                    If dgvTQ.Rows(i).Cells(1).Value IsNot Nothing AndAlso Trim(dgvTQ.Rows(i).Cells(1).Value.ToString) <> "" Then
                        TQStr = TQStr + "," + dgvTQ.Rows(i).Cells(1).Value.ToString
                    End If
                Next
            End If

        End If
        If dgvQTQ.RowCount > 0 Then
            If dgvQTQ.RowCount > 1 Then
                For i As Integer = 1 To dgvQTQ.RowCount - 1
                    If dgvQTQ.Rows(i).Cells(1).Value IsNot Nothing AndAlso Trim(dgvQTQ.Rows(i).Cells(1).Value.ToString) <> "" Then
                        QTQStr = QTQStr + "," + dgvQTQ.Rows(i).Cells(1).Value.ToString
                    End If
                Next
            End If

        End If
        If dgvLB.RowCount > 0 Then
            If dgvLB.RowCount > 1 Then
                For i As Integer = 1 To dgvLB.RowCount - 1
                    If dgvLB.Rows(i).Cells(1).Value IsNot Nothing AndAlso Trim(dgvLB.Rows(i).Cells(1).Value.ToString) <> "" Then
                        LBstr = LBstr + "," + dgvLB.Rows(i).Cells(1).Value.ToString
                    End If
                Next
            End If
        End If
        ' Setting DialogResult before Close lets a ShowDialog caller tell a confirmed edit from
        ' Button4's plain close.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' SelectedRows holds only whole-row selections, so a single selected cell counts as
        ' nothing selected; only the first selected row is removed.
        If dgvTQ.SelectedRows.Count <> 0 Then
            If Convert.ToString(dgvTQ.SelectedRows(0).Cells(1).Value) = "混凝土" Then
                MsgBox("默认材质不可删除！", MsgBoxStyle.OkOnly, "提示")
            Else
                dgvTQ.Rows.Remove(dgvTQ.SelectedRows(0))
                ' Renumbers column 0 from 1 to close the gap left by the removal; Button1 relies
                ' on this when it numbers a new row RowCount + 1.
                For i As Integer = 0 To dgvTQ.RowCount - 1
                    dgvTQ.Rows(i).Cells(0).Value = i + 1
                Next
            End If
        Else
            MsgBox("请选中要删除的行！", MsgBoxStyle.OkOnly, "提示")
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        dgvQTQ.Rows.Add(dgvQTQ.RowCount + 1, "")
        dgvQTQ.Rows(dgvQTQ.RowCount - 1).Cells(1).Selected = True
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        dgvLB.Rows.Add(dgvLB.RowCount + 1, "")
        dgvLB.Rows(dgvLB.RowCount - 1).Cells(1).Selected = True
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Same delete-and-renumber steps as Button2, with dgvLB's two default names protected.
        If dgvLB.SelectedRows.Count <> 0 Then
            If Convert.ToString(dgvLB.SelectedRows(0).Cells(1).Value) = "混凝土" OrElse Convert.ToString(dgvLB.SelectedRows(0).Cells(1).Value) = "砖" Then
                MsgBox("默认材质不可删除！", MsgBoxStyle.OkOnly, "提示")
            Else
                dgvLB.Rows.Remove(dgvLB.SelectedRows(0))
                For i As Integer = 0 To dgvLB.RowCount - 1
                    dgvLB.Rows(i).Cells(0).Value = i + 1
                Next
            End If

        Else
            MsgBox("请选中要删除的行！", MsgBoxStyle.OkOnly, "提示")
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Same delete-and-renumber steps as Button2, with dgvQTQ's two default names protected.
        If dgvQTQ.SelectedRows.Count <> 0 Then
            If Convert.ToString(dgvQTQ.SelectedRows(0).Cells(1).Value) = "普通砖" OrElse Convert.ToString(dgvQTQ.SelectedRows(0).Cells(1).Value) = "加气砼" Then
                MsgBox("默认材质不可删除！", MsgBoxStyle.OkOnly, "提示")
            Else
                dgvQTQ.Rows.Remove(dgvQTQ.SelectedRows(0))
                For i As Integer = 0 To dgvQTQ.RowCount - 1
                    dgvQTQ.Rows(i).Cells(0).Value = i + 1
                Next
            End If

        Else
            MsgBox("请选中要删除的行！", MsgBoxStyle.OkOnly, "提示")
        End If
    End Sub

    ''' <summary>
    ''' Runs after an edit is committed. The edited name is trimmed and stripped of all spaces, then
    ''' compared with the stored text of every other row; on a match the edited cell is cleared, its
    ''' row selected and a message shown. Example: typing " C30 " when another row holds "C30"
    ''' clears the new entry. The cell keeps its text as typed, since only the comparison uses the
    ''' stripped form.
    ''' </summary>
    Private Sub dgvTQ_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTQ.CellEndEdit

        If dgvTQ.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            Return
        End If
        Dim str As String
        str = Trim(dgvTQ.Rows(e.RowIndex).Cells(1).Value.ToString)
        str = Replace(str, " ", "")
        ' Blank or space-only names are skipped, so several empty rows can coexist until Button3
        ' drops them.
        If str = "" OrElse str = Nothing Then
            Return
        End If
        For i As Integer = 0 To dgvTQ.RowCount - 1
            If i = e.RowIndex Then
                Continue For
            Else
                If dgvTQ.Rows(i).Cells(1).Value IsNot Nothing AndAlso dgvTQ.Rows(i).Cells(1).Value.ToString = str Then
                    '则报错，退出
                    dgvTQ.Rows(e.RowIndex).Cells(1).Value = Nothing
                    dgvTQ.Rows(e.RowIndex).Selected = True
                    MsgBox("材质命名有重复！", MsgBoxStyle.OkOnly, "提示")
                    ' Stops at the first match so the message is shown only once.
                    Exit For

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same duplicate check as dgvTQ_CellEndEdit, applied to dgvQTQ.
    ''' </summary>
    Private Sub dgvQTQ_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvQTQ.CellEndEdit

        If dgvQTQ.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            Return
        End If
        Dim str As String
        str = Trim(dgvQTQ.Rows(e.RowIndex).Cells(1).Value.ToString)
        str = Replace(str, " ", "")
        If str = "" OrElse str = Nothing Then
            Return
        End If
        For i As Integer = 0 To dgvQTQ.RowCount - 1
            If i = e.RowIndex Then
                Continue For
            Else
                If dgvQTQ.Rows(i).Cells(1).Value IsNot Nothing AndAlso dgvQTQ.Rows(i).Cells(1).Value.ToString = str Then
                    '则报错，退出
                    dgvQTQ.Rows(e.RowIndex).Cells(1).Value = Nothing
                    dgvQTQ.Rows(e.RowIndex).Selected = True
                    MsgBox("材质命名有重复！", MsgBoxStyle.OkOnly, "提示")
                    Exit For

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same duplicate check as dgvTQ_CellEndEdit, applied to dgvLB.
    ''' </summary>
    Private Sub dgvLB_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLB.CellEndEdit

        If dgvLB.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            Return
        End If
        Dim str As String
        str = Trim(dgvLB.Rows(e.RowIndex).Cells(1).Value.ToString)
        str = Replace(str, " ", "")
        If str = "" OrElse str = Nothing Then
            Return
        End If
        For i As Integer = 0 To dgvLB.RowCount - 1
            If i = e.RowIndex Then
                Continue For
            Else
                If dgvLB.Rows(i).Cells(1).Value IsNot Nothing AndAlso dgvLB.Rows(i).Cells(1).Value.ToString = str Then
                    '则报错，退出
                    dgvLB.Rows(e.RowIndex).Cells(1).Value = Nothing
                    dgvLB.Rows(e.RowIndex).Selected = True
                    MsgBox("材质命名有重复！", MsgBoxStyle.OkOnly, "提示")
                    Exit For

                End If
            End If
        Next
    End Sub
End Class
End Namespace
