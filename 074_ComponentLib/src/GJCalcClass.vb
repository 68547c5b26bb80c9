' Sets up a component selection tool in the CAD view. Init calls SetInitState, which gets the fnos
' for the current paper through Func.PaperClass and passes them to CadObj.SetTool. It then sets
' the cursor and the prompt, repaints, and clears any trace and selection. Left click and text
' entry do nothing, and Delete always reports success. Right click goes through KeyPress, which
' calls ResetState.
Imports System.Data
Imports CadLib.CadDataTypeDef
Imports Func
Public Class GJCalcClass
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

        KeyPress(0)
    End Sub
    ''' <summary>
    ''' 单击左键响应
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="ret">返回是否有响应</param>
    ''' <remarks></remarks>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
    End Sub
    ''' <summary>
    ''' A negative type is treated as a negated pub_cpt_item_detail pid; otherwise it is an
    ''' ins_cpt_item id that is joined to its pub_id. Returns True only when the query succeeds and
    ''' at least one detail row has a non-empty countitem.
    ''' </summary>
    Private Function IsHaveCount(ByVal type As Integer) As Boolean
        If type < 0 Then
            Dim sqlstr_cpt As String
            Dim ds_cpt As DataSet
            sqlstr_cpt = "select * from pub_cpt_item_detail  where pid=? and countitem<>''"
            ds_cpt = Nothing
            g_db.SqlParameters.Clear()
            ' For example, type -5 queries pid 5.
            g_db.SqlParameters.Add(Math.Abs(type))
            If g_db.QueryInterfacePara(sqlstr_cpt, ds_cpt) = False Then
                Return False
            ElseIf ds_cpt.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        Else

            Dim sqlstr_cpt As String
            Dim ds_cpt As DataSet
            sqlstr_cpt = "select * from pub_cpt_item_detail a ,ins_cpt_item b where b.id=? and b.pub_id=a.pid and a.countitem<>''"
            ds_cpt = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(type)
            If g_db.QueryInterfacePara(sqlstr_cpt, ds_cpt) = False Then
                Return False
            ElseIf ds_cpt.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End If

    End Function
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        ' selectfno starts as Nothing and is passed in to receive the fnos found for the paper's
        ' layer source.
        Dim selectfno() As Integer = Nothing
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), selectfno)
        CadObj.SetTool(0, selectfno)

        CadObj.SetCursor(2)
        CadObj.SetTipInfo(1, "请选择构件")
        CadObj.Repaint(1)
        CadObj.ResetTracePS()
        CadObj.ClearSelected()
    End Sub
End Class
