' Opens, refreshes and closes a 3D view of the project's building components, either for an
' ordinary building through a ViewComponent dialog or for a continuous building through a
' CPT3DViewClass calculator. Enter3D must run before any view is shown, and Exit3D tears down the
' viewer, dialog, calculator and double-click handler in the reverse order. While in 3D, edits are
' recorded through setReShowData into pending arrays, and ReShow3D replays them and then empties
' the arrays. GetfloorBG turns a floor number into a base elevation from the prj_floor table so
' the viewer's Y axis starts at that floor.
Imports System.Windows.Forms
Imports System.Data
Imports SqlDB.DbClass
Imports Cad3DLib
Imports CPT3D.CPT3DViewClass
Imports Func.EntLib
Imports Func.LayerObjectClass
Imports Func.PaperClass

Public Class CPT3DClass
    Public floornum As Integer = 1                  '当前操作楼层号
    ''' <summary>
    ''' Distinct component class codes edited since the last ReShow3D; no value appears twice.
    ''' </summary>
    Private ReCnos() As Integer = Nothing           '增删构件3D模型数组
    ''' <summary>
    ''' Edited component ids since the last ReShow3D; every call appends, so duplicates are kept.
    ''' </summary>
    Private ReShowFids() As Integer = Nothing       '增删构件ID号数组
    ''' <summary>
    ''' Parallel to AreaReShowFids: the same index pairs a layer code with an id for
    ''' continuous-building edits.
    ''' </summary>
    Private AreaReFnos() As Integer = Nothing
    Private AreaReShowFids() As Integer = Nothing
    ''' <summary>
    ''' Ids shown by the last CPT3DAreaView; while it is Nothing, IsReDarw is False and
    ''' continuous-building edits are not recorded.
    ''' </summary>
    Private AreaShowFids() As Integer = Nothing
    Private dlg As ViewComponent
    Private ObjCalc As CPT3DViewClass
    Private EditFno As Integer
    ''' <summary>
    ''' Shared by all instances. It is reset in Enter3D, so the centre used after Show3D comes only
    ''' from bounds gathered after that reset.
    ''' </summary>
    Public Shared AllMbr As New CadLib.MBRVar


    '获得是否在3D状态
    Public ReadOnly Property in3D() As Boolean
        Get
            in3D = in3DState
        End Get
    End Property

    '初始化3D显示环境
    Public Sub Init3D(ByRef theCadObj As CadLib.CadCore, ByRef dbData As SqlDB.DbClass)
        CadObj = theCadObj                  '将cadcore对象设置为父对象CadObj
        g_db = dbData                       '将dbClass对象设置为父对象g_db
    End Sub

    '进入3D显示状态
    Public Sub Enter3D()
        ' Re-entering replaces the existing viewer instead of stacking a second one; only a first
        ' entry closes the 2D drawing panels.
        If in3DState Then
            Cad3D.Close()
            Cad3D = Nothing
        Else
            CadObj.ClosePanel()     '关闭当前所有绘图画面
        End If
        Cad3D = New Core3D
        AddHandler Cad3D.ComponentLeftDoubleClick, AddressOf ComponentLeftDoubleClick
        Cad3D.Init(CadObj, CadObj.PanelDraw, CadObj.proc3D.projPath)
        Cad3D.editFids = CadObj.proc3D.editFids
        in3DState = True
        ' The cache is cleared on one entry only, then the flag is dropped.
        If isClear Then
            Cad3D.ClearCache()
            isClear = False
        End If
        AllMbr = New CadLib.MBRVar
    End Sub


    '退出3D显示状态
    Public Sub Exit3D()
        ' The dialog and calculator go first, then the viewer and its handler, and the 2D panel is
        ' rebound last. Clearing AreaShowFids stops later area edits from being recorded.
        If Not in3DState Then Exit Sub
        If Not dlg Is Nothing Then
            dlg.Close()
            dlg.ExitShow3D()
            dlg = Nothing
        End If
        If Not ObjCalc Is Nothing Then
            ObjCalc = Nothing
        End If

        Cad3D.Close()
        RemoveHandler Cad3D.ComponentLeftDoubleClick, AddressOf ComponentLeftDoubleClick

        Cad3D = Nothing
        in3DState = False
        CadObj.BindPanel()  '调整cad对象到当前处理CAD窗口
        AreaShowFids = Nothing
    End Sub

    '是否显示坐标辅助线
    Public Sub SetAxes()
        If Not in3DState Then Exit Sub
        Cad3D.axesShow = Not Cad3D.axesShow
    End Sub

    '按Esc想退出3D显示状态
    Public Function EscExit3D() As Boolean
        ' The question is asked even outside 3D, but the result is True only when the user answers
        ' Yes and a 3D view is open.
        If MsgBox("是否退出3D模式", MsgBoxStyle.YesNo) = MsgBoxResult.Yes AndAlso in3DState Then
            Exit3D()
            Return True
        Else
            Return False
        End If
    End Function

    '建筑构件左键双击事件
    Private Sub ComponentLeftDoubleClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If in3DState Then
            Cad3D.Pick(X, Y)        '构件选择
            Cad3D.Render()          '构件重绘重画
        End If
    End Sub

