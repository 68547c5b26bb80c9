' Looks up the item ids for pid and, only if that succeeds, opens DDTZDlg modally with the type,
' the looked-up function type and the fourth id; it returns True only when the dialog closes with
' OK.
Option Strict On
Option Explicit On

Imports CadLib
Imports Func

Public Class ShowDDTZClass
    Public Function ShowDDTZCDlg(ByVal type As Integer, ByVal pid As Integer) As Boolean
        Dim functype As Integer = 0
        Dim id4 As Integer = 0
        Dim DDid As Integer = 0
        Dim id3 As Integer = 0
        If LayParamClass.Getlay_cpt_itemIds(pid, functype, DDid, id3, id4) = False Then
            Return False
        End If
        Dim ddtz As New DDTZDlg
        ddtz.type = type
        ddtz.id = functype
        ddtz.id4 = id4
        If ddtz.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return False
        End If
        Return True
    End Function


End Class
