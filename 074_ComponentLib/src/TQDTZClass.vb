' Interactive tool that picks components with left clicks and, on a right click, rewrites the
' parameter set behind each selected element's status. Left clicks build the selection into
' SetToolClass.SelectFnos and CadObj's selection. The right click reads the first element's
' record, lets ShowTQDTZClass decide whether to go on, and then gives every filtered element a new
' status pointing at a fresh parameter row built from the shared IsPropers, ParamNames and
' ParamValues arrays. Escape and KeyPress(0) return to the reset state, and SetInitState restores
' layers, prompt and cursor after each edit or cancel.
Imports System.Windows.Forms

Public Class TQDTZClass
    Inherits BaseComponet
    ' InitTool -----------
    Public Overrides Sub Init()
        '设置初始化状态
        SetInitState()
        Return
    End Sub
    '参数值
    Public Shared ParamNames() As String = Nothing
    Public Shared ParamValues() As String = Nothing
    Public Shared IsPropers() As Integer

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    '<-------------------------------------------菜单弹出框
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim j As Integer
        ' With no earlier left-click selection, or nothing selected in CadObj now, the right click
        ' only resets the tool through KeyPress(0).
        If SetToolClass.SelectFnos Is Nothing Then
            KeyPress(0)
            Return
        End If
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then
            KeyPress(0)
            Return
        End If
        Dim Orifnos1() As Integer = Nothing
        ' FilterFid narrows the selected ids into Orifnos1. The first of them, on the first
        ' selected layer, supplies the type and status that decide what the dialog offers.
        FilterFid(CadObj.SelectFid, Orifnos1)
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(SetToolClass.SelectFnos(0), Orifnos1(0), rec)
        Dim theType As Integer
        theType = rec.type
        Dim theStatus As Integer
        theStatus = rec.status
        '调用判断TQDTZ构件的选择项
        Dim TongSelect As New ShowTQDTZClass
        If Not TongSelect.ShowTQDTZCDlg(theType, theStatus) Then '如果进行操作选择时不选择任意选项,亦即选择窗口被关闭
            SetInitState()
            Return
        End If
        ' All edits below go to fno1, the first selected layer, even when several layers were
        ' picked.
        Dim fno1 As Integer = SetToolClass.SelectFnos(0)
        Dim fno2 As Integer = SetToolClass.SelectFnos(SetToolClass.SelectFnos.Length - 1)
        Dim layerNo As Integer = Func.LayerObjectClass.GetFNO(fno2)
        If layerNo = GirderClass.MSCNO Or layerNo = DrawJCLClass.JCLMSCNO Then
            fno2 = fno2 - 1
        End If

        ' Called once, before any element is edited.
        CadObj.NewStep()


        '--修改砼强度的参数,不用动态数组方式
        For j = 0 To Orifnos1.Length - 1
            'set new comparam
            ComHeightAdjust(IsPropers, ParamNames, ParamValues, fno1, Orifnos1(j))
        Next


        CadObj.Repaint(1)
        ' Going back to the initial state clears the selection, so the next edit needs a fresh
        ' left click.
        SetInitState()
        Return
    End Sub


    '<-------------------------------------------鼠标左击时选择构件
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' A leftover SelectFnos with no live CadObj selection means the previous pick is gone, so
        ' the tool restarts before picking again.
        If SetToolClass.SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
            SetInitState()
        End If
        CadObj.GetSelectedObj() '得到所选择的构件及其杆件
        If CadObj.SelectFno Is Nothing Then
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing Then
            Exit Sub
        End If
        SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)  '将所选择构件之各单元的构件号依据其图层置入到SelectFnos数组中
        CadObj.SetTool(CadLib.ToolInfo.None, SetToolClass.SelectFnos, True) ' 将图层载入，以便将其显示出来
        CadObj.SetCursor(CadLib.CursorType.SELLINE)  '设置鼠标形状的
        SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)   ' 因为只选择了1个，故相同名称的构件置上CadObj.Select属性
        CadObj.Repaint(1)  ' 重画所有区域
        Return
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' S only sets the same-name flag and leaves the selection alone. Key 0 is how the tool
        ' resets itself from code, as RightClick does.
        If "s"c = Chr(key) Or "S"c = Chr(key) Then
            SetToolClass.IsSameCPT = True
            Return
        End If
        If key = Keys.Escape Or key = 0 Then
            '回到初始化状态
            ResetState()
            Return
        End If
    End Sub
    '设置初始化状态
    Private Sub SetInitState()
        Dim fnos() As Integer = Nothing
        ' The tool is limited to the layers reached from the current paper. When none are found,
        ' it is set with no layers.
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(CadLib.ToolInfo.None, Nothing, True)
        Else
            CadObj.SetTool(CadLib.ToolInfo.None, fnos, True)
        End If
        CadObj.ClearSelected(True)  '清除所选择的构件
        CadObj.SetTipInfo(CadLib.TipType.NORMAL, "请选择要调整砼强度的构件", "")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetCursor(CadLib.CursorType.SELLINE)
        SetToolClass.InitParam()
        Return
    End Sub

    '改变构件高度
    Private Sub ComHeightAdjust(ByVal Ispropers() As Integer, ByVal paramNames() As String, ByVal ParamValues() As String, ByVal fno As Integer, ByVal fid As Integer)
        Dim rec As New CadLib.GraphyRec
        ' GetObjValue fills rec with the element's record. An id with no graphics block is skipped
        ' and nothing changes.
        Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If blk Is Nothing Then Exit Sub
        '改为COMPARAM
        rec.status = EditCptParam(rec.status, Ispropers, paramNames, ParamValues)
        EditGraphy(blk, fno, fid, rec) ' 改变构件内容,置修改标志IsChanged
        Return

    End Sub

    '修改构件参数EditCptParam
    Private Function EditCptParam(ByVal OldStatus As Integer, ByVal Propers() As Integer, _
                                  ByVal ParamNames() As String, ByVal ParamValues() As String) As Integer
        Dim newStatus As Integer
        Dim item, datatype, proper, param As Integer
        '读取CptParam
        item = 0
        datatype = 0
        proper = 0
        param = 0
        '注意datatype新建时设置
        Func.LayParamClass.Getlay_cpt_itemIds(OldStatus, item, datatype, proper, param)
        ' A replacement status is built instead of editing the old one. Item, datatype and proper
        ' ids carry over from OldStatus, while the status and param ids come from the next-id
        ' getters, so the old rows stay as they were.
        newStatus = Func.LayParamClass.GetLay_cpt_itemNextId
        '保存Comparam
        Dim ComParams() As String = Nothing
        Func.LayParamClass.GetLayParam(param, ComParams)
        '新建ParamId
        param = Func.LayParamClass.GetLay_ParamNextId
        ' Three slots per property, in the order flag, name, value. For example, two properties
        ' give indices 0 to 5, and property 1 fills slots 3, 4 and 5.
        ReDim ComParams(Propers.Length * 3 - 1)
        Dim i As Integer
        '设置新的ComParam
        For i = 0 To Propers.Length - 1
            ' The integer flag goes into the string array through implicit conversion, so 1 is
            ' stored as "1".
            ComParams(i * 3) = Propers(i)
            ComParams(i * 3 + 1) = ParamNames(i)
            ComParams(i * 3 + 2) = ParamValues(i)
        Next
        '插入参数
        Func.LayParamClass.Insertlay_Param(param, ComParams)
        '插入新的Statu状态
        Func.LayParamClass.Insertlay_cpt_item(newStatus, item, datatype, proper, param)
        Return newStatus

    End Function

    '改变构件颜色
    Private Sub SetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If blk Is Nothing Then Exit Sub
        '如果是选中色则退出
        If 0 = blk.PenCode Mod 2 Then
            Exit Sub
        End If
        CadObj.SetGraphyColor(fno, fid, blk.PenCode + 1)
        Return

    End Sub

    Private Sub ReSetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If blk Is Nothing Then Exit Sub
        '如果是未选中则退出
        If 1 = blk.PenCode Mod 2 Then
            Exit Sub
        End If
        CadObj.SetGraphyColor(fno, fid, blk.PenCode - 1)
        Return

    End Sub

 End Class
