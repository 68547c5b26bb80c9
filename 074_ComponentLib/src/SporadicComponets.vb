' Adds components by clicking inside objects on the JZMJClass layer, and copies such components
' from one paper to another. Init needs a current row; it then prepares the layer and the
' point-pick state and has the shared CloseClass compute its parameters from that layer. Each left
' click copies one matching object into the component layer and adds a label for it. A key press
' or right click resets the tool. Delete and CopyObj treat the label layer as the number right
' after the component layer.
Imports Func

'零星构件
Public Class PZCDClass
    Inherits SporadicClass
    ''' <summary>
    ''' Base layer numbers shared by all instances; the constructor maps them through GetRealCNO
    ''' into the Real fields used when drawing.
    ''' </summary>
    Public Shared PZCDCNO As Integer = 705
    Public Shared PZCDFCNO As Integer = 706 '标记层
    Public RealPZCDCNO As Integer
    Public RealPZCDFCNO As Integer
    ''' <summary>
    ''' Recomputed by GetCloseData on every Init.
    ''' </summary>
    Dim clo As Func.CloseClass
    Public Sub New()
        RealPZCDCNO = GetRealCNO(PZCDCNO)
        RealPZCDFCNO = GetRealCNO(PZCDFCNO)
        clo = New Func.CloseClass
    End Sub
    Public Overrides Sub KeyPress(key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' With no current row the tool shows a message, resets itself and stops; otherwise the prompt
    ''' is set before the CloseClass is recomputed.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        InitLayer("平整场地")
        SetInitState()
        CadObj.Repaint(1)
        GetCloseData(clo, GetRealCNO(JZMJClass.JZMJCNO))
    End Sub
    ''' <summary>
    ''' Removes the fid from the given layer and from the layer after it, where the label sits.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
        Return Nothing
    End Function
    Public Sub GetCloseData(ByRef clo As Func.CloseClass, ByVal fno As Integer)
        clo.CalPZCDParam(CadObj, fno)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' After the point is handled, the pick prompt and tool are set again so the next click starts
    ''' a fresh pick.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.NewStep()
        PZCD(CadObj.TraceReal(0))
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    Private Sub PZCD(ByVal Pt As CadLib.PointDouble)
        ApendPZCD(GetRealCNO(JZMJClass.JZMJCNO), CadObj.TraceReal(0))
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Widens a square window around Pt in ten steps of half-width 3000 times k, so k=1 spans 6000
    ''' units and k=10 spans 60000. The first object in a window that IsVisible accepts for Pt gets
    ''' the current type's pen code, a new fid and a label at GetLabLoction. The method then
    ''' returns, so at most one object is added; if no window gives a match, nothing is added.
    ''' </summary>
    Public Sub ApendPZCD(ByVal fno As Integer, ByVal Pt As CadLib.PointDouble)
        Dim val As Double = 0
        Dim fids() As Integer = Nothing
        For k As Integer = 1 To 10
            Dim mbr As New CadLib.MBRVar
            GetMbr(Pt, 3000 * k, mbr)
            fids = Nothing
            ' A failed query or an empty result moves the search on to the next, larger window.
            If Not CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True) Then
                Continue For
            End If
            If fids Is Nothing OrElse fids.Length = 0 Then
                Continue For
            End If
            For i As Integer = 0 To fids.Length - 1
                Dim obj As CadLib.GraphicsBlock = Nothing
                obj = CadObj.GetObjValue(fno, fids(i))
                If (LayerObjectClass.IsVisible(obj, Pt) = True) Then
                    Dim rec As New CadLib.GraphyRec
                    rec.type = GetCurType()
                    rec.fid = ProjFid.NextVal
                    rec.status = LayParamClass.ApendLayParam
                    rec.caption = DBOperationClass.GetNameByType(rec.type)
                    Dim code As Integer = DBOperationClass.GetLayPenCode(rec.type)
                    obj.PenCode = code
                    AddGraphy(obj, RealPZCDCNO, rec)
                    ' The cast assumes the matched object is a UnionBlock.
                    Dim lab As CadLib.PointDouble = GetLabLoction(CType(obj, CadLib.UnionBlock))
                    AddFont(RealPZCDFCNO, rec, CadObj, lab, lab, code)
                    Exit Sub
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Picks, from fids on layer fno, the element that the horizontal line through pt crosses
    ''' nearest to pt on its left, at least minLength away. Distance is pt.X minus the crossing X.
    ''' Example: with pt.X 1000, minLength 0 and crossings at 800 and 200, the distances are 200 and
    ''' 800, so the element at 800 wins. refid is written only when a candidate is found.
    ''' </summary>
    Public Sub GetOrderLine(ByVal pt As CadLib.PointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByRef minLength As Double, ByRef refid As Integer)
        Dim refFid As Integer
        Dim graph As CadLib.GraphicsBlock = Nothing
        refFid = 0
        Dim basePt1 As CadLib.PointDouble = pt
        Dim basePt2 As CadLib.PointDouble = pt
        basePt2.X = basePt2.X + 5000
        Dim rec As CadLib.GraphyRec
        Dim minLen As Double = Double.MaxValue
        For i As Integer = 0 To fids.Length - 1
            refFid = fids(i)
            graph = CadObj.GetObjValue(fno, refFid)
            If graph Is Nothing Then Continue For
            Dim LinePt As New CadLib.PointDouble
            If TypeOf graph Is CadLib.PolyLineBlock Then
                ' Only the first segment of a polyline, ps(0) to ps(1), is tested.
                LinePt = Func.ComponentMath.GetTowLineIntersecPt(CType(graph, CadLib.PolyLineBlock).ps(0), CType(graph, CadLib.PolyLineBlock).ps(1), basePt1, basePt2)
                If Func.ComponentMath.IsBreakLine(CType(graph, CadLib.PolyLineBlock).ps(0), CType(graph, CadLib.PolyLineBlock).ps(1), LinePt) = False Then
                    Continue For
                End If
                If pt.X - LinePt.X >= minLength Then
                    If (pt.X - LinePt.X) < minLen Then
                        minLen = pt.X - LinePt.X
                        refid = refFid
                    End If
                End If
            ElseIf TypeOf graph Is CadLib.ArcBlock Then
                Dim ArcPt() As CadLib.PointDouble = Nothing
                Dim CenterPt = Func.ComponentMath.GetOriginPtByMbr(graph.DblMbr)
                Dim R = Func.ComponentMath.GetRadiusByMbr(graph.DblMbr)
                ' Angles are mirrored and swapped, so Start 30 and End 90 become a span from 270
                ' to 330.
                Dim StAng = 360 - CType(graph, CadLib.ArcBlock).EndAng
                Dim EndAng = 360 - CType(graph, CadLib.ArcBlock).StartAng
                Func.ComponentMath.GetArcLineIntersectPt(basePt1, basePt2, CenterPt, R, StAng, EndAng, ArcPt)
                For j As Integer = 0 To ArcPt.Length - 1
                    If (Func.ComponentMath.IsBreakArc(Func.ComponentMath.GetOriginPtByMbr(graph.DblMbr), Func.ComponentMath.GetRadiusByMbr(graph.DblMbr), 360 - CType(graph, CadLib.ArcBlock).EndAng, 360 - CType(graph, CadLib.ArcBlock).StartAng, ArcPt(j))) = False Then
                        Continue For
                    End If
                    LinePt = ArcPt(j)
                    If pt.X - LinePt.X >= minLength Then
                        If (pt.X - LinePt.X) < minLen Then
                            minLen = pt.X - LinePt.X
                            refid = refFid
                        End If
                    End If
                Next
            End If
        Next
        ' When refid is 0 here, minLength keeps the value that was passed in.
        If refid = 0 Then Exit Sub
        rec = New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, refid, rec)
        If rec.type <> 0 Then
            minLength = minLen
        Else
            Dim curGraph As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, refid)
            If curGraph Is Nothing Then Exit Sub
            Dim pt1 As New CadLib.PointDouble
            Dim pt2 As New CadLib.PointDouble
            Dim ptt As CadLib.PointDouble
            curGraph.GetBegEndPoint(pt1, pt2)
            ' Takes the endpoint with the greater Y as the start for GetNeedLQPt; when both Y
            ' values are equal, it takes the one with the smaller X.
            If pt1.Y > pt2.Y Then
                ptt = pt1
            ElseIf pt1.Y < pt2.Y Then
                ptt = pt2
            Else
                If pt1.X < pt2.X Then
                    ptt = pt1
                Else
                    ptt = pt2
                End If
            End If
            Dim otherPt As CadLib.PointDouble = LayerObjectClass.GetNeedLQPt(CadObj, curGraph, fno, ptt, True)
            curGraph = CadObj.GetObjValue(fno, refFid)
            curGraph.GetBegEndPoint(pt1, pt2)
            ' Both outcomes keep refid and set minLength to the distance found.
            If Func.ComponentMath.IsSamePoint(pt1, otherPt) Or Func.ComponentMath.IsSamePoint(pt2, otherPt) Then
                refid = refid
                minLength = minLen
            Else
                refid = refid
                minLength = minLen
            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds a square of half-side Width around pt; pt (100, 200) with Width 3000 gives X from
    ''' -2900 to 3100 and Y from -2800 to 3200.
    ''' </summary>
    Private Sub GetMbr(ByVal pt As CadLib.PointDouble, ByVal Width As Integer, ByRef mbr As CadLib.MBRVar)
        mbr.XMin = pt.X - Width
        mbr.XMax = pt.X + Width
        mbr.YMin = pt.Y - Width
        mbr.YMax = pt.Y + Width
    End Sub
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.NO_KEY, "单击建筑面积区域内一点", "")
        CadObj.SetStatusTip("单击建筑面积区域内一点")
        CadObj.SetTool(CadLib.ToolInfo.GETPOINT, Nothing, True)
        CadObj.SetCursor(CadLib.CursorType.POINTSEL)
        CadObj.ResetTracePS()
    End Sub

    ''' <summary>
    ''' Clears both target layers on mPaperId for comptype's pen code and sets the layer up again,
    ''' then takes fids and types from CopyCom. For each fid, the source objects whose field 2
    ''' equals it are copied to the target component layer. The object with the same gid on the next
    ''' layer goes to the target label layer. Each copy gets a new fid and a status from
    ''' EditLayParam. Inside this method the CadObj parameter hides the member of the same name.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim CNOS(1) As Integer, i As Integer
        CNOS(0) = CadObj.GetRealFno(mPaperId, PZCDCNO)
        CNOS(1) = CadObj.GetRealFno(mPaperId, PZCDFCNO)
        Func.LayerObjectClass.ClearLayer(CNOS, Func.DBOperationClass.GetLayPenCode(comptype), CadObj)

        InitLayer("平整场地", mPaperId)

        Dim fids() As Integer = Nothing
        Dim fnos() As Integer = Nothing
        CopyCom(yPaperId, mPaperId, comptype, fids, fnos)
        Dim yFno As Integer = 0
        Dim mFno As Integer = 0
        yFno = CadObj.GetRealFno(yPaperId, PZCDCNO)
        mFno = CadObj.GetRealFno(mPaperId, PZCDCNO)
        ' Without fids from CopyCom, the method stops after clearing the target layers.
        If fids Is Nothing Then Exit Sub
        For i = 0 To fids.Length - 1
            Dim gids() As Integer = Nothing
            CadObj.GetFidsByField(yFno, gids, 2, fids(i))
            If gids Is Nothing OrElse gids.Length = 0 Then Continue For
            Dim type As Integer = fnos(i)
            ' One record serves every object of this fid; fid and status are reset for each
            ' object, while caption and type stay the same.
            Dim mrec As New CadLib.GraphyRec
            mrec.caption = Func.DBOperationClass.GetNameByType(type)
            mrec.type = type
            For k As Integer = 0 To gids.Length - 1
                Dim gid As Integer = gids(k)
                Dim tfid As Integer = ProjFid.NextVal
                Dim status As Integer = Func.LayParamClass.EditLayParam(CadObj, yFno, gid, 0, 0)
                mrec.status = status
                mrec.fid = tfid
                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(yFno, gid)
                CadObj.AppendObject(mFno, obj, mrec)
                obj = CadObj.GetObjValue(yFno + 1, gid)
                CadObj.AppendObject(mFno + 1, obj, mrec)
            Next k
        Next i
    End Sub
End Class
'零星构件
Public Class SporadicClass
    Inherits BaseComponet

End Class
