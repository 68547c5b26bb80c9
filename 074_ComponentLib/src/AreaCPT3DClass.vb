''' <summary>
''' Lets the user pick one drawn object and opens a 3D area view of it. Init puts the CAD control
''' into pick mode. A left click reads the selection and, only when both selection values are set,
''' prepares the shared CPT3D with the CAD object and database, shows the view and switches the
''' component mode to 3D. Right clicks and key presses reset the state.
''' </summary>
Public Class AreaCPT3DClass
    Inherits BaseComponet

    Public Shared CPT3D As CPT3D.CPT3DClass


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

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' Without both values, the click is ignored and pick mode stays active.
        If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFid Is Nothing Then Exit Sub
        CPT3D.Init3D(CadObj, g_db)
        CPT3D.CPT3DAreaView(CadObj.SelectFno, CadObj.SelectFid)

        ReckonObj.SetComponentMode(ComponentType.CAD3D)
        CadObj.SetTool(CadLib.ToolInfo.Null)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Private Sub SetInitState()
        ' Clearing the tool, trace points and selection keeps an earlier pick from carrying into
        ' the next left click.
        CadObj.SetTool(CadLib.ToolInfo.Null)
        CadObj.SetCursor(CadLib.CursorType.CTSelect)
        CadObj.SetTipInfo(CadLib.TipType.UserPick, "请选择构件")
        CadObj.ResetTracePS()
        CadObj.ClearSelected()
    End Sub

End Class
