' Implements the height-adjustment tool. A left click records the picked layers and component ids
' the same way the rename tool does. A right click passes the first layer, the filtered ids and a
' possibly adjusted last layer to ShowHeightClass's dialog, then repaints and resets.
Imports CadLib
Public Class ComHeightClass
    Inherits BaseComponet

    Public Overrides Sub Init()
        SetInitState()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With no recorded layers there is nothing to adjust, so the tool resets through
        ' KeyPress(0).
        If SetToolClass.SelectFnos Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        Dim SelectFids As Integer() = Nothing
        If CadObj.SelectFid IsNot Nothing AndAlso CadObj.SelectFid.Length > 0 Then
            FilterFid(CadObj.SelectFid, SelectFids) '' 过滤不相关
            Dim fno As Integer = SetToolClass.SelectFnos(0)
            ' The last recorded layer is passed as cno.
            Dim cno As Integer = SetToolClass.SelectFnos(SetToolClass.SelectFnos.Length - 1)
            Dim mscno As Integer = Func.LayerObjectClass.GetFNO(cno)
            ' If that layer's FNO matches GirderClass.MSCNO or DrawJCLClass.JCLMSCNO, the layer
            ' number drops by one, so layer 8 becomes 7.
            If mscno = GirderClass.MSCNO Or mscno = DrawJCLClass.JCLMSCNO Then cno -= 1
            Dim dlg As New ShowHeightClass
            ' When the dialog returns False, the tool resets without repainting.
            If dlg.ShowHeightDlg(CadObj, fno, SelectFids, cno) = False Then
                SetInitState()
                Exit Sub
            End If
            CadObj.Repaint()
            SetInitState()
        Else
            KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim Repaintflag As Integer = 2
        ' Leftover layers from an earlier pick with no current selection trigger a reset before
        ' the new pick.
        If SetToolClass.SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
            SetInitState()
        End If
        CadObj.GetSelectedObj()  '' 点击方式
        If CadObj.SelectFno Is Nothing Then Exit Sub
        If CadObj.SelectFid Is Nothing Then Exit Sub
        SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos) '' 设置点选时的Fnos数组
        CadObj.SetTool(0, SetToolClass.SelectFnos) '' 设置地主图层可选择
        CadObj.SetCursor(2) '' 设置光标形状
        SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos) '' 将选择的构件记录到proparam类中 

        CadObj.Repaint(Repaintflag) '' 刷新画面
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' S or s limits box selection to same-name components. Escape (27) or 0 resets.
        If Chr(key) = "s" Or Chr(key) = "S" Then
            SetToolClass.IsSameCPT = True
            Exit Sub
        End If
        If key = 27 Or key = 0 Then
            ResetState()
        End If
    End Sub
    Private Sub SetInitState()
        Dim fnos As Integer() = Nothing
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(0, Nothing)
        Else
            CadObj.SetTool(0, fnos)
        End If
        ' This tool clears the selection here, unlike the rename tool's SetInitState.
        CadObj.ClearSelected()
        CadObj.SetTipInfo(1, "请选择要调整高度的构件")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetCursor(2)
        SetToolClass.InitParam()
    End Sub
    Public Event Change(ByVal Fno As Integer, ByVal Fids As Integer())
End Class
