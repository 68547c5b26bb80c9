' Init stores the CAD object and database globally; CalcLook then opens the viewer form modally,
' which queries through g_db.
Imports CadLib

Public Class CalLookClass
    '计算公式查看模块入口 () 1
    Public Sub Init(ByRef theCadObj As CadLib.CadCore, ByVal Path As String, ByRef dbData As SqlDB.DbClass)
        CadObj = theCadObj
        g_db = dbData

    End Sub

    '计算公式查看模块()2
    Public Sub CalcLook()

        Dim mFrom As New ChaKanForm

        mFrom.ShowDialog()

    End Sub

End Class
