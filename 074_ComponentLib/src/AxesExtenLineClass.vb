' Extends one axis line until it meets another. The first left click records the line to extend
' and the second records the reference line. Once two different objects are held, their
' intersection is computed and the nearer endpoint of the first line is moved onto it. fids and
' fnos are parallel arrays that grow from one entry to two across the clicks. SetInitState empties
' them after each attempt so the tool restarts. Only the polyline-with-polyline case edits
' anything; the arc combinations fall through to the reset.
Option Strict Off
Option Explicit On
Public Class AxesExtenLineClass
    Inherits AxesClass

    Dim RightFlag As Boolean = False

    Dim Selectfids() As Integer = Nothing
    Dim fids() As Integer = Nothing ''选中对象的Fid
    Dim fnos() As Integer = Nothing ''选中对象的Fno

    Public Sub New()

    End Sub

    Public Overrides Sub Init()
        SetInitState()
    End Sub

    ''' <summary>
    ''' Serves as both startup and the reset after each attempt: it limits picking to the one real
    ''' layer derived from FNO, clears the highlight and forgets both picks.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(CadLib.TipType.Tip1, "选择要延伸的轴线", "")
        CNOArry = Nothing
        ReDim CNOArry(0)
        CNOArry(0) = GetRealCNO(FNO)
        CadObj.SetTool(CadLib.ToolInfo.entrytool, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.selectobj)

        CadObj.ClearSelected(True)

        fids = Nothing
        fnos = Nothing

    End Sub

    Public Overrides Sub TextEnter(Value1 As String, Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' The last entry of the selection arrays is taken as the newest pick.
        If CadObj.SelectFid Is Nothing Then Exit Sub

        If fids Is Nothing Then
            ReDim fids(0)
            fids(0) = CadObj.SelectFid(CadObj.SelectFid.Length - 1)
            ReDim fnos(0)
            fnos(0) = CadObj.SelectFno(CadObj.SelectFno.Length - 1)

            CadObj.SetTipInfo(CadLib.TipType.Tip1, "选择参考的轴线", "")
        Else
            ' Clicking the same fid again is ignored, so the reference must be a different object.
            If CadObj.SelectFid(CadObj.SelectFid.Length - 1) = fids(0) Then
                Exit Sub
            Else
                ' ReDim Preserve keeps the line to extend at index 0 while the reference goes to
                ' index 1.
                ReDim Preserve fids(1)
                fids(1) = CadObj.SelectFid(CadObj.SelectFid.Length - 1)
                ReDim Preserve fnos(1)
                fnos(1) = CadObj.SelectFno(CadObj.SelectFno.Length - 1)
            End If
        End If

        If fids.Length = 2 Then
            Dim rec1 = New CadLib.GraphyRec
            Dim rec2 = New CadLib.GraphyRec
            Dim cadBlock1 As CadLib.GraphicsBlock = CadObj.GetObjValue(fnos(0), fids(0), rec1)
            Dim cadBlock2 As CadLib.GraphicsBlock = CadObj.GetObjValue(fnos(1), fids(1), rec2)
            ' If either object can't be read, both picks are dropped and the user starts over.
            If cadBlock1 Is Nothing Or cadBlock2 Is Nothing Then SetInitState() : Exit Sub
            If TypeOf cadBlock1 Is CadLib.PolyLineBlock AndAlso TypeOf cadBlock2 Is CadLib.PolyLineBlock Then
                Dim pt1, pt2, pt3, pt4 As CadLib.PointDouble
                ' NewStep opens before the edit so the extension is a single step.
                CadObj.NewStep()

                pt1 = CType(cadBlock1, CadLib.PolyLineBlock).ps(0)
                pt2 = CType(cadBlock1, CadLib.PolyLineBlock).ps(1)
                pt3 = CType(cadBlock2, CadLib.PolyLineBlock).ps(0)
                pt4 = CType(cadBlock2, CadLib.PolyLineBlock).ps(1)

                Dim pt As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(pt1, pt2, pt3, pt4)
                ' With no intersection point, nothing is edited and the method returns without
                ' resetting or repainting.
                If Func.ComponentMath.IsPtDblNothing(pt) = True Then Exit Sub
                ' The endpoint farther from the intersection stays and the nearer one moves: pt1
                ' at distance 10 and pt2 at distance 2 gives EditLine with pt1 and pt, so the line
                ' runs from pt1 to the intersection.
                If Func.ComponentMath.CalcDistance(pt1, pt) > Func.ComponentMath.CalcDistance(pt2, pt) Then
                    EditLine(fnos(0), rec1, CadObj, pt1, pt)
                Else
                    EditLine(fnos(0), rec1, CadObj, pt2, pt)
                End If
            ElseIf TypeOf cadBlock1 Is CadLib.PolyLineBlock AndAlso TypeOf cadBlock2 Is CadLib.ArcBlock Then

            ElseIf TypeOf cadBlock1 Is CadLib.ArcBlock AndAlso TypeOf cadBlock2 Is CadLib.PolyLineBlock Then

            End If

            SetInitState()
            CadObj.Repaint(CadLib.RepaintType.MemBmp)
        End If

    End Sub

End Class
