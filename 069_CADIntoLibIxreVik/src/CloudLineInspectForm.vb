' Shows Revit element ids in a grid, each flagged as a pipe break with no fitting, keeps them in
' the fm_bjsb_history table under one name, and lets the user zoom to or delete them. Init clears
' that name's stored rows and inserts one per id, and closing the form rewrites them from the rows
' still in the grid. Delete requests are not run here directly: each one first sets mIObj on the
' shared Revit handler to this form, then raises the event with an argument. ChangeModel deletes a
' single row when given cell-event arguments and all selected rows for any other argument.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports SqlDbOperating
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports FuncIxreVik

''' <summary>
''' 模型核查面板
''' </summary>
Partial Public Class CloudLineInspectForm
    Implements IModelChangeUpdata

    Dim btn As Button
    ''' <summary>
    ''' Key for this form's rows in fm_bjsb_history; set by Init and used again when the form
    ''' closes.
    ''' </summary>
    Private DataName As String
    Public Sub Init(RevisionCloud As List(Of Integer), DataName As String)
        Me.DataName = DataName
        ' Clears earlier rows for the same name first, so calling Init again does not leave
        ' duplicate history rows.
        Dim sql = "delete from fm_bjsb_history where BJName=?"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(DataName, Nothing, Nothing, Nothing)
        Call SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Dim i As Integer = 0

        dvgInspect.Rows.Clear()

        ' One grid row per id, numbered from 1, so the id at list index 0 shows number 1.
        For i = 0 To RevisionCloud.Count - 1
            dvgInspect.Rows.Insert(i)
            dvgInspect.Rows(i).Cells("number").Value = i + 1
            dvgInspect.Rows(i).Cells("issue").Value = "管线断开未生成配件"
            dvgInspect.Rows(i).Cells("funtion").Value = "删除"
            dvgInspect.Rows(i).Cells("id").Value = RevisionCloud(i)
            Updateins_fm_bjsb_history(RevisionCloud(i), DataName, "", "")
        Next
        '不可编辑
        dvgInspect.Columns(0).ReadOnly = True
        dvgInspect.Columns(1).ReadOnly = True
        dvgInspect.Columns(2).ReadOnly = True
    End Sub

    Private Sub but_Click(sender As Object, e As EventArgs)
        Dim but As Button = CType(sender, Button)
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(but)
    End Sub

    '注册线的属性
    Private Sub Updateins_fm_bjsb_history(id As Integer, name As String, info As String, type As String)
        ' Five positional values; both callers pass empty info and type, and the fifth value is
        ' always an empty string.
        Dim sqlStr5 = "insert into fm_bjsb_history values(?,?,?,?,?)"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add(info, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        Call SqlPublicModule.g_db.ExecSQLPara(sqlStr5, True, "", CommandType.Text)
    End Sub

    Private Sub dvgInspect_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dvgInspect.CellDoubleClick
        ' Row index -1 is the column header, which holds no id.
        If e.RowIndex = -1 Then Exit Sub
        ' The grid stores the Revit element id as an integer, so it is turned back into an
        ' ElementId before the lookup.
        Dim id As Integer = CType(dvgInspect.Rows(e.RowIndex).Cells("id").Value, Integer)
        Call ComponentFunctionLib.GeometryClass.CenterInView(PubModule.commandData.Application.ActiveUIDocument, PubModule.m_doc.GetElement(New ElementId(id)))
    End Sub

    Private Sub btnAll_Click(sender As Object, e As EventArgs) Handles btnAll.Click
        For i As Integer = 0 To dvgInspect.RowCount - 1
            dvgInspect.Rows(i).Selected = True
        Next
    End Sub

    Private Sub btnNoAll_Click(sender As Object, e As EventArgs) Handles btnNoAll.Click
        For i As Integer = 0 To dvgInspect.RowCount - 1
            dvgInspect.Rows(i).Selected = False
        Next
    End Sub

    Private Sub CloudLineInspectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Passes the integer 1 rather than cell-event arguments, so ChangeModel takes the
    ''' selected-rows branch.
    ''' </summary>
    Private Sub btnDele_Click(sender As Object, e As EventArgs) Handles btnDele.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' TryCast gives Nothing for any argument that is not a cell event, which selects the bulk
        ' branch below.
        Dim args As DataGridViewCellEventArgs = TryCast(obj, DataGridViewCellEventArgs)
        If args IsNot Nothing Then
            Try
                DeleElement(New ElementId(CType(dvgInspect.Rows(args.RowIndex).Cells("id").Value, Integer)))
                dvgInspect.Rows.RemoveAt(args.RowIndex)
            Catch ex As Exception
                TaskDialog.Show("delete", ex.Message)
            End Try
        Else
            '倒序删除
            For index = dvgInspect.RowCount - 1 To 0 Step -1
                If dvgInspect.Rows(index).Selected Then
                    ' Deselects before deleting, so a row whose delete fails stays in the grid but
                    ' is not selected.
                    dvgInspect.Rows(index).Selected = False
                    Try
                        DeleElement(New ElementId(CType(dvgInspect.Rows(index).Cells("id").Value, Integer)))
                        dvgInspect.Rows.RemoveAt(index)
                    Catch ex As Exception
                        TaskDialog.Show("delete", ex.Message)
                    End Try
                End If
            Next
        End If

    End Sub

    Private Sub DeleElement(id As ElementId)
        ' Each element gets its own transaction. An exception from Delete rolls the transaction
        ' back and is passed to the caller, which keeps the row, unless the element is already gone.
        Dim tr As New Transaction(PubModule.m_doc, "delete")
        Try
            tr.Start()
            PubModule.m_doc.Delete(id)
            tr.Commit()
        Catch ex As Exception
            If tr.HasStarted() Then tr.RollBack()
            If PubModule.m_doc.GetElement(id) IsNot Nothing Then Throw
        End Try
    End Sub

    Private Sub dvgInspect_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dvgInspect.CellClick
        ' Only a click in column index 2 on a data row raises a single-row delete.
        If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(e)
        End If
    End Sub

    Private Sub CloudLineInspectForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Replaces the stored rows with the ids still listed, so elements deleted during the
        ' session drop out of the table.
        Dim sql = "delete from fm_bjsb_history where BJName=?"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(DataName, Nothing, Nothing, Nothing)
        Call SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        For i As Integer = 0 To dvgInspect.Rows.Count - 1
            Updateins_fm_bjsb_history(CInt(dvgInspect.Rows(i).Cells("id").Value), DataName, "", "")
        Next
    End Sub
End Class
