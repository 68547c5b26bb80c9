' Lists building components that have no bill item, and adds one CheckText to the caller's
' collection for each of them.
Imports CadLib.Lib
Imports CadLib.CadCore
Imports CPTCalc
Imports Func.FloorCheck
''' <summary>
''' 检查构件清单和定额是否为空
''' </summary>
''' <remarks></remarks>
Public Class ComponetCheck
    Inherits BaseCheck
    Public Sub GetComponetStr(ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then Exit Sub
        Dim n As Integer
        Dim ds As DataSet = Nothing
        Dim SQL As String
        Dim sqlfilter() As String = Nothing
        ' Items reach their type through the class table; the query drops types marked '装饰' and
        ' keeps items whose id never appears as a pid in pub_cpt_item_detail.
        SQL = "select name from pub_cpt_item a,pub_cpt_class b,pub_cpt_type c where a.pid=b.id and b.pid=c.id and c.cpttype<>'装饰' and a.id  not in(select pid from pub_cpt_item_detail)"
        g_db.SqlParameters.Clear()
        ' A failed query or an empty result just returns and leaves the collection unchanged.
        If g_db.QueryInterfacePara(SQL, ds, "查询无清单的构件名称出错") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub

        For n = 0 To ds.Tables(0).Rows.Count - 1
            Dim cht As New CheckText
            Dim str As String = CStr(ds.Tables(0).Rows(n).Item("name")) & "构件无清单（定额）"
            ' These messages point at no drawing object, so fid and fno are 0 and the tree node
            ' key becomes "00".
            cht.fid = 0 : cht.fno = 0
            cht.str = str
            checkTexts.Add(cht)
        Next
    End Sub
End Class
