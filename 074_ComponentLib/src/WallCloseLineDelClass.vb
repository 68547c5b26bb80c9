' Two editing tools for the drawing. WallCloseLineDelClass works as soon as it is initialised. It
' finds the wall layer for the current paper and deletes each type -1 record there that shares no
' endpoint with another element on that layer or the next one, then repaints and resets.
' YinCangXianShiClass collects a selection with left clicks. On a right click it hands the
' selected layer and element sets to a YinCangXianShiDlg window and clears the selection.
Imports System.Windows.Forms
Imports System.Drawing

Public Class WallCloseLineDelClass
    Inherits BaseComponet
    ' InitTool -----------
    Public Overrides Sub Init()
        '设置初始化状态
        SetInitState()
        '重画
        CadObj.Repaint(1)
        '重置状态
        Me.KeyPress(0)
        Return
    End Sub

    '断开状态清除
    Public Overrides Sub Leave()
        '清除断开连接处的小三角
        DeleteTempDrawing()
        ' Temporary drawings are removed before the state is cleared, and the repaint shows both
        ' changes.
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key, not only Escape, resets this tool and redraws.
        ResetState()
        CadObj.Repaint(1)
    End Sub
    '删除墙闭合线
    Private Sub DeleWallCloseLine(ByVal fno As Integer)
        Dim fids() As Integer = Nothing
        Dim pt, pt1, pt2, pt3 As CadLib.PointDouble
        Dim isLink As Boolean
        ' Each type -1 element is tested on its own: it survives if any neighbour touches one of
        ' its endpoints, and otherwise it is deleted.
        CadObj.GetAllObjs(fno, fids)
        If fids Is Nothing Then Exit Sub
        For i As Integer = 0 To fids.Length - 1
            Dim rec As New CadLib.GraphyRec
            Dim blk As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fids(i), rec)
            ' Only type -1 records are candidates, and the type is checked before the block
            ' itself.
            If rec.type <> -1 Then
                Continue For
            End If
            If blk Is Nothing Then Continue For
            blk.GetBegEndPoint(pt1, pt2)
            isLink = False
            Dim mbr As New CadLib.MBRVar
            ' Neighbours are looked up only among objects found inside the candidate's bounding
            ' rectangle.
            Func.LayerObjectClass.GetMbrValue(blk, mbr)
            Dim fids2() As Integer = Nothing
            Func.LayerObjectClass.GetObjfidsBymbr(Me.CadObj, mbr, fno, fids2)
            If fids2 IsNot Nothing Then
                For j As Integer = 0 To fids2.Length - 1
                    ' The candidate itself and other type -1 records are skipped. So two such
                    ' lines touching only each other are both deleted unless the next layer links
                    ' them.
                    If fids2(j) <> fids(i) Then
                        ' Overwriting blk and rec here does not change the outer checks, because
                        ' pt1, pt2 and mbr were taken beforehand.
                        blk = CadObj.GetObjValue(fno, fids2(j), rec)
                        If rec.type = -1 Then
                            Continue For
                        End If
                        If blk Is Nothing Then Continue For

                        blk.GetBegEndPoint(pt, pt3)
                        ' Example: a candidate from (0,0) to (5,0) beside a wall from (5,0) to
                        ' (5,4) matches pt2 against pt, so it is kept.
                        If Func.ComponentMath.IsSamePoint(pt1, pt) Or Func.ComponentMath.IsSamePoint(pt1, pt3) Or _
                                   Func.ComponentMath.IsSamePoint(pt2, pt) Or Func.ComponentMath.IsSamePoint(pt2, pt3) Then
                            isLink = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If isLink Then Continue For
            fids2 = Nothing
            ' The layer numbered fno + 1 is searched with the same rectangle, and there every
            ' element counts, whatever its type.
            Func.LayerObjectClass.GetObjfidsBymbr(Me.CadObj, mbr, fno + 1, fids2)
            If fids2 IsNot Nothing Then
                For j As Integer = 0 To fids2.Length - 1
                    blk = CadObj.GetObjValue(fno + 1, fids2(j))
                    If blk Is Nothing Then Continue For
                    blk.GetBegEndPoint(pt, pt3)
                    If Func.ComponentMath.IsSamePoint(pt1, pt) Or Func.ComponentMath.IsSamePoint(pt1, pt3) Or _
                                   Func.ComponentMath.IsSamePoint(pt2, pt) Or Func.ComponentMath.IsSamePoint(pt2, pt3) Then
                        isLink = True
                        Exit For
                    End If
                Next
            End If
            If Not isLink Then
                ' Deleting inside the scan is fine for the loop, since fids was read once at the
                ' start and keeps the original list.
                Me.CadObj.DeleteObject(fno, fids(i))
            End If

        Next
    End Sub

 
    '设置初始化状态
    Private Sub SetInitState()
        '要设置工具，对墙面闭合线图层设置工具
        '得到所有需要的构件  paperNo  floorfrom CurPaper
        Dim toolfno As Integer
        Dim fno As Integer = 0
        Dim paperNo As Integer
        paperNo = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)
        ' GetPaperId with 3 gives the tool layer of this paper, and GetRealCNO with
        ' WallClass.QCNO1 maps it to the layer DeleWallCloseLine cleans.
        toolfno = Func.PaperClass.GetPaperId(3, paperNo) '设置工具图层
        fno = GetRealCNO(toolfno, WallClass.QCNO1) '设置实时要布置的构件图层
        DeleWallCloseLine(fno)
 

    End Sub

    Private Sub OffCom(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLen As Double, ByVal outPt As CadLib.PointDouble, ByVal Angle As Double)

    End Sub

    End Class
    Public Class YinCangXianShiClass
        Inherits BaseComponet
        Public fnos() As Integer = Nothing
        Public fids() As Integer = Nothing
        Public Overrides Sub Init()
            SetInitState()
        End Sub
        Public Overrides Sub KeyPress(ByVal key As Integer)
            ' Every key press, including the KeyPress(0) from RightClick, returns the tool to its
            ' reset state.
            ResetState()

        End Sub
	Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        '选择完设置模板
        If CadObj.SelectFno IsNot Nothing Then
            Dim YCXS As New YinCangXianShiDlg
            Dim selectFnosCol As Collection = Nothing
            '保存的是一串fnos, fids 的信息，保存进多个CnInfo里面, 保存在一个collection 里面
            Dim fids() As Integer = Nothing

            '从自己所选择的构件集 CadObj.SelectFno, CadObj.SelectFid 形成一组数据 selectFnosCol, fids
            AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, selectFnosCol, fids, False)

            ' The dialog gets the CAD object and the collected sets before Show. Show is modeless
            ' and returns at once, so the selection is cleared while the window stays open holding
            ' its own references.
            YCXS.CadObj = Me.CadObj
            YCXS.fids = fids
            YCXS.fnosCol = selectFnosCol
            YCXS.Show()
            '选择完之后,清除掉，
            CadObj.ClearSelected(True)

        Else
            ' Without a selection, the right click only resets the tool.
            KeyPress(0)
            Return
        End If

		End Sub


	Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' This follows the same flow as TQDTZClass.LeftClick: a leftover SelectFnos with no live
        ' selection restarts the tool before the new pick is read.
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

		End Sub

		Public Overrides Sub MouseMove(ByVal p As Point)
	
		End Sub

        Private Sub SetInitState()
        Dim fnos() As Integer = Nothing
        ' The tool is restricted to the current paper's layers, or to none when that lookup
        ' returns nothing, and any earlier selection is cleared.
        Func.PaperClass.GetFnosBylayerfrom(Func.PaperClass.Getlayerfrom(CadObj.CurPaper), fnos)
        If fnos Is Nothing Then
            CadObj.SetTool(CadLib.ToolInfo.None, Nothing, True)
        Else
            CadObj.SetTool(CadLib.ToolInfo.None, fnos, True)
        End If
        CadObj.ClearSelected(True)  '清除所选择的构件
        CadObj.SetTipInfo(CadLib.TipType.NORMAL, "请选择要隐藏的构件", "")
        CadObj.SetCursor(CadLib.CursorType.SELLINE)
        SetToolClass.InitParam()
        Return
    End Sub

End Class
