' Lets the user pick components and attach or update a ceiling-height condition on each. LeftClick
' builds a selection against the layers set by SetInitState. RightClick opens ShowDDTZClass for
' the first picked record, then for every filtered fid ComHeightAdjust stores new parameter and
' item rows via EditCptParam, repoints the record's status and toggles the pen code's parity by
' IsProper. IsProper and DDGD are shared fields read after the dialog closes, and each confirmed
' or cancelled dialog returns the tool to SetInitState.
Imports CadLib

Public Class DDTZClass
    Inherits BaseComponet
    ''' <summary>
    ''' Read after the dialog returns: 1 routes colouring to ReSetComColor, any other value to
    ''' SetComColor.
    ''' </summary>
    Public Shared IsProper As Integer = 0                      '0是不适当，1为适当
    Public Shared DDGD As String = ""                           '吊顶高度

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim ComFno As Integer
        Dim ComFid As Integer
        Dim tmpFids As Integer()
        Dim DDTZDlg As ShowDDTZClass
        ' With no layer list or no picked fid, KeyPress(0) resets the tool instead of opening the
        ' dialog.
        If SetToolClass.SelectFnos Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing OrElse CadObj.SelectFid.Length <= 0 Then
            KeyPress(0)
            Exit Sub
        End If
        tmpFids = Nothing
        Call FilterFid(CadObj.SelectFid, tmpFids)
        Dim recObj As New GraphyRec
        ' Only the first filtered record supplies the type and status shown in the dialog; all
        ' filtered fids then receive the same values.
        CadObj.GetRecByfid(SetToolClass.SelectFnos(0), tmpFids(0), recObj)
        DDTZDlg = New ShowDDTZClass
        If Not DDTZDlg.ShowDDTZCDlg(recObj.type, recObj.status) Then
            SetInitState()
            Exit Sub
        End If
        ComFno = SetToolClass.SelectFnos(0)
        ComFid = SetToolClass.SelectFnos(SetToolClass.SelectFnos.Length - 1)
        If IsProper = 1 Then
            '防止选择时按s键
            Call CadObj.NewStep()
            Dim i As Integer
            For i = 0 To tmpFids.Length - 1
                ComHeightAdjust(IsProper, DDGD, ComFno, tmpFids(i))
                Call ReSetComColor(ComFid, tmpFids(i))
            Next
        Else
            Call CadObj.NewStep()
            Dim i As Integer
            For i = 0 To tmpFids.Length - 1
                ComHeightAdjust(IsProper, DDGD, ComFno, tmpFids(i))
                Call SetComColor(ComFid, tmpFids(i))
            Next
        End If
        CadObj.Repaint(1)
        SetInitState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If SetToolClass.SelectFnos IsNot Nothing AndAlso CadObj.SelectFno Is Nothing Then
            SetInitState()
        End If
        CadObj.GetSelectedObj()
        If CadObj.SelectFno Is Nothing Then
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing Then
            Exit Sub
        End If
        Call SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)
        CadObj.SetTool(0, SetToolClass.SelectFnos, True)
        CadObj.SetCursor(2)
        Call SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
        Call CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Chr(key) = "s" Or Chr(key) = "S" Then
            SetToolClass.IsSameCPT = True
            Exit Sub
        End If
        ' Key 0 is what RightClick sends when nothing is selected, so it resets just like Esc
        ' (27).
        If key = 27 Or key = 0 Then
            ResetState()
        End If
    End Sub

    Private Sub SetInitState()
        Dim fnos(3) As Integer
        fnos(0) = GetRealCNO(TCNO)
        fnos(1) = GetRealCNO(TFCNO)
        fnos(2) = GetRealCNO(DecorateClass.ZSFCNO)
        fnos(3) = GetRealCNO(DecorateClass.ZSLABCNO)
        If fnos Is Nothing Then
            CadObj.SetTool(0, Nothing, True)
        Else
            CadObj.SetTool(0, fnos, True)
        End If
        CadObj.ClearSelected(True)
        Call CadObj.SetTipInfo(1, "请选择要调整的内墙面", "")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        CadObj.SetCursor(2)
        Call SetToolClass.InitParam()

    End Sub

    Private Sub ComHeightAdjust(ByVal properFlag As Integer, ByVal TQD As String, ByVal fno As Integer, ByVal fid As Integer)
        Dim cpt As GraphicsBlock
        Dim recObj As New GraphyRec
        cpt = CadObj.GetObjValue(fno, fid, recObj)
        If cpt Is Nothing Then
            Exit Sub
        End If

        '新增一组条件
        recObj.status = EditCptParam(recObj.status, properFlag, TQD)
        Call EditGraphy(cpt, fno, fid, recObj)
    End Sub

    Private Function EditCptParam(ByVal OldStatus As Integer, ByVal Isproepr As Integer, ByVal DDGD As String) As Integer
        Dim RetStatus As Integer
        Dim tmplay_cpt_itemIds(3) As Integer
        Dim lay_cpt_ItemNextId As Integer
        ' The first three ids of the old item are copied into the new item; the fourth names the
        ' parameter set whose triples are loaded next.
        Call Func.LayParamClass.Getlay_cpt_itemIds(OldStatus, tmplay_cpt_itemIds(0), tmplay_cpt_itemIds(1), tmplay_cpt_itemIds(2), tmplay_cpt_itemIds(3))
        lay_cpt_ItemNextId = Func.LayParamClass.GetLay_cpt_itemNextId()
        '新增吊顶条件，
        Dim Paramids As String() = Nothing
        Call Func.LayParamClass.GetLayParam(tmplay_cpt_itemIds(3), Paramids)
        Dim lay_ParamNextId As Integer
        lay_ParamNextId = Func.LayParamClass.GetLay_ParamNextId()
        ' Paramids is a flat list of triples (flag, label, value); with none stored, a single
        ' triple is built.
        If Paramids Is Nothing Then
            ReDim Paramids(2)
            Paramids(0) = CStr(Isproepr)
            Paramids(1) = "吊顶高度(mm)"
            Paramids(2) = DDGD
        Else
            '检测是否已经存在吊顶条件
            Dim i As Integer
            For i = 0 To Paramids.Length - 1 Step 3
                If Paramids(i + 1) = "吊顶高度(mm)" Then
                    Paramids(i) = CStr(IsProper)
                    Paramids(i + 1) = Paramids(i + 1)
                    Paramids(i + 2) = DDGD
                    Exit For
                End If
            Next
            ' If no label matched, the loop leaves i at the first index past the end, e.g. 3
            ' entries give i = 3, so ReDim Preserve to index 5 appends one triple in slots 3 to 5.
            If i >= Paramids.Length Then
                ReDim Preserve Paramids(i + 2)
                Paramids(i) = CStr(Isproepr)
                Paramids(i + 1) = "吊顶高度(mm)"
                Paramids(i + 2) = DDGD
            End If
        End If
        ' A new parameter row and a new item row are inserted on every call, using ids fetched
        ' before either insert; the item id becomes the record's status.
        Call Func.LayParamClass.Insertlay_Param(lay_ParamNextId, Paramids)
        Call Func.LayParamClass.Insertlay_cpt_item(lay_cpt_ItemNextId, tmplay_cpt_itemIds(0), tmplay_cpt_itemIds(1), tmplay_cpt_itemIds(2), lay_ParamNextId)

        RetStatus = lay_cpt_ItemNextId
        Return RetStatus
    End Function

    Private Sub SetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim recObj As GraphicsBlock
        recObj = CadObj.GetObjValue(fno, fid)
        If recObj Is Nothing Then
            Exit Sub
        End If

        '如果扣减规则已经是打勾状态则不做任何操作退出
        If 0 = recObj.PenCode Mod 2 Then
            Exit Sub
        End If
        CadObj.SetGraphyColor(fno, fid, recObj.PenCode + 1)
    End Sub

    Private Sub ReSetComColor(ByVal fno As Integer, ByVal fid As Integer)
        Dim recObj As GraphicsBlock
        recObj = CadObj.GetObjValue(fno, fid)
        If recObj Is Nothing Then
            Exit Sub
        End If

        '如果扣减规则已经是未勾状态则不做任何操作退出
        If 1 = recObj.PenCode Mod 2 Then
            Exit Sub
        End If
        CadObj.SetGraphyColor(fno, fid, recObj.PenCode - 1)
    End Sub

End Class
