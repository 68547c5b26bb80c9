' Builds a read-only result grid from calculated quantity records handed in through Result. On
' load, each record's pid is looked up in pub_cpt_item_detail to fetch its code, name, unit,
' category and parent. The looked-up text is combined with the record's own remark, formula and
' result into a SingleGJCount. The project's mode then decides the grid layout: either grouped by
' parent list item, or flat in the order collected.
Imports Func.ComponentMath
Imports CPTCalc
Public Class SingleCPTResultForm
    ''' <summary>
    ''' One grid row's worth of data; propert holds the category text ("清单", "定额" or "措施") that
    ''' drives the grouping in mode 0.
    ''' </summary>
    Structure SingleGJCount
        Dim id As String
        Dim parentId As String
        Dim propert As String
        Dim countitem As String
        Dim qd_no As String
        Dim qd_na As String
        Dim dw As String
        Dim formula As String
        Dim result As Double
    End Structure
    ''' <summary>
    ''' Must be filled before the form loads; the loops read it as collections of collections of
    ''' CptLib.CountRecClass records.
    ''' </summary>
    Public Result As Collection
    Private Sub SingleCPTResultForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cptCountTemp As SingleGJCount
        Dim cptCount As CptLib.CountRecClass
        Dim SourceCountTemp As DataSet

        Dim CountArrarLst As New ArrayList

        Dim strSqlProj As String
        Dim t_collect As Collection = Nothing
        ' Mode 1 joins pub_dek, so a detail row is only found when its parent_id matches some
        ' pub_dek fx_no; otherwise the record is dropped.
        If Func.DBOperationClass.GetMode = 1 Then
            '服务器版
            For Each t_collect In Result
                Dim rtVc As Collection = Nothing

                For Each rtVc In t_collect

                    For Each cptCount In rtVc
                        SourceCountTemp = Nothing
                        Dim sqlstr As String
                        sqlstr = "select a.id,a.parent_id,a.property,a.qd_no,a.qd_name,a.qd_dw,a.countitem from pub_cpt_item_detail a,pub_dek b where a.id=? and  a.parent_id=b.fx_no  "
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(cptCount.pid, Nothing, Nothing, Nothing)
                        ' A failed query or an empty result skips the record without any message.
                        If g_db.QueryInterfacePara(sqlstr, SourceCountTemp, "") = False Then
                        Else
                            If SourceCountTemp.Tables(0).Rows.Count = 0 Then

                            Else
                                ' Only the first matching row is used.
                                cptCountTemp.id = SourceCountTemp.Tables(0).Rows(0)("id")
                                cptCountTemp.parentId = SourceCountTemp.Tables(0).Rows(0)("parent_id")
                                cptCountTemp.propert = SourceCountTemp.Tables(0).Rows(0)("property")
                                cptCountTemp.countitem = SourceCountTemp.Tables(0).Rows(0)("countitem")
                                cptCountTemp.qd_no = SourceCountTemp.Tables(0).Rows(0)("qd_no")
                                ' The remark is appended after two spaces, so records sharing one
                                ' detail row can still be told apart by name.
                                cptCountTemp.qd_na = CStr(SourceCountTemp.Tables(0).Rows(0)("qd_name")) & "  " & cptCount.remark
                                cptCountTemp.dw = SourceCountTemp.Tables(0).Rows(0)("qd_dw")
                                cptCountTemp.formula = cptCount.formula
                                cptCountTemp.result = CTDbl(cptCount.result)
                                ' SingleGJCount is a structure, so Add boxes a copy; reusing
                                ' cptCountTemp for the next record leaves earlier entries
                                ' unchanged.
                                CountArrarLst.Add(cptCountTemp)
                            End If

                        End If
                    Next
                Next
            Next
        Else
            For Each t_collect In Result
                Dim rtVc As Collection = Nothing

                For Each rtVc In t_collect

                    For Each cptCount In rtVc
                        SourceCountTemp = Nothing
                        Dim sqlstr As String
                        ' Outside mode 1 the detail row is looked up by id alone, with no check
                        ' against pub_dek.
                        sqlstr = "select id,parent_id,property,qd_no,qd_name,qd_dw,countitem from pub_cpt_item_detail  where id=?"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(cptCount.pid, Nothing, Nothing, Nothing)
                        If g_db.QueryInterfacePara(sqlstr, SourceCountTemp, "") = False Then
                        Else
                            If SourceCountTemp.Tables(0).Rows.Count = 0 Then

                            Else
                                cptCountTemp.id = SourceCountTemp.Tables(0).Rows(0)("id")
                                cptCountTemp.parentId = SourceCountTemp.Tables(0).Rows(0)("parent_id")
                                cptCountTemp.propert = SourceCountTemp.Tables(0).Rows(0)("property")
                                cptCountTemp.countitem = SourceCountTemp.Tables(0).Rows(0)("countitem")
                                cptCountTemp.qd_no = SourceCountTemp.Tables(0).Rows(0)("qd_no")
                                cptCountTemp.qd_na = CStr(SourceCountTemp.Tables(0).Rows(0)("qd_name")) & "  " & cptCount.remark
                                cptCountTemp.dw = SourceCountTemp.Tables(0).Rows(0)("qd_dw")
                                cptCountTemp.formula = cptCount.formula
                                cptCountTemp.result = CTDbl(cptCount.result)
                                CountArrarLst.Add(cptCountTemp)

                            End If

                        End If
                    Next

                Next

            Next
        End If
        ' With no matched records the grid stays empty and the project mode is never queried.
        If CountArrarLst.Count = 0 Then Exit Sub

        strSqlProj = "select mode from prj_project"
        Dim prjSData As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSqlProj, prjSData, "")


        Dim i As Integer

        Dim cptTemp As SingleGJCount
        ' The layout is chosen from the first prj_project row's mode.
        If CInt(prjSData.Tables(0).Rows(0).Item("mode")) = 0 Then '汇总定额加工后模式
            ' Each "清单" row is followed by the "定额" rows whose parentId equals its id. For
            ' example, the order [定额 A (parent 1), 清单 1, 措施 X] is shown as 清单 1, 定额 A, 措施 X. Rows
            ' with any other category, and 定额 rows with no matching 清单, are not shown by this
            ' loop.
            For i = 0 To CountArrarLst.Count - 1
                cptTemp = CountArrarLst(i)
                If cptTemp.propert = "清单" Then
                    ' Column order is category item, code, name, unit, formula, result and an
                    ' empty last cell.
                    grdJG.Rows.Add(cptTemp.countitem, cptTemp.qd_no, cptTemp.qd_na, cptTemp.dw, cptTemp.formula, cptTemp.result, "")
                    ' The whole list is scanned for each 清单, so the cost grows with the square of
                    ' the record count.
                    For j As Integer = 0 To CountArrarLst.Count - 1
                        If CType(CountArrarLst(j), SingleGJCount).propert = "定额" Then
                            If CType(CountArrarLst(j), SingleGJCount).parentId = cptTemp.id Then
                                grdJG.Rows.Add(CType(CountArrarLst(j), SingleGJCount).countitem, CType(CountArrarLst(j), SingleGJCount).qd_no, CType(CountArrarLst(j), SingleGJCount).qd_na, CType(CountArrarLst(j), SingleGJCount).dw, CType(CountArrarLst(j), SingleGJCount).formula, CType(CountArrarLst(j), SingleGJCount).result, "")
                            End If
                        End If
                    Next
                End If

            Next
            ' "措施" rows come after all grouped rows, in collection order.
            For i = 0 To CountArrarLst.Count - 1
                cptTemp = CountArrarLst(i)
                If cptTemp.propert = "措施" Then
                    grdJG.Rows.Add(cptTemp.countitem, cptTemp.qd_no, cptTemp.qd_na, cptTemp.dw, cptTemp.formula, cptTemp.result, "")

                End If

            Next
        Else

            '生成表格
            For i = 0 To CountArrarLst.Count - 1
                cptTemp = CountArrarLst(i)
                ' In every other mode, all records are listed in the order they were collected,
                ' whatever their category.
                grdJG.Rows.Add(cptTemp.countitem, cptTemp.qd_no, cptTemp.qd_na, cptTemp.dw, cptTemp.formula, cptTemp.result, "")

            Next
        End If
    End Sub
End Class
