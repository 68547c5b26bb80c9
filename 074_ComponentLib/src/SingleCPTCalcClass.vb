' Runs a CAD tool that calculates one selected component. A left click reads the current selection
' and takes the first entry whose paper id passes a mod-4 filter. It then checks the database for
' count items, runs CPTCalc.Calc.CalcSingle and shows the result in a SingleCPTResultForm.
' SetInitState prepares the canvas for a new pick on Init and after each calculation, and a right
' click goes to ResetState through KeyPress.
Imports CadLib

Public Class SingleCPTCalcClass
    Inherits BaseComponet

    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Return True
    End Function

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.KeyPress(0)
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' The selection is refreshed first. If either array is Nothing, nothing was picked and the
        ' click does nothing.
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFid Is Nothing Then Exit Sub

        ' Only the first entry that passes the paper filter is calculated, because Exit For ends
        ' the loop after it.
        For i As Integer = 0 To CadObj.SelectFno.Length - 1
            Dim paperId As Integer = Func.LayerObjectClass.GetPaperIdByFno(CadObj.SelectFno(i))
            ' VB Mod keeps the sign, so a negative id goes on only when divisible by 4 (-8 kept,
            ' -5 gives -1 and is skipped). A non-negative id is skipped when the remainder is 1 (5
            ' skipped, 6 kept).
            If paperId < 0 Then
                If paperId Mod 4 = 0 Then

                Else Continue For
                End If
            Else
                If paperId Mod 4 <> 1 Then

                Else
                    Continue For
                End If
            
            End If
            Dim clsCalc As New CPTCalc.Calc
            clsCalc.Init(Me.CadObj, PubModule.g_db)
            Dim result As New Collection
            Dim vName As New Collection
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(CadObj.SelectFno(i), CadObj.SelectFid(i), rec)
            '零墙不做计算
            If rec.type = 0 Then
                MsgBox("零墙不计算")
                CadObj.ClearSelected(True)
                ' Exit Sub rather than Continue For, so the other selected entries are not tried.
                Exit Sub
            End If
            If IsHaveCount(rec.type) = False Then
                MsgBox("该构件没有计算项目")
                CadObj.ClearSelected(True)
                Exit Sub
            End If
            clsCalc.CalcSingle(CadObj.SelectFno(i), CadObj.SelectFid(i), CadObj.CurPaper, result)
            Dim frmcalcresult As New SingleCPTResultForm
            frmcalcresult.Result = result
            frmcalcresult.Show()
            ' Resets the tool so the next click starts a fresh selection while the result form
            ' stays open.
            SetInitState()
            Exit For
           

        Next
    End Sub


    ''' <summary>
    ''' Returns True only when the query succeeds and finds at least one detail row with a non-empty
    ''' countitem. A negative type looks up details directly by its absolute value (type -12 uses
    ''' pid 12). Other types go through ins_cpt_item by id and join on pub_id.
    ''' </summary>
    Private Function IsHaveCount(ByVal type As Integer) As Boolean
        If type < 0 Then
            Dim ds As DataSet = Nothing
            Dim sql As String = "select * from pub_cpt_item_detail  where pid=? and countitem<>''"
            ' Clearing drops any parameters left on g_db by earlier queries.
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(Math.Abs(type), Nothing, Nothing, Nothing)
            If PubModule.g_db.QueryInterfacePara(sql, ds, "") = False Then

                Return False
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Return False
            End If
            Return True
        End If
        Dim ds1 As DataSet = Nothing
        Dim str As String = "select * from pub_cpt_item_detail a ,ins_cpt_item b where b.id=? and b.pub_id=a.pid and a.countitem<>''"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
        If PubModule.g_db.QueryInterfacePara(str, ds1, "") = False Then

            Return False
        End If
        If ds1.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub


    Private Sub SetInitState()
        Dim layerfrom As Integer() = Nothing
        ' Gets the fno list for the current paper's layerfrom value and passes it to SetTool with
        ' the default tool.
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(Me.CadObj.CurPaper), layerfrom)
        CadObj.SetTool(ToolInfo.Default, layerfrom, True)
        CadObj.SetCursor(CursorType.Default)
        CadObj.SetTipInfo(TipType.Help, "请选择构件", "")
        CadObj.Repaint(1)
        CadObj.ResetTracePS()
        ' Clearing the selection last leaves no stale pick for the next LeftClick.
        CadObj.ClearSelected(True)
    End Sub
End Class
