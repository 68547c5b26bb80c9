' Lets the user place a corner component on the joint of two straight walls, using a click-driven
' step machine held in SetpCount. The first click must pick exactly two polyline walls that share
' an endpoint, and that endpoint becomes the corner CPt. The next two steps each take one length
' along a wall, either from a click (the distance from the corner) or from the input box, while
' MouseMove previews each length along its wall. After the second length, a routine chosen by the
' catalogue row turns the corner, the lengths, the wall half-thicknesses and five catalogue
' parameters into a 19-point array, and ApendZJPC builds line work from it on three layers. The
' fields CPt, fno, LockFids, Len1 and Len2 carry state between calls, and each path after the
' second length ends in SetInitState, which returns the tool to wall picking.
Imports CADImport
Imports CadLib
Imports System.Drawing
Imports System.Math
Imports Func
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.LayerVisibleClass
Imports Func.LayParamClass
Imports CPT3D
Imports Cad3DLib
''' <summary>
''' Tool driven by the host through the DoorClass overrides Init, LeftClick, RightClick, KeyPress,
''' TextEnter, MouseMove and Leave; the private routines below are reached only from LeftClick and
''' TextEnter once both lengths are known.
''' </summary>
Public Class LayConnerPCClass
    Inherits DoorClass
    '函数说明：用于处理转角飘窗
    Private SetpCount As Integer = 0
    ''' <summary>
    ''' Shared endpoint of the two picked walls, set in step 0; every length, preview line and point
    ''' routine measures from it. It keeps its old value until the next valid pick overwrites it.
    ''' </summary>
    Private CPt As New PointDouble

    ''' <summary>
    ''' Real layer number of the wall layer, found in step 0 and passed to the point routines for
    ''' the wall thickness lookups.
    ''' </summary>
    Private fno As Integer
    ''' <summary>
    ''' Ids of the two picked walls in selection order: index 0 is the wall the first length runs
    ''' along, index 1 the wall for the second. It stays Nothing until a valid corner is picked, and
    ''' MouseMove and the point routines index into it.
    ''' </summary>
    Private LockFids() As Integer = Nothing

    ''' <summary>
    ''' Lengths from the corner along the first and second wall, taken from a click (straight
    ''' distance to the traced point) or from typed input.
    ''' </summary>
    Private Len1 As Double = 0
    Private Len2 As Double = 0
    ''' <summary>
    ''' Runs when the tool starts. Without a current catalogue row it shows a message and leaves
    ''' through KeyPress; otherwise it makes the three component layers visible and enters the
    ''' wall-pick step.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先添加构件！")
            ' KeyPress(0) only calls ResetState, so the tool is left rather than kept half set up.
            Me.KeyPress(0)
            Exit Sub
        End If
        InitLayer("门窗洞")
        ' CNOArry first holds the three layers that ApendZJPC writes to (polyline, union of line
        ' work, label). SetLayerVisible must use it before SetInitState, which overwrites CNOArry
        ' with the four wall layers.
        ReDim CNOArry(2)
        CNOArry(0) = RealMCNO
        CNOArry(1) = RealMCNO1
        CNOArry(2) = RealMFCNO
        SetLayerVisible(Me.CadObj, CNOArry, True)
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Any key hands off to ResetState from the base tool; this class does not clear SetpCount, CPt
    ''' or the lengths here.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub

    ''' <summary>
    ''' A right click behaves exactly like a key press, so it leaves the tool through ResetState at
    ''' any step.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub
    ''' <summary>
    ''' Called when the tool is switched away; ClearState comes from the base tool, and the repaint
    ''' redraws the view afterwards.
    ''' </summary>
    Public Overrides Sub Leave()
        ClearState()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Advances the step machine. Step 0 validates a two-wall corner, step 1 stores Len1, and step
    ''' 2 stores Len2 and builds the component. The end points and angle variables are fresh locals
    ''' on each call; only the class fields carry data from one click to the next.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim wallAngle As Double
        Dim ZJflag As Integer
        Dim cornerAngle As Double
        Dim ZjCOunt As Integer
        Dim PT1Line1 As New PointDouble
        Dim PT2Line1 As New PointDouble
        Dim PT1Line2 As New PointDouble
        Dim PT2Line2 As New PointDouble
        If SetpCount = 0 Then
            ' CadObj.SelectFid is read after GetSelectedObj and narrowed by FilterFid into
            ' selFids; a Nothing result or any count other than two ends with the pick-corner
            ' message and a cleared selection.
            CadObj.GetSelectedObj()
            Dim selFids() As Integer = Nothing
            FilterFid(CadObj.SelectFid, selFids)
            If Not selFids Is Nothing Then
                If selFids.Length = 2 Then
                    ' fno is kept in the field so the later steps and the point routines use the
                    ' same wall layer. Both ids are looked up on that layer, and a Nothing result
                    ' for either one rejects the pick.
                    fno = GetRealCNO(WallClass.QCNO)
                    Dim fblk1 As GraphicsBlock = CadObj.GetObjValue(fno, selFids(0))
                    Dim fblk2 As GraphicsBlock = CadObj.GetObjValue(fno, selFids(1))
                    If fblk1 Is Nothing OrElse fblk2 Is Nothing Then
                        MsgBox("请选择墙角")
                        CadObj.ClearSelected(True)
                        Exit Sub
                    End If
                    fblk1.GetBegEndPoint(PT1Line1, PT2Line1)
                    fblk2.GetBegEndPoint(PT1Line2, PT2Line2)
                    ' Only two PolyLineBlock walls are accepted; any other block type gets the
                    ' message that arc-wall corners are not supported, and the selection is
                    ' cleared.
                    If TypeOf fblk1 Is PolyLineBlock AndAlso TypeOf fblk2 Is PolyLineBlock Then
                        ' The two wall angles must differ and must not differ by exactly 180, so
                        ' walls lying on one line are refused. Example: angles 30 and 210 differ
                        ' by 180 and are rejected, while 30 and 120 pass. The comparison is exact,
                        ' with no tolerance.
                        If GetLineAngle(PT1Line1, PT2Line1) <> GetLineAngle(PT1Line2, PT2Line2) AndAlso Math.Abs(GetLineAngle(PT1Line1, PT2Line1) - GetLineAngle(PT1Line2, PT2Line2)) <> 180 Then
                            ' The corner is the shared endpoint. The start of the first wall is
                            ' tried against both ends of the second wall, then the end of the
                            ' first wall is tried; the first match becomes CPt.
                            If IsSamePoint(PT1Line1, PT1Line2) Or IsSamePoint(PT1Line1, PT2Line2) Then
                                CPt = PT1Line1
                                ' LockFids keeps selection order, so the first selected wall is
                                ' the one that Len1 and the step 1 preview run along.
                                ReDim LockFids(1)
                                LockFids(0) = selFids(0)
                                LockFids(1) = selFids(1)
                            Else
                                If IsSamePoint(PT2Line1, PT1Line2) Or IsSamePoint(PT2Line1, PT2Line2) Then
                                    CPt = PT2Line1
                                    ReDim LockFids(1)
                                    LockFids(0) = selFids(0)
                                    LockFids(1) = selFids(1)
                                Else
                                    ' Walls that share no endpoint are cleared silently, with no
                                    ' message, and the step stays 0.
                                    Me.CadObj.ClearSelected(True)
                                    Me.CadObj.Repaint(1)
                                    Exit Sub
                                End If

                            End If
                            ' With the corner fixed, the tool switches to point input and shows
                            ' the distance box, so the next click or TextEnter call supplies Len1.
                            SetpCount = 1
                            CadObj.SetTool(ToolInfo.P3, Nothing, True)
                            CadObj.SetTipInfo(TipType.InputBox, "请输入距离", "")
                        Else
                            MsgBox("请选择墙角")
                            Me.CadObj.ClearSelected(True)
                        End If

                    Else
                        MsgBox("转角飘窗不支持弧形墙墙角")
                        Me.CadObj.ClearSelected(True)
                    End If
                Else
                    MsgBox("请选择墙角")
                    Me.CadObj.ClearSelected(True)
                End If
            Else
                MsgBox("请选择墙角")
                Me.CadObj.ClearSelected(True)
            End If
        ElseIf SetpCount = 1 Then
            ' Step 1: Len1 is the straight distance from the corner to the traced point, not its
            ' projection on the wall. Example: corner (0,0) and point (300,400) give 500. The
            ' trace is reset so that step 2 reads a fresh point.
            SetpCount = 2
            Len1 = CalcDistance(CPt, CadObj.TraceReal(0))
            CadObj.ResetTracePS()
        ElseIf SetpCount = 2 Then
            ' Step 2: Len2 is taken from the second click in the same way, and then the component
            ' is built in this same call.
            SetpCount = 3
            Len2 = CalcDistance(CPt, CadObj.TraceReal(0))
            CadObj.ResetTracePS()
            If IsSamePoint(PT1Line1, PT1Line2) Then
                '这是一个墙角
                cornerAngle = GetTowLinesAngle(PT2Line1, PT2Line2, PT1Line1)
            Else
                If IsSamePoint(PT1Line1, PT2Line2) Then
                    cornerAngle = GetTowLinesAngle(PT2Line1, PT1Line2, PT1Line1)
                Else
                    If IsSamePoint(PT1Line2, PT2Line1) Then
                        cornerAngle = GetTowLinesAngle(PT1Line1, PT2Line2, PT1Line2)
                    Else
                        If IsSamePoint(PT2Line2, PT2Line1) Then
                            cornerAngle = GetTowLinesAngle(PT1Line1, PT1Line2, PT2Line1)
                        End If
                    End If
                End If
            End If

            ' Vector stays Nothing if the chosen routine exits early on a failed lookup; ApendZJPC
            ' then returns without adding anything.
            Dim Vector() As PointDouble = Nothing
            ' The value in column 4 of the current catalogue row picks the routine. Any value
            ' other than 64 to 67 exits without adding anything and returns the tool to step 0.
            ZjCOunt = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
            ' Only the routines for 65 and 66 write wallAngle and ZJflag. For 64 and 67 these
            ' locals keep their defaults of 0 when they are passed to ApendZJPC.
            If ZjCOunt = 64 Then
                GetZJPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, Vector)
            Else
                If ZjCOunt = 65 Then
                    GetZJLPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, Vector, wallAngle, ZJflag)
                Else
                    If ZjCOunt = 66 Then
                        GetZJRPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, Vector, wallAngle, ZJflag)
                    Else
                        If ZjCOunt = 67 Then
                            GetZJDPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, Vector)
                        Else
                            ' An unknown catalogue value resets the tool without a message; the
                            ' two lengths are simply dropped.
                            SetInitState()
                            Exit Sub
                        End If

                    End If
                End If

            End If
            ' The current type from GetCurType, the points and the two side values go to
            ' ApendZJPC. SetInitState then returns to wall picking whatever ApendZJPC did.
            ApendZJPC(GetCurType, Vector, wallAngle, ZJflag)
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    Private Sub ApendConnerPC(ByVal len1 As Double, ByVal len2 As Double)

    End Sub
    ''' <summary>
    ''' Typed counterpart of steps 1 and 2 of LeftClick: the value from the input box becomes Len1,
    ''' then Len2, and the second value builds the component with the same dispatch on column 4.
    ''' Input that is not numeric counts as 0, which puts ps(1) or ps(2) on the corner itself. In
    ''' steps 0 and 3 the text is ignored.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If Not IsNumeric(Value1) Then
            Value1 = "0"
        End If

        Dim ZjCOunt As Integer
        Dim wallAngle As Double
        Dim ZJflag As Integer
        If SetpCount = 1 Then
            ' The numeric string is converted implicitly to Double; step 2 follows, exactly as
            ' after a click in step 1.
            Len1 = Value1
            SetpCount = 2
        ElseIf SetpCount = 2 Then
            Len2 = Value1
            SetpCount = 3
            Dim vector() As PointDouble = Nothing
            ' Same catalogue lookup as in LeftClick; a value outside 64 to 67 resets the tool
            ' without adding anything.
            ZjCOunt = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
            If ZjCOunt = 64 Then
                GetZJPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, vector)
            ElseIf ZjCOunt = 65 Then
                GetZJLPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, vector, wallAngle, ZJflag)
            ElseIf ZjCOunt = 66 Then
                GetZJRPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, vector, wallAngle, ZJflag)
            ElseIf ZjCOunt = 67 Then
                GetZJDPCps(CPt, fno, LockFids(0), LockFids(1), Len1, Len2, vector)
            Else
                SetInitState()
                Exit Sub
            End If
            ' Same finish as in LeftClick: build, return to step 0, repaint.
            ApendZJPC(GetCurType, vector, wallAngle, ZJflag)
            SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Draws the preview while a length is awaited. The cursor's distance from the corner is laid
    ''' off along the wall for the current step, so the preview runs along the wall line however far
    ''' off it the cursor is. Example: a cursor 500 from the corner gives a 500-long line along that
    ''' wall.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If SetpCount > 0 Then
            Dim len As Double
            Dim tempPt As PointDouble
            Dim CornerPt As PointDouble = CPt
            ' tempPt keeps the raw cursor position for the label, while realPos is replaced below
            ' by the point projected onto the wall.
            Dim realPos As PointDouble = CadObj.SrcToReal(p)
            tempPt = realPos
            len = CalcDistance(CornerPt, realPos)
            If SetpCount = 1 Then
                Dim blk As GraphicsBlock
                Dim PP0 As New PointDouble
                Dim PP1 As New PointDouble
                ' Step 1 follows the first locked wall. Whichever end is not the corner, paired
                ' with the corner, gives the direction from GetLineAngle; the point routines use
                ' the same rule, so the preview lies along the direction in which ps(1) is later
                ' placed.
                blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(0))
                blk.GetBegEndPoint(PP0, PP1)
                If IsSamePoint(PP0, CPt) Then
                    Dim dir As Double = GetLineAngle(PP1, CPt)
                    realPos = GetExtendPt(CPt, dir, len)
                Else
                    Dim dir As Double = GetLineAngle(PP0, CPt)
                    realPos = GetExtendPt(CPt, dir, len)
                End If
                ' GetRealLabByAngle receives the cursor, the corner and the preview end before
                ' DrawLab paints the label.
                GetRealLabByAngle(tempPt, CPt, realPos)
            ElseIf SetpCount = 2 Then
                Dim blk As GraphicsBlock
                Dim PP0 As New PointDouble
                Dim PP1 As New PointDouble
                ' Step 2 repeats the projection along the second locked wall, the direction later
                ' used for ps(2).
                blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(1))
                blk.GetBegEndPoint(PP0, PP1)
                If IsSamePoint(PP0, CPt) Then
                    Dim dir As Double = GetLineAngle(PP1, CPt)
                    realPos = GetExtendPt(CPt, dir, len)
                Else
                    Dim dir As Double = GetLineAngle(PP0, CPt)
                    realPos = GetExtendPt(CPt, dir, len)
                End If
                GetRealLabByAngle(tempPt, CPt, realPos)
            End If
            ' Both ends are converted from real to screen coordinates, because DrawLine draws
            ' straight onto CadObj.g.
            CornerPt = CadObj.RealToSrc(CornerPt)
            realPos = CadObj.RealToSrc(realPos)
            DrawLine(CornerPt, realPos)
            DrawLab()
        End If
    End Sub
    ''' <summary>
    ''' Draws a white line onto the view's Graphics object, converting the coordinates to Single for
    ''' the Graphics.DrawLine overload.
    ''' </summary>
    Private Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        CadObj.g.DrawLine(Pens.White, CSng(pt1.x), CSng(pt1.y), CSng(pt2.x), CSng(pt2.y))
    End Sub
    ''' <summary>
    ''' Returns the tool to step 0: the pick tool limited to the four wall layers, the pick-corner
    ''' prompt in the tip and the status bar, the pick cursor and a cleared trace. It is called from
    ''' Init, after each build, on an unknown catalogue value and when a point routine meets a
    ''' straight angle. CPt, LockFids and the lengths keep their values.
    ''' </summary>
    Private Sub SetInitState()
        SetpCount = 0

        ' CNOArry is replaced here, so anything that needs the component layer list must run
        ' before this call.
        ReDim CNOArry(3)
        CNOArry(0) = GetRealCNO(WallClass.QCNO)
        CNOArry(1) = GetRealCNO(WallClass.QCNO1)
        CNOArry(2) = GetRealCNO(WallClass.QCNO2)
        CNOArry(3) = GetRealCNO(WallClass.QFCNO)
        CadObj.SetTool(ToolInfo.Pick, CNOArry, True)
        CadObj.SetTipInfo(TipType.Text, "请选择墙角", "")
        CadObj.SetStatusTip("请选择墙角")
        CadObj.SetCursor(CursorType.Pick)
        CadObj.ResetTracePS()
    End Sub
    ''' <summary>
    ''' Fills ps with 19 points for catalogue value 64. The half-thickness of each wall offsets
    ''' lines on both of its faces, and five values from GetMapInfoById set an inner run, two depth
    ''' offsets and two outer runs. Any failed lookup exits and leaves ps as Nothing.
    ''' </summary>
    Private Sub GetZJPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble)
        Dim Type As Integer = GetCurType()
        ' A type of -1 from GetCurType means there is nothing to build.
        If Type = -1 Then Exit Sub
        Dim param() As Integer = Nothing
        GetMapInfoById(GetPubId(Type), param)
        If param Is Nothing Then Exit Sub
        ' Thickness of each wall comes from its id; a result of -1 for either wall ends the
        ' routine.
        Dim WallPly1 As Integer = GetWallPlyByFid(fno, fid1)
        Dim WallPly2 As Integer = GetWallPlyByFid(fno, fid2)
        If WallPly1 = -1 Then Exit Sub
        If WallPly2 = -1 Then Exit Sub
        ' Halving uses VB's / operator, which gives a Double; assigning it back to Integer rounds
        ' half to even, so 240 gives 120, 25 gives 12 and 15 gives 8.
        WallPly1 = WallPly1 / 2
        WallPly2 = WallPly2 / 2
        Dim blk As GraphicsBlock
        Dim PP0 As New PointDouble
        Dim PP1 As New PointDouble
        Dim PP2 As New PointDouble
        Dim PP3 As New PointDouble
        Dim dir1 As Double
        Dim isbeg1 As Boolean = False
        Dim isbeg2 As Boolean = False
        Dim dir2 As Double
        ' The wall is read again. When its start equals the corner, isbeg1 is set and its end
        ' gives dir1; otherwise its start is taken as the far end.
        blk = CadObj.GetObjValue(fno, fid1)
        blk.GetBegEndPoint(PP0, PP1)
        If IsSamePoint(PP0, pt) Then
            isbeg1 = True
            dir1 = GetLineAngle(PP1, pt)
        Else
            dir1 = GetLineAngle(PP0, pt)
        End If
        blk = CadObj.GetObjValue(fno, fid2)
        blk.GetBegEndPoint(PP2, PP3)
        If IsSamePoint(PP2, pt) Then
            isbeg2 = True
            dir2 = GetLineAngle(PP3, pt)
        Else
            dir2 = GetLineAngle(PP2, pt)
        End If
        ' ps1 receives the far end of each wall, the end opposite the corner: first wall, then
        ' second.
        Dim ps1(1) As PointDouble
        Dim ret(1) As PointDouble
        If isbeg1 Then
            If isbeg2 Then
                ps1(0) = PP1
                ps1(1) = PP3
            Else
                ps1(0) = PP1
                ps1(1) = PP2
            End If
        Else
            If isbeg2 Then
                ps1(0) = PP0
                ps1(1) = PP3
            Else
                ps1(0) = PP0
                ps1(1) = PP2
            End If
        End If
        ' maxLen becomes 1 when ret(0) matches ps1(0) after MinPointToX, and stays -1 otherwise;
        ' it decides which wall gets tmpLen1 and which gets len5 for the outer run.
        ret = ps1
        MinPointToX(ps1)
        Dim tmpLen0, tmpLen1, len3, len4, len5 As Integer
        Dim maxLen As Integer = -1
        If IsSamePoint(ret(0), ps1(0)) Then
            maxLen = 1
        End If

        ' Catalogue values are mapped out of order: tmpLen0 = param(1), tmpLen1 = param(0), len3 =
        ' param(3), len4 = param(4), len5 = param(2). Example with param = {800,100,700,500,50}:
        ' ps(9) lies 100 past ps(6), ps(10) lies 50 to the side, ps(14) lies 800 or 700 further
        ' on, and ps(15) lies 550 to the side.
        tmpLen0 = param(1)
        tmpLen1 = param(0)
        len3 = param(3)
        len4 = param(4)
        len5 = param(2)

        ' PStart and PEnd lie along the two walls, each shortened by the other wall's
        ' half-thickness. The angle at the corner between them decides on which side each offset
        ' is placed.
        Dim PStart As PointDouble = GetExtendPt(pt, dir1, len1 - WallPly2)
        Dim PEnd As PointDouble = GetExtendPt(pt, dir2, len2 - WallPly1)
        Dim wallAngle As Double = GetTowLinesAngle(PStart, PEnd, pt)
        ' ps(0) is the corner, and ps(1) and ps(2) lie Len1 and Len2 from it along the two walls;
        ' ApendZJPC later draws the path ps(1), ps(0), ps(2).
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, dir1, len1)
        ps(2) = GetExtendPt(pt, dir2, len2)
        ' Below 180, ps(3) and ps(4) go +90 from dir1 and -90 from dir2; above 180 every sign
        ' flips. At exactly 180 nothing is built beyond ps(2).
        If wallAngle < 180 Then
            If maxLen = 1 Then
                ' ps(3) and ps(4) lie half a wall thickness to one side of ps(1) and ps(2). ps(5)
                ' is where lines through them, parallel to each wall, meet; a second point 1000
                ' along each direction defines each line for GetTowLineIntersecPt.
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ' ps(6) and ps(7) mirror ps(3) and ps(4) on the other face and meet at ps(8).
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ' ps(9) and ps(11) move tmpLen0 along each wall from ps(6) and ps(7); ps(10) and
                ' ps(12) step len4 sideways, on the same side as ps(6) and ps(7), and meet at
                ' ps(13).
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ' With maxLen = 1 below 180, the first wall's outer run is tmpLen1 and the second
                ' wall's is len5. ps(15) and ps(17) step len4 + len3 sideways and meet at ps(18).
                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ' Same as the branch above for ps(3) to ps(13); only the outer runs ps(14) and
                ' ps(16) differ.
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ' The runs are swapped: len5 on the first wall, tmpLen1 on the second.
                ps(14) = GetExtendPt(ps(9), dir1, len5)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        ElseIf wallAngle > 180 Then
            If maxLen = 1 Then
                ' Above 180 every sideways step takes the opposite sign: ps(3) and ps(4) use -90
                ' and +90, ps(6) and ps(7) use +90 and -90, and each point keeps the same role.
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ' At this angle, maxLen = 1 gives len5 on the first wall and tmpLen1 on the
                ' second, the reverse of the below-180 pairing.
                ps(14) = GetExtendPt(ps(9), dir1, len5)
                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)

            Else
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ' maxLen = -1 above 180 gives tmpLen1 on the first wall and len5 on the second.
                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)
                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        Else
            ' A straight angle leaves ps(3) to ps(18) as Nothing and returns the tool to step 0.
            SetInitState()
        End If
    End Sub
    ''' <summary>
    ''' Routine for value 65. It uses the same 19-point construction as GetZJPCps but returns
    ''' wallAngle and ZJflag for ApendZJPC and maps len3 = param(4), len4 = param(3). Wall blocks
    ''' come from the wall layer and LockFids, while the thicknesses use fno, fid1 and fid2; both
    ''' callers pass the same walls for the two.
    ''' </summary>
    Private Sub GetZJLPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer)
        Dim Type As Integer = GetCurType()
        If Type = -1 Then Exit Sub
        Dim param() As Integer = Nothing
        GetMapInfoById(GetPubId(Type), param)
        If param Is Nothing Then Exit Sub
        Dim WallPly1 As Integer = GetWallPlyByFid(fno, fid1)
        Dim WallPly2 As Integer = GetWallPlyByFid(fno, fid2)
        If WallPly1 = -1 Then Exit Sub
        If WallPly2 = -1 Then Exit Sub
        WallPly1 = WallPly1 / 2
        WallPly2 = WallPly2 / 2
        Dim blk As GraphicsBlock
        Dim PP0 As New PointDouble
        Dim PP1 As New PointDouble
        Dim PP2 As New PointDouble
        Dim PP3 As New PointDouble
        Dim dir1 As Double
        Dim isbeg1 As Boolean = False
        Dim isbeg2 As Boolean = False
        Dim dir2 As Double
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(0))
        blk.GetBegEndPoint(PP0, PP1)
        If IsSamePoint(PP0, pt) Then
            isbeg1 = True
            dir1 = GetLineAngle(PP1, pt)
        Else
            dir1 = GetLineAngle(PP0, pt)
        End If
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(1))
        blk.GetBegEndPoint(PP2, PP3)
        If IsSamePoint(PP2, pt) Then
            isbeg2 = True
            dir2 = GetLineAngle(PP3, pt)
        Else
            dir2 = GetLineAngle(PP2, pt)
        End If
        Dim ps1(1) As PointDouble
        Dim ret(1) As PointDouble
        If isbeg1 Then
            If isbeg2 Then
                ps1(0) = PP1
                ps1(1) = PP3
            Else
                ps1(0) = PP1
                ps1(1) = PP2
            End If
        Else
            If isbeg2 Then
                ps1(0) = PP0
                ps1(1) = PP3
            Else
                ps1(0) = PP0
                ps1(1) = PP2
            End If
        End If
        ret = ps1
        MinPointToX(ps1)
        ' ZJflag is 1 when ret(0) matches ps1(0) after MinPointToX and -1 otherwise. It takes the
        ' place of maxLen here and also tells ApendZJPC which side gets the extra lines.
        ZJflag = -1
        If IsSamePoint(ret(0), ps1(0)) Then
            ZJflag = 1
        End If
        Dim tmpLen0, tmpLen1, len3, len4, len5 As Integer
        ' With param = {800,100,700,500,50}: tmpLen0 is 100, tmpLen1 800, len3 50, len4 500 and
        ' len5 700. So ps(10) lies 500 to the side instead of 50 as in GetZJPCps, while ps(15)
        ' still lies 550 to the side.
        tmpLen0 = param(1)
        tmpLen1 = param(0)
        len3 = param(4)
        len4 = param(3)
        len5 = param(2)

        Dim PStart As PointDouble = GetExtendPt(pt, dir1, len1 - WallPly2)
        Dim PEnd As PointDouble = GetExtendPt(pt, dir2, len2 - WallPly1)
        ' wallAngle is written to the ByRef argument so ApendZJPC can choose the side for its
        ' extra lines.
        wallAngle = GetTowLinesAngle(PStart, PEnd, pt)
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, dir1, len1)
        ps(2) = GetExtendPt(pt, dir2, len2)
        ' The layout matches GetZJPCps branch for branch: below 180, ZJflag = 1 puts tmpLen1 on
        ' the first wall, and above 180 it puts len5 there.
        If wallAngle < 180 Then
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, len5)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        ElseIf wallAngle > 180 Then
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ' Above 180 with ZJflag = 1, the first wall's outer run is len5 and the second's
                ' is tmpLen1.
                ps(14) = GetExtendPt(ps(9), dir1, len5)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)

                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        Else
            ' Straight angle: the tool is reset and ps is only partly filled.
            SetInitState()
        End If
    End Sub
    ''' <summary>
    ''' Routine for value 66. It has the same outputs as GetZJLPCps and maps tmpLen1 = param(2),
    ''' len5 = param(0), len3 = param(4), len4 = param(3).
    ''' </summary>
    Private Sub GetZJRPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer)
        Dim Type As Integer = GetCurType()
        If Type = -1 Then Exit Sub
        Dim param() As Integer = Nothing
        GetMapInfoById(GetPubId(Type), param)
        If param Is Nothing Then Exit Sub
        Dim WallPly1 As Integer = GetWallPlyByFid(fno, fid1)
        Dim WallPly2 As Integer = GetWallPlyByFid(fno, fid2)
        If WallPly1 = -1 Then Exit Sub
        If WallPly2 = -1 Then Exit Sub
        WallPly1 = WallPly1 / 2
        WallPly2 = WallPly2 / 2
        Dim blk As GraphicsBlock
        Dim PP0 As New PointDouble
        Dim PP1 As New PointDouble
        Dim PP2 As New PointDouble
        Dim PP3 As New PointDouble
        Dim dir1 As Double
        Dim isbeg1 As Boolean = False
        Dim isbeg2 As Boolean = False
        Dim dir2 As Double
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(0))
        blk.GetBegEndPoint(PP0, PP1)
        If IsSamePoint(PP0, pt) Then
            isbeg1 = True
            dir1 = GetLineAngle(PP1, pt)
        Else
            dir1 = GetLineAngle(PP0, pt)
        End If
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(1))
        blk.GetBegEndPoint(PP2, PP3)
        If IsSamePoint(PP2, pt) Then
            isbeg2 = True
            dir2 = GetLineAngle(PP3, pt)
        Else
            dir2 = GetLineAngle(PP2, pt)
        End If
        Dim ps1(1) As PointDouble
        Dim ret(1) As PointDouble
        If isbeg1 Then
            If isbeg2 Then
                ps1(0) = PP1
                ps1(1) = PP3
            Else
                ps1(0) = PP1
                ps1(1) = PP2
            End If
        Else
            If isbeg2 Then
                ps1(0) = PP0
                ps1(1) = PP3
            Else
                ps1(0) = PP0
                ps1(1) = PP2
            End If
        End If
        ret = ps1
        MinPointToX(ps1)
        ZJflag = -1
        If IsSamePoint(ret(0), ps1(0)) Then
            ZJflag = 1
        End If
        Dim tmpLen0, tmpLen1, len3, len4, len5 As Integer
        ' With param = {800,100,700,500,50}: tmpLen0 is 100, tmpLen1 700, len5 800, len4 500 and
        ' len3 50.
        tmpLen0 = param(1)
        tmpLen1 = param(2)
        len3 = param(4)
        len4 = param(3)
        len5 = param(0)

        Dim PStart As PointDouble = GetExtendPt(pt, dir1, len1 - WallPly2)
        Dim PEnd As PointDouble = GetExtendPt(pt, dir2, len2 - WallPly1)
        wallAngle = GetTowLinesAngle(PStart, PEnd, pt)
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, dir1, len1)
        ps(2) = GetExtendPt(pt, dir2, len2)
        If wallAngle < 180 Then
            ' Here ZJflag = 1 below 180 puts len5 on the first wall. Since len5 and tmpLen1 also
            ' trade catalogue slots, the first wall still gets param(0), 800 in the example, so
            ' this routine yields the same points as GetZJLPCps for the same input.
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, len5)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        ElseIf wallAngle > 180 Then

            ' Above 180 with ZJflag = 1, the first wall's outer run is tmpLen1, which is param(2),
            ' and the second's is len5, which is param(0).
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, len5)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)

                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ps(14) = GetExtendPt(ps(9), dir1, len5)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len3)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len3)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        Else
            ' Straight angle: the tool is reset and ps is only partly filled.
            SetInitState()
        End If
    End Sub
    ''' <summary>
    ''' Routine for value 67. Its mapping (len3 = param(2), len4 = param(3), len5 = param(4)) and
    ''' its outer offset len4 + len5 give the same points as GetZJLPCps for the same input. Like
    ''' GetZJPCps, it keeps the angle and the side flag local and does not return them.
    ''' </summary>
    Private Sub GetZJDPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble)
        Dim Type As Integer = GetCurType()
        If Type = -1 Then Exit Sub
        Dim param() As Integer = Nothing
        GetMapInfoById(GetPubId(Type), param)
        If param Is Nothing Then Exit Sub
        Dim WallPly1 As Integer = GetWallPlyByFid(fno, fid1)
        Dim WallPly2 As Integer = GetWallPlyByFid(fno, fid2)
        If WallPly1 = -1 Then Exit Sub
        If WallPly2 = -1 Then Exit Sub
        WallPly1 = WallPly1 / 2
        WallPly2 = WallPly2 / 2
        Dim blk As GraphicsBlock
        Dim PP0 As New PointDouble
        Dim PP1 As New PointDouble
        Dim PP2 As New PointDouble
        Dim PP3 As New PointDouble
        Dim dir1 As Double
        Dim isbeg1 As Boolean = False
        Dim isbeg2 As Boolean = False
        Dim dir2 As Double
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(0))
        blk.GetBegEndPoint(PP0, PP1)
        If IsSamePoint(PP0, pt) Then
            isbeg1 = True
            dir1 = GetLineAngle(PP1, pt)
        Else
            dir1 = GetLineAngle(PP0, pt)
        End If
        blk = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO), LockFids(1))
        blk.GetBegEndPoint(PP2, PP3)
        If IsSamePoint(PP2, pt) Then
            isbeg2 = True
            dir2 = GetLineAngle(PP3, pt)
        Else
            dir2 = GetLineAngle(PP2, pt)
        End If
        Dim ps1(1) As PointDouble
        Dim ret(1) As PointDouble
        If isbeg1 Then
            If isbeg2 Then
                ps1(0) = PP1
                ps1(1) = PP3
            Else
                ps1(0) = PP1
                ps1(1) = PP2
            End If
        Else
            If isbeg2 Then
                ps1(0) = PP0
                ps1(1) = PP3
            Else
                ps1(0) = PP0
                ps1(1) = PP2
            End If
        End If
        ret = ps1
        MinPointToX(ps1)
        Dim tmpLen0, tmpLen1, len3, len4, len5 As Integer
        Dim maxLen As Integer = -1
        If IsSamePoint(ret(0), ps1(0)) Then
            maxLen = 1
        End If
        ' Example with param = {800,100,700,500,50}: tmpLen0 is 100, tmpLen1 800, len3 700, len4
        ' 500 and len5 50, so the outer offset is 550 and the runs are 800 and 700.
        tmpLen0 = param(1)
        tmpLen1 = param(0)
        len3 = param(2)
        len4 = param(3)
        len5 = param(4)

        Dim PStart As PointDouble = GetExtendPt(pt, dir1, len1 - WallPly2)
        Dim PEnd As PointDouble = GetExtendPt(pt, dir2, len2 - WallPly1)
        Dim wallAngle As Double = GetTowLinesAngle(PStart, PEnd, pt)
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, dir1, len1)
        ps(2) = GetExtendPt(pt, dir2, len2)
        ' maxLen = 1 below 180 gives tmpLen1 on the first wall and len3 on the second; the other
        ' branches swap or flip as in GetZJPCps.
        If wallAngle < 180 Then
            If maxLen = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len5)
                ps(16) = GetExtendPt(ps(11), dir2, len3)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len5)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)
                ps(6) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)
                ps(10) = GetExtendPt(ps(9), dir1 - 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 + 90, len4)
                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)
                ps(14) = GetExtendPt(ps(9), dir1, len3)
                ps(15) = GetExtendPt(ps(14), dir1 - 90, len4 + len5)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 + 90, len4 + len5)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        ElseIf wallAngle > 180 Then
            If maxLen = 1 Then
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)
                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ps(14) = GetExtendPt(ps(9), dir1, len3)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len5)
                ps(16) = GetExtendPt(ps(11), dir2, tmpLen1)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len5)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            Else
                ps(3) = GetExtendPt(ps(1), dir1 - 90, WallPly1)
                ps(4) = GetExtendPt(ps(2), dir2 + 90, WallPly2)
                Dim pt1 As PointDouble = GetExtendPt(ps(3), dir1, 1000)
                Dim pt2 As PointDouble = GetExtendPt(ps(4), dir2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), pt1, ps(4), pt2)

                ps(6) = GetExtendPt(ps(1), dir1 + 90, WallPly1)
                ps(7) = GetExtendPt(ps(2), dir2 - 90, WallPly2)
                pt1 = GetExtendPt(ps(6), dir1, 1000)
                pt2 = GetExtendPt(ps(7), dir2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), pt1, ps(7), pt2)

                ps(9) = GetExtendPt(ps(6), dir1, tmpLen0)

                ps(10) = GetExtendPt(ps(9), dir1 + 90, len4)
                ps(11) = GetExtendPt(ps(7), dir2, tmpLen0)
                ps(12) = GetExtendPt(ps(11), dir2 - 90, len4)

                pt1 = GetExtendPt(ps(10), dir1, 1000)
                pt2 = GetExtendPt(ps(12), dir2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), pt1, ps(12), pt2)

                ps(14) = GetExtendPt(ps(9), dir1, tmpLen1)

                ps(15) = GetExtendPt(ps(14), dir1 + 90, len4 + len5)
                ps(16) = GetExtendPt(ps(11), dir2, len3)
                ps(17) = GetExtendPt(ps(16), dir2 - 90, len4 + len5)
                pt1 = GetExtendPt(ps(15), dir1, 1000)
                pt2 = GetExtendPt(ps(17), dir2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), pt1, ps(17), pt2)
            End If
        Else
            ' Straight angle: the tool is reset and ps is only partly filled.
            SetInitState()
        End If
    End Sub
    ''' <summary>
    ''' Turns the 19 points into one component record on three layers. Sixteen base lines trace the
    ''' wall faces and two stepped outlines; graph types 65 and 66 add four lines on one side, and
    ''' type 67 adds them on both sides. The catalogue parameters are read again for the extra
    ''' lines, and a missing parameter array or point array ends the routine without adding
    ''' anything.
    ''' </summary>
    Private Sub ApendZJPC(ByVal tempType As Integer, ByVal ps() As PointDouble, ByVal wallAng As Double, ByVal flag As Integer)
        Dim Ps1() As PointDouble
        ' graphyType comes from GetGraphytype for the catalogue id, not from column 4, so the
        ' extra lines depend on the catalogue entry.
        Dim graphyType As Integer = GetGraphytype(GetPubId(tempType))
        Dim currentSta As Integer
        Dim GraphsPC() As PolyLineBlock
        Dim pcFno As Integer
        Dim ZJParam() As Integer = Nothing
        GetMapInfoById(GetPubId(tempType), ZJParam)
        If ZJParam Is Nothing Then Exit Sub
        If ps Is Nothing Then Exit Sub
        Ps1 = Nothing
        ' Base lines: the two runs from the corner, the face lines through ps(3), ps(5) and ps(4),
        ' the joins ps(3) to ps(6) and ps(4) to ps(7), the lines from ps(8) to ps(14) and ps(16),
        ' and the stepped outlines ps(9)-ps(10)-ps(13)-ps(12)-ps(11) and
        ' ps(14)-ps(15)-ps(18)-ps(17)-ps(16).
        ReDim GraphsPC(15)
        GraphsPC(0) = LineObj(ps(0), ps(1))
        GraphsPC(1) = LineObj(ps(0), ps(2))
        GraphsPC(2) = LineObj(ps(5), ps(3))
        GraphsPC(3) = LineObj(ps(5), ps(4))
        GraphsPC(4) = LineObj(ps(3), ps(6))
        GraphsPC(5) = LineObj(ps(4), ps(7))
        GraphsPC(6) = LineObj(ps(8), ps(14))
        GraphsPC(7) = LineObj(ps(8), ps(16))
        GraphsPC(8) = LineObj(ps(9), ps(10))
        GraphsPC(9) = LineObj(ps(10), ps(13))
        GraphsPC(10) = LineObj(ps(13), ps(12))
        GraphsPC(11) = LineObj(ps(12), ps(11))
        GraphsPC(12) = LineObj(ps(14), ps(15))
        GraphsPC(13) = LineObj(ps(15), ps(18))
        GraphsPC(14) = LineObj(ps(18), ps(17))
        GraphsPC(15) = LineObj(ps(17), ps(16))
        Dim lineAngle As Double
        Dim startPoint, endPoint As Double
        ' Graph types other than 65, 66 and 67 keep only the 16 base lines and leave Ps1 as
        ' Nothing.
        Select Case graphyType
            Case (65)

                lineAngle = 0
                ' ReDim Preserve on a Nothing array creates it; GraphsPC grows to 20 entries and
                ' keeps the base lines.
                ReDim Preserve Ps1(4)
                ReDim Preserve GraphsPC(19)

                ' Type 65 puts the extra lines on the first wall's side (ps(9), ps(10), ps(14))
                ' when the angle is below 180 with flag 1, or 180 and above with any other flag,
                ' and on the second wall's side otherwise. With values 64 and 67 the caller passes
                ' angle 0 and flag 0, so the second wall's side is used.
                If wallAng < 180 Then
                    If flag = 1 Then
                        ' Points are laid off along the angle GetLineAngle gives for ps(10) and
                        ' ps(9). Example with param(3) = 500 and param(4) = 50: Ps1(0) lies 50
                        ' from ps(10), Ps1(1) and Ps1(2) lie 1100/3, about 366.7, from ps(14) and
                        ' ps(9), and Ps1(3) and Ps1(4) lie 550/3, about 183.3, from them. The
                        ' integer sum is doubled before the division, and / gives a Double.
                        lineAngle = GetLineAngle(ps(10), ps(9))
                        Ps1(0) = GetExtendPt(ps(10), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        ' Four lines: Ps1(0) back to ps(10), Ps1(0) to Ps1(1), Ps1(2) to Ps1(3),
                        ' and Ps1(4) to ps(14).
                        GraphsPC(16) = LineObj(Ps1(0), ps(10))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(14))
                    Else
                        ' The second wall's side uses the same rule with ps(12), ps(11) and ps(16)
                        ' in place of ps(10), ps(9) and ps(14).
                        lineAngle = GetLineAngle(ps(12), ps(11))
                        Ps1(0) = GetExtendPt(ps(12), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(12))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(16))
                    End If
                Else
                    If flag = 1 Then
                        lineAngle = GetLineAngle(ps(12), ps(11))
                        Ps1(0) = GetExtendPt(ps(12), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(12))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(16))
                    Else
                        lineAngle = GetLineAngle(ps(10), ps(9))
                        Ps1(0) = GetExtendPt(ps(10), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(10))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(14))
                    End If
                End If

            ' Type 66 uses the same four-line pattern, but for every angle and flag it picks the
            ' side that type 65 does not.
            Case (66)
                lineAngle = 0
                ReDim Preserve Ps1(4)
                ReDim Preserve GraphsPC(19)

                If wallAng < 180 Then
                    If flag = 1 Then
                        lineAngle = GetLineAngle(ps(12), ps(11))
                        Ps1(0) = GetExtendPt(ps(12), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(12))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(16))
                    Else
                        lineAngle = GetLineAngle(ps(10), ps(9))
                        Ps1(0) = GetExtendPt(ps(10), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(10))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(14))
                    End If
                Else
                    If flag = 1 Then
                        lineAngle = GetLineAngle(ps(10), ps(9))
                        Ps1(0) = GetExtendPt(ps(10), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(14), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(9), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(10))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(14))
                    Else
                        lineAngle = GetLineAngle(ps(12), ps(11))
                        Ps1(0) = GetExtendPt(ps(12), lineAngle, ZJParam(4))
                        Ps1(1) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(2) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                        Ps1(3) = GetExtendPt(ps(16), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        Ps1(4) = GetExtendPt(ps(11), lineAngle, (ZJParam(4) + ZJParam(3)) / 3)
                        GraphsPC(16) = LineObj(Ps1(0), ps(12))
                        GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                        GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                        GraphsPC(19) = LineObj(Ps1(4), ps(16))
                    End If
                End If

            ' Type 67 adds the pattern on both sides, 24 lines in all, without looking at the
            ' angle or the flag; startPoint and endPoint hold the two direction angles.
            Case (67)
                ReDim Preserve Ps1(9)
                ReDim Preserve GraphsPC(23)

                startPoint = GetLineAngle(ps(10), ps(9))
                Ps1(0) = GetExtendPt(ps(10), startPoint, ZJParam(4))
                Ps1(1) = GetExtendPt(ps(14), startPoint, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                Ps1(2) = GetExtendPt(ps(9), startPoint, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                Ps1(3) = GetExtendPt(ps(14), startPoint, (ZJParam(4) + ZJParam(3)) / 3)
                Ps1(4) = GetExtendPt(ps(9), startPoint, (ZJParam(4) + ZJParam(3)) / 3)
                GraphsPC(16) = LineObj(Ps1(0), ps(10))
                GraphsPC(17) = LineObj(Ps1(0), Ps1(1))
                GraphsPC(18) = LineObj(Ps1(2), Ps1(3))
                GraphsPC(19) = LineObj(Ps1(4), ps(14))

                endPoint = GetLineAngle(ps(12), ps(11))
                Ps1(5) = GetExtendPt(ps(12), endPoint, ZJParam(4))
                Ps1(6) = GetExtendPt(ps(16), endPoint, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                Ps1(7) = GetExtendPt(ps(11), endPoint, (ZJParam(4) + ZJParam(3)) * 2 / 3)
                Ps1(8) = GetExtendPt(ps(16), endPoint, (ZJParam(4) + ZJParam(3)) / 3)
                Ps1(9) = GetExtendPt(ps(11), endPoint, (ZJParam(4) + ZJParam(3)) / 3)
                GraphsPC(20) = LineObj(Ps1(5), ps(12))
                GraphsPC(21) = LineObj(Ps1(5), Ps1(6))
                GraphsPC(22) = LineObj(Ps1(7), Ps1(8))
                GraphsPC(23) = LineObj(Ps1(9), ps(16))
        End Select

        ' A new id from ProjFid.NextVal and the status from ApendLayParam tag the component; all
        ' three layer writes share myRec and PenCode.
        pcFno = ProjFid.NextVal
        currentSta = ApendLayParam()
        Dim myRec As New GraphyRec
        myRec.Fid = pcFno
        myRec.Type = tempType
        myRec.Caption = GetNameByType(tempType)
        myRec.Status = currentSta
        ' ObjDefs is the three-point path first end, corner, second end, added as lines on
        ' RealMCNO.
        Dim ObjDefs(2) As PointDouble
        ObjDefs(0) = ps(1)
        ObjDefs(1) = ps(0)
        ObjDefs(2) = ps(2)
        Dim PenCode As Integer = GetLayPenCode(myRec.Type)

        AddLines(RealMCNO, myRec, CadObj, ObjDefs, PenCode, 0)
        ' All base and extra lines go into a single union on RealMCNO1, with no second set of
        ' lines.
        AddUnion(RealMCNO1, myRec, CadObj, GraphsPC, Nothing, PenCode, 0)
        ' The label uses two midpoints, of ps(9)-ps(10) and of ps(8)-ps(13). CInt rounds each
        ' coordinate half to even, so 12.5 becomes 12 and 13.5 becomes 14.
        FontPC(RealMFCNO, myRec, CadObj, New PointDouble(CInt((ps(9).x + ps(10).x) / 2), CInt((ps(9).y + ps(10).y) / 2)), New PointDouble(CInt((ps(8).x + ps(13).x) / 2), CInt((ps(8).y + ps(13).y) / 2)), PenCode)
    End Sub

End Class
