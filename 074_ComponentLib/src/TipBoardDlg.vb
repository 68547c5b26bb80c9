' Shows one editable height per component in a grid and returns the edited heights through
' SetTipBoardClass.OkEvent. InitData must run before the form loads, because Load fills the grid
' from Heights and the cell handler reads fids, fno and CadObj. RadioBtnjd switches the grid in
' place between relative values and absolute levels offset by the floor base from GetfloorLDMBG.
' BtnOk converts absolute entries back to relative ones before writing them into Heights.
Imports Func.ComponentMath
Public Class TipBoardDlg
    Dim tipBoard As SetTipBoardClass
    Dim Heights() As Integer = Nothing
    Dim fids() As Integer = Nothing
    Dim fno As Integer = 0
    Dim CadObj As CadLib.CadCore
    Public floorfrom As Integer = 0

    '传递参数
    Public Sub InitData(ByVal CadObj As CadLib.CadCore, ByVal Heights() As Integer, ByVal fids() As Integer, ByVal fno As Integer, ByRef tipboard As SetTipBoardClass)
        ' Arrays are reference types, so the writes BtnOk makes into Heights also change the
        ' caller's array.
        Me.CadObj = CadObj
        Me.Heights = Heights
        Me.fids = fids
        Me.fno = fno
        Me.tipBoard = tipboard
    End Sub

    Private Sub TipBoardDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Loadgrd()
        '获取当前工作区大小
        Dim rect As New Rectangle
        rect = Windows.Forms.SystemInformation.WorkingArea
    End Sub

    Private Sub Loadgrd()
        grdBG.Rows.Clear()
        If Heights Is Nothing Then
            Return
        End If
        For i As Integer = 0 To Heights.Length - 1
            ' Column 0 starts at 0 and is sent to OkEvent for each row, column 1 is the 1-based
            ' row number, and column 2 holds the height that both radio handlers and BtnOk read.
            grdBG.Rows.Add(0, i + 1, Heights(i))
        Next
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        If grdBG.Rows.Count > 0 Then
            Dim objIntAry(Heights.Length - 1) As Integer
            Dim addLdm As Single
            Dim tmp As Single
            Dim k As Integer
            If Me.RadioBtnjd.Checked Then
                '获取拉底面标高
                addLdm = Func.PaperClass.GetfloorLDMBG(g_db, floorfrom) * 1000
                '获取当前标高
                For k = 0 To grdBG.Rows.Count - 1
                    If IsNumeric(grdBG.Rows(k).Cells(2).Value) Then
                        ' Absolute entries are scaled by 1000 and the scaled floor base is
                        ' subtracted; with a base of 1.2 and a cell of 3.5, Heights gets 3500 -
                        ' 1200 = 2300.
                        tmp = CType(grdBG.Rows(k).Cells(2).Value, Single) * 1000 - addLdm
                        Heights(k) = tmp
                        objIntAry(k) = grdBG.Rows(k).Cells(0).Value
                    Else
                        ' A non-numeric cell leaves Heights(k) unchanged and reports 0 for that
                        ' row.
                        objIntAry(k) = 0
                    End If
                Next
            Else
                For k = 0 To grdBG.Rows.Count - 1
                    If IsNumeric(grdBG.Rows(k).Cells(2).Value) Then
                        Heights(k) = CInt(grdBG.Rows(k).Cells(2).Value)
                        objIntAry(k) = grdBG.Rows(k).Cells(0).Value
                    Else
                        objIntAry(k) = 0
                    End If
                Next

            End If
            ' Skipped when the grid has no rows; the form closes either way.
            tipBoard.OkEvent(Heights, objIntAry)
        End If
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    '选择当前失败的相应构件，并且突出显示相应构件
    Private Sub grdBG_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBG.CurrentCellChanged
        If grdBG.CurrentCell Is Nothing Then Exit Sub
        Dim id As Integer = 0
        ' The grid row index picks the id, so rows must stay in the same order as fids.
        id = fids(grdBG.CurrentRow.Index)
        CadObj.LocateGraphy(fno, id)
        CadObj.AppendSelected(fno, id, True)
        ' The same id is selected under fno and under fno + 1.
        CadObj.AppendSelected(fno + 1, id, True)

    End Sub

    Private Sub RadioBtnjd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnjd.CheckedChanged
        Dim addLdm As Single
        If RadioBtnjd.Checked Then
            '获取拉底面标高
            addLdm = Func.PaperClass.GetfloorLDMBG(g_db, floorfrom) * 1000
            For j As Integer = 0 To grdBG.Rows.Count - 1
                '获取当前标高
                Dim tmp As Single
                If IsNumeric(grdBG.Rows(j).Cells(2).Value) Then
                    ' Relative to absolute: a cell of 2300 with a base of 1.2 gives (1200 + 2300)
                    ' / 1000 = 3.5.
                    tmp = addLdm + CInt(grdBG.Rows(j).Cells(2).Value)
                    grdBG.Rows(j).Cells(2).Value = CTDbl(tmp / 1000)
                End If
            Next
        Else
            Dim addLdm2 As Single
            addLdm2 = Func.PaperClass.GetfloorLDMBG(g_db, floorfrom) * 1000
            For j As Integer = 0 To grdBG.Rows.Count - 1
                Dim tmp As Single
                '获取当前标高
                If IsNumeric(grdBG.Rows(j).Cells(2).Value) Then
                    ' Absolute to relative, the reverse of the branch above: 3.5 becomes 3500 -
                    ' 1200 = 2300.
                    tmp = CSng(grdBG.Rows(j).Cells(2).Value) * 1000 - addLdm2
                    grdBG.Rows(j).Cells(2).Value = CTDbl(tmp)
                End If
            Next
        End If
    End Sub

    Private Sub RadioBtnxd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnxd.CheckedChanged

    End Sub
End Class
