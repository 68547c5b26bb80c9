' Extends walls so that they meet inside selected columns. The user selects columns, right-clicks
' and enters an extension value. ExtendWall then enlarges each column outline by that value and
' collects the walls on RealQCNO whose center lines overlap it. It intersects every pair of those
' walls with GetTowObjPt, and for each wall it keeps, in a per-fid Collection, the farthest
' meeting point found beyond the wall's own length. GetColObj then supplies the wall objects and
' types so that each wall with a recorded point is redrawn up to it; PoleFno must be set by
' SetInitState before ExtendWall reads columns from it.
Imports System.Math
Public Class WallExtendClass
    Inherits WallClass
    ''' <summary>
    ''' Layer number of the columns being selected; ExtendWall reads each column object from this
    ''' layer by fid.
    ''' </summary>
    Dim PoleFno As Integer
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    
    Private Sub SetInitState()
        ' The column layer number is resolved for the paper of the current drawing, and the
        ' selection tool accepts objects on it and on the next layer number, PoleFno + 1.
        PoleFno = GetRealCNO(Func.PaperClass.GetPaperId(1, Func.PaperClass.Getlayerfrom(CadObj.CurPaper)), PoleClass.ZCNO)
        ReDim CNOArry(1)
        CNOArry(0) = PoleFno
        CNOArry(1) = PoleFno + 1
        CadObj.SetTool(CadLib.ToolInfo.SelectObj, CNOArry)
        ' The prompts ask the user to select columns.
        CadObj.SetTipInfo(CadLib.TipType.LeftInfo, "请选择柱")
        CadObj.SetStatusTip("请选择柱")
        CadObj.SetCursor(CadLib.CursorType.DrawLine)
        ' Clearing trace points and the selection makes each run start from an empty column
        ' selection.
        CadObj.ResetTracePS()
        CadObj.ClearSelected()
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' With no column selected, a right click only resets the command; KeyPress ignores the key
        ' it gets and calls ResetState.
        If CadObj.SelectFid Is Nothing Then
            KeyPress(27)
        Else
            Dim exdlg As New ExtendDlg
            ' Cancelling the dialog also just resets the command.
            If exdlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                KeyPress(27)
            Else
                ' The dialog's text becomes the extension amount handed to ExtendWall, which
                ' passes it to GetExtenGraphy to enlarge each column outline.
                Dim extendvalue As Integer = CInt(exdlg.txtMaxValue.Text)
                CadObj.NewStep()
                Dim msp As New Func.MarqueeProgressClass
                msp.StartProgress("正在墙在柱内相交...")
                ' An error inside ExtendWall is shown to the user, and the column selection is
                ' then reset.
                Try
                    Dim fids() As Integer = Nothing
                    ' FilterFid reduces the selected fids to the list ExtendWall works through; a
                    ' Nothing list makes ExtendWall return at once.
                    FilterFid(CadObj.SelectFid, fids)
                    ExtendWall(fids, extendvalue)
                    ' Re-arming the column selection here lets the user extend walls at further
                    ' columns without restarting the command.
                    SetInitState()
                Catch ex As Exception
                    Windows.Forms.MessageBox.Show(ex.Message)
                    SetInitState()
                Finally
                    msp.EndProgress()
                End Try
                msp.EndProgress()
            End If
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Left clicks only add to the selection; the wall work runs on the right click.
        CadObj.GetSelectedObj()
    End Sub
    Public Overrides Sub Leave()

    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Returns the first meeting point of the two walls' center lines that lies inside path, or
    ''' Nothing. Candidates are tested in the order the intersection helpers return them. IsParallel
    ''' is set for collinear lines and for a pair of arcs on the same circle.
    ''' </summary>
    Private Function GetTowObjPt(ByVal Obj1 As CadLib.GraphicsBlock, ByVal Obj2 As CadLib.GraphicsBlock, ByVal path As Drawing.Drawing2D.GraphicsPath, ByRef IsParallel As Boolean) As CadLib.PointDouble
        Dim pts() As CadLib.PointDouble = Nothing
        If TypeOf Obj1 Is CadLib.PolyLineBlock Then
            Dim Pt1 As CadLib.PointDouble
            Dim Pt2 As CadLib.PointDouble
            Call Obj1.GetBegEndPoint(Pt1, Pt2)
            If TypeOf Obj2 Is CadLib.PolyLineBlock Then
                Dim pt3 As CadLib.PointDouble
                Dim pt4 As CadLib.PointDouble
                Call Obj2.GetBegEndPoint(pt3, pt4)
                ' A Nothing result means the two lines give no single crossing, and the walls are
                ' then tested for lying on one line.
                Dim ret As CadLib.PointDouble = Func.ComponentMath.GetTowLineIntersecPt(Pt1, Pt2, pt3, pt4)
                If Func.ComponentMath.IsPtDblNothing(ret) Then
                    If Func.ComponentMath.IsOnSameLine(Pt1, Pt2, pt3, pt4) Then
                        ReDim pts(1)
                        ' For collinear walls the candidates are the second wall's endpoints, so
                        ' the result is the first of them that lies in the column outline.
                        pts(0) = pt3
                        pts(1) = pt4
                        IsParallel = True
                    Else
                        Return Nothing
                    End If
                Else
                    ReDim pts(0)
                    pts(0) = ret
                End If
            Else
                Dim oriPt2 As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                Dim raduis2 As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                Dim S1 As Double
                ' Stored arc angles are mirrored as 360 minus the value, so the stored end angle
                ' becomes the lower bound and the stored start angle the upper; an arc stored from
                ' 30 to 120 is passed as 240 to 330.
                S1 = 360 - CType(Obj2, CadLib.ArcBlock).EndAng
                Dim S2 As Double
                S2 = 360 - CType(Obj2, CadLib.ArcBlock).StartAng
                Func.ComponentMath.GetArcLineIntersectPt(Pt1, Pt2, oriPt2, raduis2, S1, S2, pts)
            End If
        Else
            Dim oriPt1 As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
            Dim raduis1 As Double = Func.ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            Dim E1 As Double
            E1 = 360 - CType(Obj1, CadLib.ArcBlock).EndAng

            Dim S2 As Double
            S2 = 360 - CType(Obj1, CadLib.ArcBlock).StartAng
            If TypeOf Obj2 Is CadLib.PolyLineBlock Then
                Dim Pt1 As CadLib.PointDouble
                Dim Pt2 As CadLib.PointDouble
                Call Obj2.GetBegEndPoint(Pt1, Pt2)
                Func.ComponentMath.GetArcLineIntersectPt(Pt1, Pt2, oriPt1, raduis1, E1, S2, pts)

            Else
                Dim oriPt2 As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
                Dim raduis2 As Double = Func.ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
                Dim E2 As Double
                E2 = 360 - CType(Obj2, CadLib.ArcBlock).EndAng
                Dim S1 As Double
                S1 = 360 - CType(Obj2, CadLib.ArcBlock).StartAng
                Func.ComponentMath.GetTowArcIntersectPt(oriPt1, raduis1, E1, S2, oriPt2, raduis2, E2, S1, pts)
                ' This flag is set only when the two arcs lie on the same circle, so crossing
                ' arcs are handled as a crossing in ExtendWall.
                IsParallel = (Func.ComponentMath.IsSamePoint(oriPt1, oriPt2) AndAlso Abs(raduis1 - raduis2) < 1)
            End If
        End If
        ' The intersection helpers leave pts as Nothing when the two curves do not meet.
        If pts Is Nothing Then
            Return Nothing
        End If
        For cirdex As Integer = 0 To pts.Length - 1
            ' Only a point inside the enlarged column outline counts; it is tested after
            ' conversion by PointDblToPoint.
            If path.IsVisible(Func.ComponentMath.PointDblToPoint(pts(cirdex))) Then
                Return pts(cirdex)
            End If
        Next
        Return Nothing
    End Function
  
    ''' <summary>
    ''' For each column fid, builds the enlarged outline, finds walls overlapping it, and records
    ''' per wall the farthest meeting point with any other such wall; each wall that gained a point
    ''' is then redrawn ending there. A column whose object cannot be read, or whose outline box
    ''' holds no walls, is skipped.
    ''' </summary>
    Private Sub ExtendWall(ByVal fids() As Integer, ByVal extendValue As Integer)
        If fids Is Nothing Then
            Exit Sub
        End If
        For loopnum As Integer = 0 To fids.Length - 1
            Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(PoleFno, fids(loopnum))
            If obj Is Nothing Then Continue For
            Dim ExtenGraph As CadLib.GraphicsBlock = Nothing
            ' ExtenGraph is the column outline enlarged by extendValue; its path is what
            ' GetTowObjPt tests meeting points against, and its bounding box limits the wall
            ' query.
            Call Func.LayerObjectClass.GetExtenGraphy(CadObj, obj, extendValue, ExtenGraph)
            Dim path As New Drawing.Drawing2D.GraphicsPath
            Call Func.LayerObjectClass.GraphyTransPath(ExtenGraph, path)
            Dim mbrvar As New CadLib.MBRVar
            Func.LayerObjectClass.GetMbrValue(ExtenGraph, mbrvar)
            Dim allobjfid() As Integer = Nothing
            ' The box query can return walls that only fall inside the rectangle, so each one is
            ' checked against the outline itself below.
            CadObj.GetLayerObj(RealQCNO, mbrvar.XMin, mbrvar.YMin, mbrvar.XMax, mbrvar.YMax, allobjfid)
            If allobjfid Is Nothing Then Continue For
            ' colRidex2 maps a wall fid, as a string key, to a two-item Collection: item 1 is the
            ' largest distance accepted so far and item 2 the cut point for it, or Nothing while
            ' none has been found.
            Dim colRidex2 As New Collection
            Dim firstridex As Integer
            ' The outer loop stops one short of the end because each wall is paired only with the
            ' walls after it; the last wall is still reached as a second wall.
            For firstridex = 0 To allobjfid.Length - 2
                ' A fid set to 0 was already found not to overlap the outline, so later passes
                ' skip it.
                If allobjfid(firstridex) = 0 Then Continue For
                Dim firstObj As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO, allobjfid(firstridex))
                If Not Func.OverlayClass.IsLineOverAreaGraphy(firstObj, ExtenGraph) Then
                    allobjfid(firstridex) = 0
                    Continue For
                End If
                Dim firstpt1 As CadLib.PointDouble
                Dim firstpt2 As CadLib.PointDouble
                Func.ComponentMath.GetBegEndPt(firstObj, firstpt1, firstpt2)
                If Not colRidex2.Contains(CStr(allobjfid(firstridex))) Then
                    Dim childCol As New Collection
                    ' Starting item 1 at the wall's own length means a meeting point is accepted
                    ' only when it lies farther from an endpoint than the wall is long, that is,
                    ' beyond the wall's end.
                    childCol.Add(firstObj.CalcLen())
                    childCol.Add(Nothing)
                    colRidex2.Add(childCol, CStr(allobjfid(firstridex)))
                    'colridex 记录每个方向切的最大距离
                End If
                Dim secondridex As Integer
                For secondridex = firstridex + 1 To allobjfid.Length - 1
                    Dim SecondObj As CadLib.GraphicsBlock = CadObj.GetObjValue(RealQCNO, allobjfid(secondridex))
                    If Not Func.OverlayClass.IsLineOverAreaGraphy(SecondObj, ExtenGraph) Then
                        allobjfid(secondridex) = 0
                        Continue For
                    End If
                    If Not colRidex2.Contains(CStr(allobjfid(secondridex))) Then
                        Dim childCol As New Collection
                        childCol.Add(SecondObj.CalcLen())
                        childCol.Add(Nothing)
                        colRidex2.Add(childCol, CStr(allobjfid(secondridex)))
                    End If
                    Dim IsParallel As Boolean = False
                    ' IsParallel comes back True for collinear lines or arcs on one circle; scpts
                    ' is Nothing when no meeting point lies in the outline, and the pair is then
                    ' skipped.
                    Dim scpts As CadLib.PointDouble = GetTowObjPt(firstObj, SecondObj, path, IsParallel)
                    If Func.ComponentMath.IsPtDblNothing(scpts) Then
                        Continue For
                    End If
                    If TypeOf firstObj Is CadLib.PolyLineBlock Then
                        Dim firstchildCol As Collection = DirectCast(colRidex2(CStr(allobjfid(firstridex))), Collection)
                        Dim maxLen As Double = CDbl(firstchildCol(1))
                        ' A collinear hit is stored without raising item 1, and only while item 1
                        ' is under the wall's length plus 1. For a length of 100, item 1 starting
                        ' at 100 passes, but once a crossing has raised it to 120 the earlier
                        ' crossing is kept.
                        If IsParallel Then
                            If maxLen < firstObj.CalcLen() + 1 Then
                                firstchildCol.Clear()
                                firstchildCol.Add(maxLen)
                                firstchildCol.Add(scpts)
                            End If
                        Else
                            Dim firstpt1Len As Double = Func.ComponentMath.CalcDistance(firstpt1, scpts)
                            Dim fistpt2Len As Double = Func.ComponentMath.CalcDistance(firstpt2, scpts)
                            ' Example: a wall from (0,0) to (100,0) with item 1 at 100 meets
                            ' another wall at (120,0); the distances are 120 and 20, and 120
                            ' exceeds 100, so item 1 becomes 120 and (120,0) is stored. A meeting
                            ' at (50,0) gives 50 and 50 and is ignored.
                            If firstpt1Len > maxLen OrElse fistpt2Len > maxLen Then
                                If firstpt1Len > fistpt2Len Then
                                    maxLen = firstpt1Len
                                Else
                                    maxLen = fistpt2Len
                                End If
                                firstchildCol.Clear()
                                firstchildCol.Add(maxLen)
                                firstchildCol.Add(scpts)
                            End If
                        End If
                    Else
                        ' In the arc branch, each Continue For also skips the second wall's update
                        ' for this pair, unlike the polyline branch.
                        Dim firstchildCol As Collection = DirectCast(colRidex2(CStr(allobjfid(firstridex))), Collection)
                        Dim maxLen As Double = CDbl(firstchildCol(1))
                        If IsParallel Then
                            If maxLen > firstObj.CalcLen() + 1 Then
                                Continue For
                            Else
                                firstchildCol.Clear()
                                firstchildCol.Add(maxLen)
                                firstchildCol.Add(scpts)
                                Continue For
                            End If
                        Else
                            Dim oripoint As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(firstObj.DblMbr)
                            ' The meeting point's angle is compared with the mirrored bounds.
                            ' Above the upper bound, the arc length is measured from the lower
                            ' bound to that angle; below the lower bound, from that angle to the
                            ' upper bound; a point within the arc's own span is skipped.
                            Dim firststartAngel As Double = Func.ComponentMath.GetArcAngleByPt(oripoint, Func.ComponentMath.GetRadiusByMbr(firstObj.DblMbr), (360 - CType(firstObj, CadLib.ArcBlock).EndAng), (360 - CType(firstObj, CadLib.ArcBlock).StartAng), scpts)
                            Dim firstArclen As Double = 0
                            If firststartAngel > 360 - CType(firstObj, CadLib.ArcBlock).StartAng Then
                                firstArclen = Func.ComponentMath.GetArcLen(oripoint, Func.ComponentMath.GetRadiusByMbr(firstObj.DblMbr), (360 - CType(firstObj, CadLib.ArcBlock).EndAng), firststartAngel)
                            ElseIf firststartAngel < (360 - CType(firstObj, CadLib.ArcBlock).EndAng) Then
                                firstArclen = Func.ComponentMath.GetArcLen(oripoint, Func.ComponentMath.GetRadiusByMbr(firstObj.DblMbr), firststartAngel, (360 - CType(firstObj, CadLib.ArcBlock).StartAng))
                            Else

                                Continue For
                            End If
                            ' Only an arc length greater than item 1, which starts as the arc's
                            ' own length, records the point.
                            If firstArclen > maxLen Then
                                maxLen = firstArclen
                                firstchildCol.Clear()
                                firstchildCol.Add(maxLen)
                                firstchildCol.Add(scpts)
                            Else
                                Continue For
                            End If
                        End If
                    End If
                    ' The second wall gets the same treatment with the same meeting point, so one
                    ' crossing can extend both walls of the pair.
                    Dim secondpt1 As CadLib.PointDouble
                    Dim secondpt2 As CadLib.PointDouble
                    Func.ComponentMath.GetBegEndPt(SecondObj, secondpt1, secondpt2)
                    If TypeOf SecondObj Is CadLib.PolyLineBlock Then
                        Dim SecondchildCol As Collection = DirectCast(colRidex2(CStr(allobjfid(secondridex))), Collection)
                        Dim SecondmaxLen As Double = CDbl(SecondchildCol(1))
                        If IsParallel Then
                            If SecondmaxLen < SecondObj.CalcLen() + 1 Then
                                SecondchildCol.Clear()
                                SecondchildCol.Add(SecondmaxLen)
                                SecondchildCol.Add(scpts)
                            End If
                        End If
                        ' For a polyline second wall the endpoint distance test runs even after a
                        ' collinear hit, against the unchanged item 1.
                        Dim Secondpt1Len As Double = Func.ComponentMath.CalcDistance(secondpt1, scpts)
                        Dim Secondpt2Len As Double = Func.ComponentMath.CalcDistance(secondpt2, scpts)
                        If Secondpt1Len > SecondmaxLen OrElse Secondpt2Len > SecondmaxLen Then
                            If Secondpt1Len > Secondpt2Len Then
                                SecondmaxLen = Secondpt1Len
                            Else
                                SecondmaxLen = Secondpt2Len
                            End If
                            SecondchildCol.Clear()
                            SecondchildCol.Add(SecondmaxLen)
                            SecondchildCol.Add(scpts)
                        End If
                    Else
                        Dim SecondchildCol As Collection = DirectCast(colRidex2(CStr(allobjfid(secondridex))), Collection)
                        Dim SecondmaxLen As Double = CDbl(SecondchildCol(1))
                        If IsParallel Then
                            If SecondmaxLen < SecondObj.CalcLen() + 1 Then
                                SecondchildCol.Clear()
                                SecondchildCol.Add(SecondmaxLen)
                                SecondchildCol.Add(scpts)
                            End If
                        Else
                            Dim oripoint As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(SecondObj.DblMbr)
                            Dim Secondstartangel As Double = Func.ComponentMath.GetArcAngleByPt(oripoint, Func.ComponentMath.GetRadiusByMbr(SecondObj.DblMbr), (360 - CType(SecondObj, CadLib.ArcBlock).EndAng), (360 - CType(SecondObj, CadLib.ArcBlock).StartAng), scpts)
                            Dim SecondArclen As Double = 0
                            If Secondstartangel > 360 - CType(SecondObj, CadLib.ArcBlock).StartAng Then
                                SecondArclen = Func.ComponentMath.GetArcLen(oripoint, Func.ComponentMath.GetRadiusByMbr(SecondObj.DblMbr), (360 - CType(SecondObj, CadLib.ArcBlock).EndAng), Secondstartangel)
                            ElseIf Secondstartangel < (360 - CType(SecondObj, CadLib.ArcBlock).EndAng) Then
                                SecondArclen = Func.ComponentMath.GetArcLen(oripoint, Func.ComponentMath.GetRadiusByMbr(SecondObj.DblMbr), Secondstartangel, (360 - CType(SecondObj, CadLib.ArcBlock).StartAng))
                            Else
                                Continue For
                            End If
                            If SecondArclen > SecondmaxLen Then
                                SecondmaxLen = SecondArclen
                                SecondchildCol.Clear()
                                SecondchildCol.Add(SecondmaxLen)
                                SecondchildCol.Add(scpts)
                            End If

                        End If
                    End If



                Next
            Next
            Dim ObjsCol As Collection = Nothing
            Dim typesCol As Collection = Nothing
            ' GetColObj returns, keyed by fid, only the walls whose item 2 holds a cut point,
            ' together with their record types.
            GetColObj(RealQCNO, allobjfid, colRidex2, ObjsCol, typesCol)
            If ObjsCol Is Nothing Then Continue For
            Dim caidex As Integer
            For caidex = 0 To allobjfid.Length - 1
                ' Walls with no stored object or no cut point are left as they are.
                If Not ObjsCol.Contains(CStr(allobjfid(caidex))) Then Continue For
                Dim colridex As Collection = DirectCast(colRidex2(CStr(allobjfid(caidex))), Collection)
                If colridex(2) Is Nothing Then Continue For
                Dim relayer As New CadLib.GraphyRec
                Dim Cutobj As CadLib.GraphicsBlock = DirectCast(ObjsCol(CStr(allobjfid(caidex))), CadLib.GraphicsBlock)
                Dim walltype As Integer = CInt(typesCol(CStr(allobjfid(caidex))))
                Dim cutPt As CadLib.PointDouble = CType(colridex(2), CadLib.PointDouble)
                If TypeOf Cutobj Is CadLib.PolyLineBlock Then
                    Dim polylinebeg As CadLib.PointDouble
                    Dim polylineend As CadLib.PointDouble
                    Func.ComponentMath.GetBegEndPt(Cutobj, polylinebeg, polylineend)
                    Dim newpolylinebeg() As CadLib.PointDouble = Nothing
                    Dim newpolylineend() As CadLib.PointDouble = Nothing
                    Dim polyLen1 As Double = Func.ComponentMath.CalcDistance(polylinebeg, cutPt)
                    Dim polyLen2 As Double = Func.ComponentMath.CalcDistance(polylineend, cutPt)
                    Dim newbeg As CadLib.PointDouble
                    Dim newend As CadLib.PointDouble
                    ' The endpoint nearer the cut point is replaced and the farther one kept. For
                    ' a wall from (0,0) to (100,0) cut at (130,0), the distances are 130 and 30,
                    ' so the new wall runs from (0,0) to (130,0); cut at (-20,0), it runs from
                    ' (-20,0) to (100,0).
                    If polyLen1 > polyLen2 Then
                        newbeg = polylinebeg
                        newend = cutPt
                    Else
                        newbeg = cutPt
                        newend = polylineend
                    End If
                    ' DrawNewWall receives the new endpoints and the type read from the wall's
                    ' record.
                    DrawNewWall(newbeg, newend, walltype)
                Else
                    Dim arcfirstpt As CadLib.PointDouble
                    Dim arcSecondpt As CadLib.PointDouble
                    Func.ComponentMath.GetBegEndPt(Cutobj, arcfirstpt, arcSecondpt)
                    Dim arccenterPt As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(Cutobj.DblMbr)
                    Dim arcRadius As Double = Func.ComponentMath.GetRadiusByMbr(Cutobj.DblMbr)
                    Dim arcEndAngle As Double = 360 - CType(Cutobj, CadLib.ArcBlock).EndAng
                    Dim arcStartAngle As Double = 360 - CType(Cutobj, CadLib.ArcBlock).StartAng
                    ' arcMaxLen holds the cut point's angle within the mirrored bounds, not a
                    ' length.
                    Dim arcMaxLen As Double = Func.ComponentMath.GetArcAngleByPt(arccenterPt, arcRadius, arcEndAngle, arcStartAngle, cutPt)
                    Dim newArcEndAngel As Double
                    Dim newArcStartAngel As Double
                    ' A cut angle above the upper bound moves the upper bound out to it; otherwise
                    ' the lower bound moves to it. With bounds 240 to 330 and a cut at 345, the
                    ' new arc spans 240 to 345.
                    If arcMaxLen > arcStartAngle Then
                        newArcEndAngel = arcEndAngle
                        newArcStartAngel = arcMaxLen
                    Else
                        newArcEndAngel = arcMaxLen
                        newArcStartAngel = arcStartAngle
                    End If
                    DrawNewArcWall(arccenterPt, arcRadius, newArcEndAngel, newArcStartAngel, walltype)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds two Collections keyed by fid string, one holding each wall object and one its
    ''' GraphyRec type, for exactly the fids in rePeatCol whose item 2 holds a cut point. With fids
    ''' Nothing it returns at once and leaves both outputs as passed in.
    ''' </summary>
    Private Sub GetColObj(ByVal fno As Integer, ByVal fids() As Integer, ByVal rePeatCol As Collection, ByRef reObjsCol As Collection, ByRef retypesCol As Collection)
        If fids Is Nothing Then Exit Sub
        reObjsCol = New Collection
        retypesCol = New Collection
        For cirdex = 0 To fids.Length - 1
            If rePeatCol.Contains(CStr(fids(cirdex))) Then
                Dim childCol As Collection = DirectCast(rePeatCol(CStr(fids(cirdex))), Collection)
                If childCol(2) Is Nothing Then Continue For
                Dim relayer As New CadLib.GraphyRec
                Dim obj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fids(cirdex), relayer)
                reObjsCol.Add(obj, CStr(fids(cirdex)))
                retypesCol.Add(relayer.type, CStr(fids(cirdex)))
            End If
        Next
    End Sub
End Class