#Region "普通楼栋"
    Public Function CPT3DView() As Boolean
        ' On Cancel the previous dialog is put back, so an open view keeps its dialog for ReShow3D
        ' and Exit3D.
        Dim prevDlg As ViewComponent = dlg
        dlg = New ViewComponent
        dlg.floornum = floornum
        If dlg.ShowDialog = DialogResult.Cancel Then
            dlg = prevDlg
            Return False
        Else
            Dim objIniProper As New Func.Init
            objIniProper.InitProperData(False)
            ' An error is only shown in a message box, and the result is still True; the property
            ' data from InitProperData is cleared either way.
            Try
                Enter3D()
                dlg.Show3D()
                ' Stays 1 unless GetMinfloor overwrites it through its ByRef argument.
                Dim minFl As Integer = 1        '前端返回底层
                dlg.GetMinfloor(minFl)
                Cad3D.SetBaseAxesY(GetfloorBG(minFl))
                Cad3D.SetCentre((CPT3DClass.AllMbr.XMax + CPT3DClass.AllMbr.XMin) * 0.5, (CPT3DClass.AllMbr.YMax + CPT3DClass.AllMbr.YMin) * 0.5)
                Cad3D.Render()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                objIniProper.ClearProperData()      '楼书添加变量清空
            End Try
        End If
        Return True
    End Function

    Public Sub DeleteGJ(ByVal fno As Integer, ByVal fid As Integer)  '删除构件
        If Not in3DState Then Exit Sub

        ' Elements are deleted from the viewer only when the class code that GetFNO derives from
        ' fno is in this list.
        Dim Apts() As Integer = {101, 201, 301, 401, 404, 501, 308, 604, 601, 701, 703, 705, 801, 805, 807, 809, 813, 815, 817, 708, 827, 822, 819, 824, 833}
        Dim tfno As Integer = Func.LayerObjectClass.GetFNO(fno)
        Dim found As Boolean = False
        Dim it As Integer
        For Each it In Apts
            If it = tfno Then
                found = True
                Exit For
            End If
        Next
        If found Then
            Cad3D.DeleteElement(fno, fid)
        End If
    End Sub

    '增删构件数组赋值
    Public Sub setReShowData(ByVal fno As Integer, ByVal fid As Integer)
        If Not in3DState Then Exit Sub

        ' Unlike DeleteGJ's list, this one contains 0, but FilterReShowData ignores 0. In ordinary
        ' mode the arrays are passed to the dialog even when no code matched.
        Dim Apts() As Integer = {0, 101, 201, 301, 308, 401, 501, 601, 604, 701, 703, 705, 801, 805, 807, 809, 813, 815, 817, 708, 827, 822, 819, 824, 833, 404}
        Dim it As Integer
        If Not dlg Is Nothing Then  '普通楼栋
            Dim tfno As Integer = Func.LayerObjectClass.GetFNO(fno)
            For Each it In Apts
                If it = tfno Then   '构成纯在建筑构件
                    FilterReShowData(it, fid)
                    Exit For
                End If
            Next
            dlg.setReShowData(ReCnos, ReShowFids)
        Else  '连续楼
            If IsReDarw(fid) Then FilterReShowDataForArea(fno, fid)
        End If
    End Sub

    '计算增删构件数组
    Public Sub FilterReShowData(ByVal cno As Integer, ByVal fid As Integer)
        ' Zero for either value means nothing to record.
        If cno = 0 Or fid = 0 Then Exit Sub
        Dim il As Integer
        Dim flg As Boolean = True
        If ReCnos Is Nothing Then
            ReDim ReCnos(0)
        Else
            flg = True
            il = 0
            ' flg stays True only if cno is absent. Then il is 0, and the array grows by one. For
            ' example, {101} plus 201 gives {101, 201}, while 101 again leaves it unchanged.
            For Each it As Integer In ReCnos
                If cno = it Then
                    flg = False
                    il = il + 1
                End If
            Next
            If flg AndAlso il < ReCnos.Length Then ReDim Preserve ReCnos(ReCnos.Length)
        End If
        If flg Then ReCnos(ReCnos.Length - 1) = cno
        flg = False
        ' The id is always appended, even when its class code was already listed.
        If ReShowFids Is Nothing Then
            ReDim ReShowFids(0)
        Else
            ReDim Preserve ReShowFids(ReShowFids.Length)
        End If
        ReShowFids(ReShowFids.Length - 1) = fid
    End Sub


    '连续楼
    Public Sub FilterReShowDataForArea(ByVal fno As Integer, ByVal fid As Integer)
        ' Both arrays grow together after this guard, so their lengths always match.
        If fno = 0 Or fid = 0 Then Exit Sub
        If AreaReFnos Is Nothing Then
            ReDim AreaReFnos(0)
        Else
            ReDim Preserve AreaReFnos(AreaReFnos.Length)
        End If
        AreaReFnos(AreaReFnos.Length - 1) = fno
        If AreaReShowFids Is Nothing Then
            ReDim AreaReShowFids(0)
        Else
            ReDim Preserve AreaReShowFids(AreaReShowFids.Length)
        End If
        AreaReShowFids(AreaReShowFids.Length - 1) = fid
    End Sub

    '重新显示 删除编辑过的构件 加入修改后的构件
    Public Sub ReShow3D()
        If Not in3DState Then Exit Sub
        ' An ordinary view is refreshed by its dialog. Otherwise a continuous view is recomputed
        ' from the recorded pairs. All four arrays are emptied whichever branch runs.
        If Not dlg Is Nothing Then
            Dim objIniProper As New Func.Init
            objIniProper.InitProperData(False)
            dlg.ReShow3D()
            objIniProper.ClearProperData()      '楼书添加变量清空
        ElseIf Not ObjCalc Is Nothing Then
            ObjCalc.AreaCPT3D(AreaReFnos, AreaReShowFids, floornum)
        End If
        ReCnos = Nothing        '重新置空
        ReShowFids = Nothing    '重新置空
        AreaReFnos = Nothing        '重新置空
        AreaReShowFids = Nothing    '重新置空
    End Sub

