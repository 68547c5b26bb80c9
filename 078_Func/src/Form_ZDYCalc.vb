' Lists the floor ranges from the drawing in a combo box and shows, for the chosen range, the
' stored computation results joined with their item details in a grid. Choosing an entry reads
' that entry's start and end floors, runs a parameterised query and copies each result row cell by
' cell into the grid. A small class pairs a value with an index.
Imports CadLib
Imports CadLib.CadFunc
Imports System.Drawing.Color
Imports System.Runtime.InteropServices
Imports SqlDB
Imports CadLib.ZHSZ_Func
Imports System.Math

Public Class FormCalc

    Private Sub FormCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '将文件中的楼层信息装入数组

        Dim arr() As String = Nothing
        PaperClass.GetResolveFloor(arr)

        If arr Is Nothing Then
            Exit Sub
        End If

        ComboFloor.Items.Clear()

        For l_Index As Integer = 0 To arr.Length - 1
            ComboFloor.Items.Add(arr(l_Index))
        Next
        ' Setting the index raises SelectedIndexChanged, so the first range's results load when
        ' the form opens.
        ComboFloor.SelectedIndex = 0
    End Sub

    Private Sub ComboFloor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFloor.SelectedIndexChanged
        Dim floorfrom As Integer = PaperClass.Getlayerfrom(ComboFloor.Text)
        Dim floorto As Integer = PaperClass.Getlayerto(ComboFloor.Text)
        LoadFloorData(floorfrom, floorto)
        GridResult.Refresh()
    End Sub

    Private Sub LoadFloorData(ByVal floorfrom As Integer, ByVal floorto As Integer)

        ' Clearing first means an earlier range's rows never remain when the query fails or
        ' returns nothing.
        GridResult.Rows.Clear()

        Dim strSql As String
        Dim dsResult As DataSet = Nothing
        Dim drRow As DataRow
        Dim el_i As Integer
        Dim el_j As Integer


        ' A result matches only if its stored range covers the whole chosen range: for a chosen
        ' 3–5, a stored 1–10 matches but 4–6 does not.
        strSql = "select a.papername, a.cptclass, a.name, a.position , b.countitem ,b.property, b.qd_no, b.qd_name ,a.formula , a.result , b.qd_dw ,a.pfid " & _
                        "from ins_compute_result a, pub_cpt_item_detail b where a.pid=b.id and a.floorfrom<=? and a.floorto>=?  " & _
                        " order by a.papername, a.cptclass, a.fid "

        PubModule.g_db.SqlParameters.Clear()
        ' The parameters are positional and fill the two "?" markers in this order.
        PubModule.g_db.SqlParameters.Add(floorfrom, Nothing, Nothing, Nothing)
        PubModule.g_db.SqlParameters.Add(floorto, Nothing, Nothing, Nothing)

        If PubModule.g_db.QueryInterfacePara(strSql, dsResult, "查询楼层计算结果不成功") = False Then
            Exit Sub
        End If

        If dsResult.Tables(0).Rows.Count = 0 Then '判断是否有已计算的结果
            MsgBox("当前楼层未计算 或者计算结果为0，请先计算!")
            Exit Sub
        End If

        Try
            For Each drRow In dsResult.Tables(0).Rows
                GridResult.Rows.Add()
                el_i = GridResult.Rows.Count - 1

                For el_j = 0 To dsResult.Tables(0).Columns.Count - 1
                    ' Cells are filled by column position, so the grid's columns must follow the
                    ' order of the select list.
                    GridResult.Rows(el_i).Cells(el_j).Value = drRow(el_j)
                Next

            Next

        Finally
            ' Dispose runs even if filling the grid throws.
            dsResult.Dispose()
            dsResult = Nothing
        End Try
    End Sub

End Class

Public Class ZDYGraphyValue
    Public value As Double
    Public Index As Integer
End Class
