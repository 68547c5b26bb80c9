''' <summary>
''' Two small wrappers that each show a modal dialog and return True only when it closes with OK.
''' ShowHeightDlg hands the CadCore, layer number, fids and ffno straight to ComHeightDlg, while
''' ShowTQDTZCDlg first looks up ids for pid.
''' </summary>
Public Class ShowHeightClass
    Public Sub New()
    End Sub
    Public Function ShowHeightDlg(ByVal CadObj As CadLib.CadCore, fno As Integer, fids As Integer(), ffno As Integer) As Boolean
        Dim dlginput As New ComHeightDlg
        dlginput.fno = fno
        dlginput.fids = fids
        dlginput.ffno = ffno
        dlginput.CadObj = CadObj
        If dlginput.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Return False
        End If
        Return True
    End Function
End Class
Public Class ShowTQDTZClass
    Public Sub New()
    End Sub
    Public Function ShowTQDTZCDlg(type As Integer, pid As Integer) As Boolean
        Dim id As Integer = 0
        Dim id4 As Integer = 0
        Dim itemid As Integer = pid
        Dim id1 As Integer = 0
        Dim id3 As Integer = 0
        ' Getlay_cpt_itemIds fills id, id1, id3 and id4 from pid, and a False result returns
        ' before the dialog is shown. ComTQDTZCDlg receives type, id and id4.
        If Not Func.LayParamClass.Getlay_cpt_itemIds(itemid, id, id1, id3, id4) Then
            Return False
        End If
        Dim dlginput As New ComTQDTZCDlg
        dlginput.type = type
        dlginput.id = id
        dlginput.id4 = id4
        If dlginput.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Return False
        End If
        Return True
    End Function
End Class