#End Region
    ''' <summary>
    ''' The parameter shadows the dlg field and is not stored, so Exit3D does not close this dialog.
    ''' </summary>
    Public Sub ProcFloorData(ByVal dlg As PaperViewComponent)
        Enter3D()
        dlg.Show3D()
        Cad3D.SetBaseAxesY(GetfloorBG(dlg.floornum))
        Cad3D.SetCentre((CPT3DClass.AllMbr.XMax + CPT3DClass.AllMbr.XMin) * 0.5, (CPT3DClass.AllMbr.YMax + CPT3DClass.AllMbr.YMin) * 0.5)
        Cad3D.Render()
    End Sub
#Region "连续楼"
    Public Sub CPT3DAreaView(ByVal fnos As Integer(), ByVal fids As Integer())
        Dim objIniProper As New Func.Init
        objIniProper.InitProperData(True)
        Enter3D()
        ObjCalc = New CPT3DViewClass
        ObjCalc.AreaCPT3D(fnos, fids, floornum)
        Cad3D.SetBaseAxesY(GetfloorBG(floornum))
        Cad3D.Render()
        ' Set after rendering; it turns on recording of later edits to these ids through IsReDarw.
        AreaShowFids = fids
    End Sub
    ''' <summary>
    ''' Returns 0 if the query fails or returns no rows. Otherwise it adds the row-height totals
    ''' below the requested floor to the floor-1 row's ldm_height times 1000. The Integer assignment
    ''' rounds that product.
    ''' </summary>
    Private Function GetfloorBG(ByVal floorNum As Integer) As Single
        Dim floorheight As Integer = 0
        Dim dsj As DataSet = Nothing
        Dim dFloorbg As Integer
        Dim sql As String = "select floorNum,floorheight,ldm_height from prj_floor"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, dsj, "得楼层标高出错") Then Return 0
        If dsj Is Nothing OrElse dsj.Tables(0).Rows.Count = 0 Then Return 0
        Dim i As Integer
        For i = 0 To dsj.Tables(0).Rows.Count - 1
            If CStr(dsj.Tables(0).Rows(i).Item(0)) = "1" Then
                dFloorbg = CDbl(dsj.Tables(0).Rows(i).Item(2)) * 1000  '层铺地高
                Exit For
            End If
        Next
        Dim curLayerFrom As Integer      'floorNum为-2  从-1到-2
        Dim curLayerTo As Integer
        ' For floor 3 and a row whose range runs from 1 to 5 with height 3000, the end 5 is not
        ' below 3 but the start 1 is, so 3000 × (3 − 1) = 6000 is added. A basement start is
        ' raised to 1 first.
        If floorNum > 0 Then       '正数楼层
            For i = 0 To dsj.Tables(0).Rows.Count - 1
                Dim curFloorNum As String = dsj.Tables(0).Rows(i).Item("floornum")
                curLayerFrom = Getlayerfrom(curFloorNum)
                curLayerTo = Getlayerto(curFloorNum)
                If curLayerTo > 0 Then      '普通楼层
                    If curLayerTo < floorNum Then
                        If curLayerFrom < 0 Then curLayerFrom = 1
                        floorheight = floorheight + CInt(dsj.Tables(0).Rows(i).Item("floorheight")) * (curLayerTo - curLayerFrom + 1)
                    ElseIf curLayerFrom < floorNum Then   '-1到-1 当前是-2层
                        If curLayerFrom < 0 Then curLayerFrom = 1
                        floorheight = floorheight + CInt(dsj.Tables(0).Rows(i).Item("floorheight")) * (floorNum - curLayerFrom)
                    End If
                End If
            Next
        Else                       '负数楼层
            ' Basement heights are added negatively. For floor −2 and a row from −2 to −1 with
            ' height 4000, the start is at least −2, so −4000 × (−1 + 2 + 1) = −8000 is added. An
            ' end above ground is clamped to −1.
            For i = 0 To dsj.Tables(0).Rows.Count - 1
                Dim curFloorNum As String = dsj.Tables(0).Rows(i).Item("floornum")
                curLayerFrom = Getlayerfrom(curFloorNum)
                curLayerTo = Getlayerto(curFloorNum)
                If curLayerFrom < 0 Then   '地下层
                    If curLayerFrom >= floorNum Then
                        If curLayerTo > 0 Then curLayerTo = -1
                        floorheight = floorheight + (-CInt(dsj.Tables(0).Rows(i).Item("floorheight"))) * (curLayerTo - curLayerFrom + 1)
                    ElseIf curLayerTo >= floorNum Then   '-2到-1 当前是-1 
                        If curLayerTo > 0 Then curLayerTo = -1
                        floorheight = floorheight + (-CInt(dsj.Tables(0).Rows(i).Item("floorheight"))) * (curLayerTo - floorNum + 1)
                    End If
                End If
            Next
        End If
        floorheight = floorheight + dFloorbg                        '加上层铺地标高
        dsj.Dispose()
        dsj = Nothing
        Return floorheight
    End Function


    Public Function GetCad3D() As Core3D
        ' Nothing after Exit3D.
        Return Cad3D
    End Function
#End Region
    Public Sub SetEditFloornumFromFno(ByVal txtfloor As String)
        ' Keeps only the start of the floor range that Getlayerfrom reads from the text.
        EditFloornum = Getlayerfrom(txtfloor)
    End Sub
    Public Sub SetPickRestrict(ByVal fno As Integer)
        EditFno = fno
        ' Selection is cleared and redrawn only when a viewer exists.
        If Not Cad3D Is Nothing Then
            Cad3D.ClearSelected()
            Cad3D.Render()
        End If
    End Sub
    Private Function IsReDarw(ByVal Fid As Integer) As Boolean
        Dim it As Integer = 0
        ' Linear search; False when no continuous view has been shown since the last exit.
        If AreaShowFids Is Nothing Then Return False
        For Each it In AreaShowFids
            If it = Fid Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
