' Loads every pub_cpt_count row through the connection passed to the constructor and maps each
' name to its dw unit in DicKeyValue. For a duplicate name only the first row counts. A query with
' no tables leaves the map empty, and any exception is swallowed, leaving it partly filled.
Imports SqlDB
Public Class CaculeDataFromExcel
        Public g_db As DbClass
#Region "属性"

        Property DicKeyValue As New Dictionary(Of String, String)
#End Region

        Sub New(g_db As DbClass)
            Try
                Dim ds As New DataSet
                Dim strSql As String = "select * from pub_cpt_count"

                g_db.SqlParameters.Clear()
                g_db.QueryInterfacePara(strSql, ds, "")
                If ds Is Nothing OrElse ds.Tables.Count <= 0 Then
                    Return
                End If
                Dim dtInfo As DataTable = ds.Tables(0)
                For Each row As DataRow In dtInfo.Rows
                    Dim key As String = row("name").ToString
                    Dim DW As String = row("dw").ToString
                    If DicKeyValue.ContainsKey(key) Then
                        Continue For
                    End If
                    DicKeyValue.Add(key, DW)
                Next
            Catch ex As Exception

            End Try
        End Sub
End Class
