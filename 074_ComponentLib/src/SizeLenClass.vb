' Provides a dimension tool with two modes, toggled by the space key. In style 1 the user clicks
' two points for a straight dimension, or presses A and gives three points for an arc. Moving the
' mouse then sets the offset, previewed through SetPs and DrawSizeLen, and a final click stores it
' with ApendSizeLen. The stored dimension is a graphic on RealSFno plus a length label on
' RealSFFno under one fid. In style 2 a left click reports the picked object's length in a message
' box. MouseFlag marks the offset-placing phase, and state chooses straight (0) or arc (1)
' geometry.
Imports System.Drawing
Imports CADLib
Imports Func
Public Class SizeLenClass
	Inherits BaseComponet
       ''' <summary>
       ''' Raw class numbers shared with other tools, which add the matching real layers to their
       ''' selection lists. RealSFno and RealSFFno are resolved from them once, when the instance is
       ''' created.
       ''' </summary>
       Public Shared SizeFno As Integer = 95
       Public Shared sizeFFno As Integer = 94
       Public RealSFno As Integer = GetRealCNO(SizeFno)
       Public RealSFFno As Integer = GetRealCNO(sizeFFno)
       Dim MouseFlag As Boolean = False
       ''' <summary>
       ''' towPs holds the two base points of a straight dimension and ArcPs the three traced points
       ''' of an arc. Init clears both.
       ''' </summary>
       Dim towPs(1) As PointDouble
       Dim ArcPs(2) As PointDouble
       Dim state As Integer = 0
       ''' <summary>
       ''' Style 1 draws dimensions and style 2 measures picked objects.
       ''' </summary>
       Dim style As Integer = 1
       Public Overrides Sub Init()
           InitLayer("尺寸标注")
           MouseFlag = False
           ReDim towPs(1)
           ReDim ArcPs(2)
           state = 0
           ' Init also runs on every space press, so switching mode discards any half-finished
           ' dimension.
           If style = 1 Then
               SetInitState()
           Else
               SetInitSQState()
           End If
       End Sub
       Public Overrides Sub KeyPress(ByVal key As Integer)
           ' Space toggles style and restarts through Init before any other key is considered.
           If Chr(key) = " "c Then
               If style = 1 Then
                   style = 2
               Else
                   style = 1
               End If
               Init()
               Exit Sub
           End If
           If CadObj.TraceReal Is Nothing = False Then
               ' 27 is Escape, and 0 is what RightClick sends, so both cancel and erase the
               ' preview.
               If key = 27 Or key = 0 Then
                   ResetState()
                   DeleteTempDrawing()
               ElseIf key = Asc("a") Or key = Asc("A") Then
                   ' A switches SetPs and LeftClick to arc geometry for this dimension.
                   ' SetInitState sets state back to 0.
                   state = 1
               ElseIf key = Asc("u") Or key = Asc("U") Then
                   If CadObj.TraceReal Is Nothing Then
                       Exit Sub
                   End If
                   ' U drops the last two traced points when more than two exist, by copying into
                   ' a shorter array: five points become three.
                   If CadObj.TraceReal.Length > 2 Then
                       Dim oldPs As PointDouble() = CadObj.TraceReal
                       ReDim CadObj.TraceReal(oldPs.Length - 1 - 2)
                       For i As Integer = 0 To oldPs.Length - 1 - 2
                           CadObj.TraceReal(i) = oldPs(i)
                       Next
                   End If
               End If
           Else
               ResetState()
               DeleteTempDrawing()
           End If
       End Sub

       Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
           KeyPress(0)
       End Sub

       Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
           If style = 1 Then
               If state = 0 Then
                   If MouseFlag = False Then
                       ' The trace grows by one point per click. On the second point both base
                       ' points are saved, the trace is cleared and MouseFlag starts the offset
                       ' phase, so the next trace point is the offset position.
                       If CadObj.TraceReal.Length = 1 Then '画线
                           towPs(0) = CadObj.TraceReal(0)
                           CadObj.SetStatusTip("下一点[画圆弧输入A]回车结束")
                       ElseIf CadObj.TraceReal.Length = 2 Then
                           towPs(1) = CadObj.TraceReal(1)
                           CadObj.ResetTracePS()
                           '设置当前工具栏(中间点亮)
                           CadObj.SetTool(ToolInfo.Temp, Nothing)
                           MouseFlag = True
                       End If
                   Else
                       ' A click in the offset phase builds, from TraceReal(0), the same block
                       ' MouseMove previewed. It stores the block, then returns the tool to its
                       ' start state.
                       CadObj.NewStep()
                       Dim bk As GraphicsBlock = Nothing
                       SetPs(CadObj.TraceReal(0), bk)
                       ApendSizeLen(bk)
                       MouseFlag = False
                       SetInitState()
                       CadObj.Repaint(1)

                   End If
               Else
                   If MouseFlag = False Then
                       ' Arc mode waits for three traced points. The first and third become the
                       ' tick ends used in SetPs.
                       If CadObj.TraceReal.Length = 3 Then
                           ArcPs(0) = CadObj.TraceReal(0)
                           ArcPs(1) = CadObj.TraceReal(1)
                           ArcPs(2) = CadObj.TraceReal(2)
                           CadObj.ResetTracePS()
                           '设置当前工具栏(中间点亮)
                           CadObj.SetTool(ToolInfo.Temp, Nothing)
                           MouseFlag = True
                       End If
                   Else
                       CadObj.NewStep()
                       Dim bk As GraphicsBlock = Nothing
                       SetPs(CadObj.TraceReal(0), bk)
                       ApendSizeLen(bk)
                       MouseFlag = False
                       SetInitState()
                       CadObj.Repaint(1)

                   End If
               End If

           ElseIf style = 2 Then
               ' Style 2 rejects text blocks, which have no length to calculate. Otherwise it
               ' shows the first selected object's length and clears the selection.
               CadObj.GetSelectedObj()
               If CadObj.SelectFno Is Nothing Then
                   Exit Sub
               End If
               Dim bk As GraphicsBlock
               Dim len As Double
               bk = CadObj.GetObjValue(CadObj.SelectFno(0), _
                                               CadObj.SelectFid(0))
               If TypeOf bk Is TextObjectBlock Then
                   MsgBox("文本图形计算不出长度")
                   CadObj.ClearSelected()
                   Exit Sub
               End If
               len = bk.CalcLen()
               MsgBox("该构件长度为: " & CTDbl(len), MsgBoxStyle.Information, "长度测量")
               CadObj.ClearSelected()
           End If
       End Sub
       Public Overrides Sub MouseMove(ByVal p As Point)
           ' Previews only during the offset phase, using the latest traced cursor position.
           If MouseFlag = False Then
               Exit Sub
           End If
           Dim bk As GraphicsBlock = Nothing
           SetPs(CadObj.TraceReal(0), bk)
           DrawSizeLen(bk)
       End Sub
       ''' <summary>
       ''' dis is the offset point's distance from the base line, and ang is EnsurEddyAngle plus 90.
       ''' Each base point is pushed dis along ang. With base points (0,0) and (1000,0) and a point
       ''' 300 from that line, the polyline runs base0, base0 moved 300, base1 moved 300, base1.
       ''' </summary>
       Private Sub SetPs(ByVal pt As PointDouble, ByRef Obj As GraphicsBlock)
           If state = 0 Then
               Dim ang As Double
               Dim dis As Double = GetPtToLine(towPs(0), towPs(1), pt)
               ang = EnsurEddyAngle(towPs(0), towPs(1), pt) + 90
               Dim lnPs(3) As PointDouble
               lnPs(0) = towPs(0)
               lnPs(1) = GetExtendPt(lnPs(0), ang, dis)
               lnPs(3) = towPs(1)
               lnPs(2) = GetExtendPt(lnPs(3), ang, dis)
               Obj = LayerObjectClass.ConstructGraphy(lnPs)
           Else
               ' The circle through the three points is found and the ticks start at the first and
               ' third points. The centre moves by the same offset, so the arc keeps its radius
               ' and angles and shifts with the ticks. The result is one UnionBlock of two
               ' two-point polylines and one arc.
               Dim C As PointDouble = New PointDouble()
               Dim R, Ang1, Ang2 As Double
               ThreeEnsureCircle(ArcPs(0), ArcPs(1), ArcPs(2), C, R, Ang1, Ang2)
               Dim dis As Double = GetPtToLine(ArcPs(0), ArcPs(2), pt)
               Dim ang As Double = EnsurEddyAngle(ArcPs(0), ArcPs(2), pt) + 90
               Dim lnPs(3) As PointDouble
               lnPs(0) = ArcPs(0)
               lnPs(1) = GetExtendPt(lnPs(0), ang, dis)
               lnPs(3) = ArcPs(2)
               lnPs(2) = GetExtendPt(lnPs(3), ang, dis)
               Dim polylines(1) As PolyLineBlock
               Dim arcs(0) As ArcBlock
               polylines(0) = LayerObjectClass.ConstructGraphy(lnPs(0), lnPs(1))
               polylines(1) = LayerObjectClass.ConstructGraphy(lnPs(2), lnPs(3))
               C = GetExtendPt(C, ang, dis)
               arcs(0) = LayerObjectClass.ConstructGraphy(C, R, Ang1, Ang2)
               Dim gu As New UnionBlock()
               If polylines Is Nothing = False Then
                   Dim i As Integer
                   For i = 0 To polylines.Length - 1
                       gu.data.Add(polylines(i))
                   Next
               End If
               If arcs Is Nothing = False Then
                   Dim i As Integer
                   For i = 0 To arcs.Length - 1
                       gu.data.Add(arcs(i))
                   Next
               End If
               Obj = gu
           End If
       End Sub

       Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
           CadObj.DeleteObject(fno, fid)
           ' The same fid is removed from the given layer and from the next layer number.
           CadObj.DeleteObject(fno + 1, fid)
           Return True
       End Function

       ''' <summary>
       ''' Draws the preview directly on CadObj.g in white and stores nothing. The straight case
       ''' converts the polyline points to screen coordinates in place, then writes the integer base
       ''' length midway along the segment between points 1 and 2.
       ''' </summary>
       Private Sub DrawSizeLen(ByVal obj As GraphicsBlock)
           If obj Is Nothing Then
               Exit Sub
           End If
           If TypeOf obj Is PolyLineBlock Then
               Dim R As Double
               Dim fr As Font
               Dim lnps() As PointDouble, i As Integer
               lnps = Nothing
               lnps = DirectCast(obj, PolyLineBlock).ps
               For i = 0 To lnps.Length - 1
                   lnps(i) = CadObj.RealToSrc(lnps(i))
               Next
               Dim points2() As Point = Nothing
               PsDblToPs(lnps, points2)
               CadObj.g.DrawLines(Pens.White, points2)
               R = CalcDistance(towPs(0), towPs(1))
               fr = New Font("arial", 10)
               CadObj.g.DrawString(CStr(CInt(R)), fr, Brushes.White, (lnps(2).X + lnps(1).X) / 2, (lnps(2).Y + lnps(1).Y) / 2)
               fr.Dispose()
           Else
               Dim ArcC As PointDouble = New PointDouble()
               Dim R As Double = 0, Ang2 As Double = 0, Ang3 As Double = 0
               Dim GSAng As Double
               Dim leng As Integer
               Dim fr As Font
               Dim i As Integer
               Dim j As Integer
               Dim ZBA As PointDouble
               Dim ps() As Point = Nothing

               Dim tmp As PointDouble() = Nothing
               Dim lnstmp As GraphicsBlock = Nothing
               ' UnionBlock.data is read from index 1. The two polylines give four points in tmp,
               ' so tmp(1) and tmp(2) are the offset tick ends where the label sits. The arc
               ' supplies centre, radius, and angles taken as 360 minus the stored values.
               For i = 1 To DirectCast(obj, UnionBlock).data.Count
                   lnstmp = DirectCast(DirectCast(obj, UnionBlock).data(i), GraphicsBlock)
                   If TypeOf lnstmp Is PolyLineBlock Then
                       If tmp Is Nothing Then
                           ReDim tmp(1)
                       Else
                           ReDim Preserve tmp(tmp.Length - 1 + 2)
                       End If
                       tmp(tmp.Length - 2) = DirectCast(lnstmp, PolyLineBlock).ps(0)
                       tmp(tmp.Length - 1) = DirectCast(lnstmp, PolyLineBlock).ps(1)
                   Else
                       ArcC = GetOriginPtByMbr(lnstmp.DblMbr)
                       R = GetRadiusByMbr(lnstmp.DblMbr)
                       Ang2 = 360 - DirectCast(lnstmp, ArcBlock).EndAng
                       Ang3 = 360 - DirectCast(lnstmp, ArcBlock).StartAng
                   End If
               Next
               GSAng = 0
               ' The sweep wraps past 360. With Ang2 300 and Ang3 30 the sweep is 30+360-300 = 90,
               ' so R 1000 gives CInt(2*pi*1000*90/360) = 1571.
               If Ang3 < Ang2 Then
                   GSAng = Ang3 + 360 - Ang2
               Else
                   GSAng = Ang3 - Ang2
               End If
               leng = CInt(Math.PI * R * 2 * GSAng / 360)
               '测量总长
               ZBA = GetExtendPt(ArcC, Ang2, R)
               ArcC = CadObj.RealToSrc(ArcC)
               ZBA = CadObj.RealToSrc(ZBA)
               R = CalcDistance(ZBA, ArcC)
               For j = 0 To tmp.Length - 1
                   tmp(j) = CadObj.RealToSrc(tmp(j))
               Next
               PsDblToPs(tmp, ps)
               CadObj.g.DrawLine(Pens.White, ps(0), ps(1))
               CadObj.g.DrawLine(Pens.White, ps(2), ps(3))
               DrawArc(ArcC, R, Ang2, Ang3, CadObj)
               fr = New Font("arial", 10)
               CadObj.g.DrawString(CStr(leng), fr, Brushes.White, (tmp(2).X + tmp(1).X) / 2, (tmp(2).Y + tmp(1).Y) / 2)
               fr.Dispose()
           End If
       End Sub
       ''' <summary>
       ''' One new fid from ProjFid.NextVal ties the graphic on RealSFno to its label on RealSFFno.
       ''' For a straight dimension the caption is the base-point distance converted to Integer, and
       ''' AddFont places it between polyline points 1 and 2.
       ''' </summary>
       Private Sub ApendSizeLen(ByVal Obj As GraphicsBlock)
           If Obj Is Nothing Then
               Exit Sub
           End If
           Dim g As GraphyRec = New GraphyRec
           g.fid = ProjFid.NextVal
           g.type = 0
           If TypeOf Obj Is PolyLineBlock Then
               Me.AddGraphy(Obj, RealSFno, g)
               Dim zwChang As Integer
               zwChang = CalcDistance(towPs(0), towPs(1))
               g.caption = CStr(zwChang)
               AddFont(RealSFFno, g, CadObj, (DirectCast(Obj, PolyLineBlock).ps(1)), _
                       (DirectCast(Obj, PolyLineBlock).ps(2)))
           Else
               Dim ArcS As PointDouble = New PointDouble()
               Dim R As Double = 0, Ang2 As Double = 0, Ang4 As Double = 0
               Dim leng As Integer
               Dim ta As TextObjectBlock
               ' Only the first ArcBlock in the union is read. Its sweep and length use the same
               ' wrap rule as the preview, so the stored caption matches the number shown while
               ' placing.
               For i As Integer = 1 To DirectCast(Obj, UnionBlock).data.Count
                   If TypeOf DirectCast(Obj, UnionBlock).data(i) Is ArcBlock Then
                       ArcS = GetOriginPtByMbr(CType(DirectCast(Obj, UnionBlock).data(i), GraphicsBlock).DblMbr)
                       R = GetRadiusByMbr(CType(DirectCast(Obj, UnionBlock).data(i), GraphicsBlock).DblMbr)
                       Ang2 = 360 - DirectCast(DirectCast(Obj, UnionBlock).data(i), ArcBlock).EndAng
                       Ang4 = 360 - DirectCast(DirectCast(Obj, UnionBlock).data(i), ArcBlock).StartAng
                       Exit For
                   End If
               Next i
               Dim GSAng As Double
               GSAng = 0
               If Ang4 < Ang2 Then
                   GSAng = Ang4 + 360 - Ang2
               Else
                   GSAng = Ang4 - Ang2
               End If
               leng = CInt(Math.PI * R * 2 * GSAng / 360)
               g.caption = CStr(leng)
               ta = New TextObjectBlock()
               ta.TextStr = g.caption
               ' The arc label is a size-160 text block positioned by CalcArcLabPos and appended
               ' before the arc graphic itself.
               ta.TextSize = 160
               CalcArcLabPos(ta, ArcS, R, Ang2, Ang4, 160, 200)
               CadObj.AppendObject(RealSFFno, ta, g)
               Me.AddGraphy(Obj, RealSFno, g)
           End If
       End Sub
       ''' <summary>
       ''' Puts drawing mode back to its start: cross cursor, empty trace and straight geometry.
       ''' Both dimension layers are made visible through CNOArry.
       ''' </summary>
       Private Sub SetInitState()
           CadObj.SetTipInfo(TipType.Input, "请选择起点")
           CadObj.SetStatusTip("按空格切换 [图中拾取]")
           '设置当前工具栏(中间点灭)
           CadObj.SetTool(ToolInfo.LayerOperator, Nothing)
           CadObj.SetCursor(CursorType.Cross)
           CadObj.ResetTracePS()
           ReDim CNOArry(1)
           CNOArry(0) = RealSFno
           CNOArry(1) = RealSFFno
           LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
           state = 0

       End Sub

       ''' <summary>
       ''' Starts from the layers GetFnosBylayerfrom returns for the current paper's layerfrom
       ''' value, then adds three layers per paper sharing it. With no such paper it exits before
       ''' the Choose tool is set.
       ''' </summary>
       Private Sub SetInitSQState()
           Dim Fnos() As Integer = Nothing
           PaperClass.GetFnosBylayerfrom(PaperClass.Getlayerfrom(CadObj.CurPaper), Fnos)
           Dim PaperId() As Integer = GetPaperIdByFloorID(CadObj.CurPaper)
           If PaperId Is Nothing Then Exit Sub
           Dim i As Integer
           For i = 0 To PaperId.Length - 1
               ' One paper gives indices 0-2, and each further paper adds three more.
               If Fnos Is Nothing Then
                   ReDim Fnos(2)
               Else
                   ReDim Preserve Fnos(Fnos.Length - 1 + 3)
               End If
               Fnos(Fnos.Length - 1 - 2) = GetRealCNO(PaperId(i), AssistanCPTClass.ACNO) '轴号
               Fnos(Fnos.Length - 1 - 1) = GetRealCNO(PaperId(i), SizeLenClass.sizeFFno)
               Fnos(Fnos.Length - 1) = GetRealCNO(PaperId(i), SizeLenClass.SizeFno)
           Next
           If Fnos Is Nothing Then
               CadObj.SetTool(ToolInfo.Choose, Nothing)
           Else
               CadObj.SetTool(ToolInfo.Choose, Fnos)
           End If
           CadObj.SetCursor(CursorType.Choose)
           CadObj.SetStatusTip("按空格切换 [绘制测量]")
           CadObj.SetTipInfo(TipType.Input, "请选择构件")
           CadObj.ResetTracePS()
           CadObj.ClearSelected()
           SetToolClass.InitParam()
       End Sub
       ''' <summary>
       ''' Returns the ids of every paper sharing the given paper's layerfrom. A failed query or no
       ''' rows gives Nothing.
       ''' </summary>
       Private Function GetPaperIdByFloorID(ByVal CurPaperid As Integer) As Integer()
           Dim layerfrom As Integer = Func.PaperClass.Getlayerfrom(CurPaperid)
           Dim ds As DataSet = Nothing
           Dim sqlStr As String = "select id from prj_paper where layerfrom=?"
           Dim PaperId() As Integer = Nothing
           g_db.SqlParameters.Clear()
           g_db.SqlParameters.Add(layerfrom)
           If g_db.QueryInterfacePara(sqlStr, ds, "得柱图纸id出错！") = False Then Return Nothing
           If ds.Tables(0).Rows.Count = 0 Then Return Nothing
           Dim i As Integer
           For i = 0 To ds.Tables(0).Rows.Count - 1
               If PaperId Is Nothing Then
                   ReDim PaperId(0)
               Else
                   ReDim Preserve PaperId(PaperId.Length - 1 + 1)
               End If
               PaperId(PaperId.Length - 1) = ds.Tables(0).Rows(i).Item("id")
           Next
           Return PaperId
       End Function
End Class
