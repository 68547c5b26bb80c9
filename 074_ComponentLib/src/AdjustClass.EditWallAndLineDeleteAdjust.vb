' Writes wall geometry from the class's shared selection arrays back into the drawing. Each wall
' lives under one fid on four layers: fno holds the centre line, fno1 and fno2 the two side lines,
' and fno3 its label. The sign of each SelectFids or ArcSelectFids entry chooses the action: -1
' adds a new wall, a positive fid edits that wall, any other negative value marks fid -value for
' removal, and 0 is skipped. Line entry i uses points 2i and 2i+1 of MediPs, InnerPs and OuterPs,
' while arc entry i uses MidArcs, IntArcs and OutArcs at i. GatherInterLine adds crossing points
' to CrossPS, and LineDeleteAdjust later walks them.
Imports CadLib
Imports Func

Partial Public Class AdjustClass
    Inherits BaseComponet
    '函数功能：墙体复制保存
    '函数参数：pt1墙起点 upheight1上基础高1 pt2墙终止点 upheight2上基础高2 downheight下基础高 IsProper 是否外墙

    Public Sub ApendCopyWall(ByVal pt1 As PointDouble, ByVal upheight1 As String, _
             ByVal pt2 As PointDouble, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdHeight As String, ByVal IsProper As Integer, _
     ByVal pencode1 As Integer, ByVal pencode2 As Integer, ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        ' The method makes two passes over each array. The first adds or edits walls and hands
        ' mcol to EditLineWall and EditArcWall. The second deletes marked fids but skips any fid
        ' whose string key is in mcol, so the deletions must wait until every edit has run.
        Dim i As Integer, k As Integer
        Dim gRecNew As New GraphyRec
        Dim status As Integer, j As Integer
        ' Keys are fids written as strings, and the line and arc passes share the same collection.
        Dim mcol As New Collection
        k = 0
        If Not SelectFids Is Nothing Then
            If SelectFids.Length > 0 Then
                For i = 0 To SelectFids.Length - 1
                    ' Each line entry owns two consecutive points, so entry 3 reads points 6 and 7
                    ' of MediPs, InnerPs and OuterPs.
                    j = i * 2
                    If SelectFids(i) <> 0 Then
                        If SelectFids(i) = -1 Then
                            ' A new set of layer parameters is appended for every new segment, and
                            ' the status it returns is stored on the record.
                            status = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, zcdHeight, IsProper)
                            ' gRecNew is one object reused for every new segment, with only its
                            ' fields overwritten; each new segment takes a fresh fid from ProjFid.
                            gRecNew.status = status
                            gRecNew.type = SelectTypes(i)
                            gRecNew.caption = DBOperationClass.GetNameByType(gRecNew.type)
                            gRecNew.fid = ProjFid.NextVal

                            ' The wall thickness for this type goes only to the label routine,
                            ' which draws on fno3.
                            k = DBOperationClass.GetWallPlyByType(gRecNew.type)

                            ' The same record, and so the same fid, is used on all four layers, so
                            ' a later lookup or delete by fid reaches every part of the wall.
                            AddLine(fno, gRecNew, MediPs(j), MediPs(j + 1), pencode1)
                            AddLine(fno1, gRecNew, InnerPs(j), InnerPs(j + 1), pencode2)
                            AddLine(fno2, gRecNew, OuterPs(j), OuterPs(j + 1), pencode3)
                            AddLineFont(fno3, gRecNew, CadObj, MediPs(j), MediPs(j + 1), k, pencode4)
                        ElseIf SelectFids(i) > 0 Then
                            EditLineWall(SelectFids(i), SelectTypes(i), mcol, MediPs(j), MediPs(j + 1), _
                            InnerPs(j), InnerPs(j + 1), OuterPs(j), OuterPs(j + 1))
                        End If
                    End If
                Next

                For i = 0 To SelectFids.Length - 1

                    ' -1 and 0 fall into empty branches, so only the other negative values reach
                    ' the delete. The fid is the negated value, e.g. -57 removes fid 57 from all
                    ' four layers.
                    If SelectFids(i) = -1 Then
                    ElseIf SelectFids(i) = 0 Then
                    ElseIf SelectFids(i) <= 0 Then
                        ' A fid that is still a key in mcol is left in place.
                        If mcol.Contains(CStr(-SelectFids(i))) Then

                        Else
                            CadObj.DeleteObject(fno, -SelectFids(i))
                            CadObj.DeleteObject(fno1, -SelectFids(i))
                            CadObj.DeleteObject(fno2, -SelectFids(i))
                            CadObj.DeleteObject(fno3, -SelectFids(i))

                        End If
                    End If
                Next
            End If

        End If
        If Not ArcSelectFids Is Nothing Then
            If ArcSelectFids.Length > 0 Then
                For i = 0 To ArcSelectFids.Length - 1

                    ' Arc entries follow the same sign rules but are indexed by i directly, one
                    ' arc per entry in each of the three arc arrays.
                    If ArcSelectFids(i) <> 0 Then
                        If ArcSelectFids(i) = -1 Then
                            status = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, zcdHeight, IsProper)
                            gRecNew.status = status
                            gRecNew.type = ArcSelectTypes(i)
                            gRecNew.caption = DBOperationClass.GetNameByType(gRecNew.type)
                            gRecNew.fid = ProjFid.NextVal
                            AddArc(fno, gRecNew, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, pencode1)
                            Dim arcPt1 As PointDouble
                            Dim arcPt2 As PointDouble
                            ' The inner arc's angles are normalised before drawing. If its start
                            ' and end points coincide, as for a full circle, the start is moved
                            ' 0.0001 behind the end so the arc is not empty. Otherwise an end
                            ' below the start gets 360 added, e.g. 350 to 10 becomes 350 to 370.
                            ' The adjusted angles are written back into IntArcs(i).
                            arcPt1 = ComponentMath.GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).StartAngle, IntArcs(i).Radius)
                            arcPt2 = ComponentMath.GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).EndAngle, IntArcs(i).Radius)
                            If ComponentMath.IsSamePoint(arcPt1, arcPt2) Then
                                IntArcs(i).StartAngle = IntArcs(i).EndAngle - 0.0001
                            ElseIf IntArcs(i).EndAngle < IntArcs(i).StartAngle Then
                                IntArcs(i).EndAngle += 360
                            End If
                            AddArc(fno1, gRecNew, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, IntArcs(i).StartAngle, IntArcs(i).EndAngle, pencode2)
                            ' The outer arc gets the same angle normalisation, written back into
                            ' OutArcs(i).
                            arcPt1 = ComponentMath.GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).StartAngle, OutArcs(i).Radius)
                            arcPt2 = ComponentMath.GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).EndAngle, OutArcs(i).Radius)
                            If ComponentMath.IsSamePoint(arcPt1, arcPt2) Then
                                OutArcs(i).StartAngle = OutArcs(i).EndAngle - 0.0001
                            ElseIf OutArcs(i).EndAngle < OutArcs(i).StartAngle Then
                                OutArcs(i).EndAngle += 360
                            End If
                            AddArc(fno2, gRecNew, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, OutArcs(i).StartAngle, OutArcs(i).EndAngle, pencode3)
                            k = DBOperationClass.GetWallPlyByType(gRecNew.type)
                            AddArcFont(fno3, gRecNew, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, k, pencode4)
                        ElseIf ArcSelectFids(i) > 0 Then
                            ' EditArcWall receives the same mcol that the line pass used.
                            EditArcWall(ArcSelectFids(i), ArcSelectTypes(i), mcol, MidArcs(i), IntArcs(i), OutArcs(i))
                        End If
                    End If
                Next
                ' Arc deletions run only after every arc edit, using the same skip rule as the
                ' line deletions.
                For i = 0 To ArcSelectFids.Length - 1
                    If ArcSelectFids(i) = -1 Then
                    ElseIf ArcSelectFids(i) = 0 Then
                    ElseIf ArcSelectFids(i) <= 0 Then
                        If mcol.Contains(CStr(-ArcSelectFids(i))) Then
                        Else
                            CadObj.DeleteObject(fno, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno1, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno2, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno3, -ArcSelectFids(i))
                        End If
                    End If
                Next
            End If
        End If

        gRecNew = Nothing
    End Sub
    ''' <summary>
    ''' Follows the same flow as ApendCopyWall, except that the first new segment, line or arc,
    ''' reuses the given fid instead of drawing a fresh one. mcol records that fid, so later new
    ''' segments get fresh fids, and a -fid mark in either array is not deleted.
    ''' </summary>
    Public Sub EditWall(ByVal fid As Integer, ByVal pt1 As PointDouble, ByVal upheight1 As String, _
            ByVal pt2 As PointDouble, ByVal upheight2 As String, ByVal downheight As String, ByVal zcdHeight As String, ByVal IsProper As Integer, _
    ByVal pencode1 As Integer, ByVal pencode2 As Integer, ByVal pencode3 As Integer, ByVal pencode4 As Integer)
        'IsProper：0代表不确定，1为外墙，2为内墙

        Dim i As Integer, k As Integer
        Dim gRecNew As New GraphyRec
        Dim status As Integer, j As Integer
        Dim mcol As New Collection
        k = 0
        If Not SelectFids Is Nothing Then
            If SelectFids.Length > 0 Then
                For i = 0 To SelectFids.Length - 1
                    j = i * 2
                    If SelectFids(i) <> 0 Then

                        If SelectFids(i) = -1 Then
                            status = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, zcdHeight, IsProper)
                            gRecNew.status = status
                            gRecNew.type = SelectTypes(i)
                            gRecNew.caption = DBOperationClass.GetNameByType(gRecNew.type)
                            ' Example with fid 40 and two new line segments: the first gets 40 and
                            ' the second gets ProjFid.NextVal, and an entry of -40 survives the
                            ' delete pass.
                            If mcol.Contains(CStr(fid)) Then
                                gRecNew.fid = ProjFid.NextVal
                            Else
                                gRecNew.fid = fid
                                mcol.Add(fid, CType(fid, String))
                            End If
                            k = DBOperationClass.GetWallPlyByType(gRecNew.type)

                            AddLine(fno, gRecNew, MediPs(j), MediPs(j + 1), pencode1)
                            AddLine(fno1, gRecNew, InnerPs(j), InnerPs(j + 1), pencode2)
                            AddLine(fno2, gRecNew, OuterPs(j), OuterPs(j + 1), pencode3)
                            AddLineFont(fno3, gRecNew, CadObj, MediPs(j), MediPs(j + 1), k, pencode4)
                        ElseIf SelectFids(i) > 0 Then
                            EditLineWall(SelectFids(i), SelectTypes(i), mcol, MediPs(j), MediPs(j + 1), _
                            InnerPs(j), InnerPs(j + 1), OuterPs(j), OuterPs(j + 1))
                        End If
                    End If
                Next

                For i = 0 To SelectFids.Length - 1

                    If SelectFids(i) = -1 Then
                    ElseIf SelectFids(i) = 0 Then
                    ElseIf SelectFids(i) <= 0 Then
                        If mcol.Contains(CStr(-SelectFids(i))) Then
                        Else
                            CadObj.DeleteObject(fno, -SelectFids(i))
                            CadObj.DeleteObject(fno1, -SelectFids(i))
                            CadObj.DeleteObject(fno2, -SelectFids(i))
                            CadObj.DeleteObject(fno3, -SelectFids(i))
                        End If
                    End If
                Next
            End If

        End If
        If Not ArcSelectFids Is Nothing Then
            If ArcSelectFids.Length > 0 Then
                For i = 0 To ArcSelectFids.Length - 1

                    If ArcSelectFids(i) <> 0 Then
                        If ArcSelectFids(i) = -1 Then
                            status = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, zcdHeight, IsProper)
                            gRecNew.status = status
                            gRecNew.type = ArcSelectTypes(i)
                            gRecNew.caption = DBOperationClass.GetNameByType(gRecNew.type)
                            ' The arc pass checks the same mcol, so if a new line segment already
                            ' took fid, every new arc gets a fresh fid.
                            If mcol.Contains(CStr(fid)) Then
                                gRecNew.fid = ProjFid.NextVal
                            Else
                                gRecNew.fid = fid
                                mcol.Add(fid, CType(fid, String))
                            End If
                            AddArc(fno, gRecNew, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, pencode1)
                            Dim arcPt1 As PointDouble
                            Dim arcPt2 As PointDouble
                            arcPt1 = ComponentMath.GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).StartAngle, IntArcs(i).Radius)
                            arcPt2 = ComponentMath.GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).EndAngle, IntArcs(i).Radius)
                            If ComponentMath.IsSamePoint(arcPt1, arcPt2) Then
                                IntArcs(i).StartAngle = IntArcs(i).EndAngle - 0.0001
                            ElseIf IntArcs(i).EndAngle < IntArcs(i).StartAngle Then
                                IntArcs(i).EndAngle += 360
                            End If
                            AddArc(fno1, gRecNew, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, IntArcs(i).StartAngle, IntArcs(i).EndAngle, pencode2)
                            arcPt1 = ComponentMath.GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).StartAngle, OutArcs(i).Radius)
                            arcPt2 = ComponentMath.GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).EndAngle, OutArcs(i).Radius)
                            If ComponentMath.IsSamePoint(arcPt1, arcPt2) Then
                                OutArcs(i).StartAngle = OutArcs(i).EndAngle - 0.0001
                            ElseIf OutArcs(i).EndAngle < OutArcs(i).StartAngle Then
                                OutArcs(i).EndAngle += 360
                            End If
                            AddArc(fno2, gRecNew, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, OutArcs(i).StartAngle, OutArcs(i).EndAngle, pencode3)
                            k = DBOperationClass.GetWallPlyByType(gRecNew.type)
                            AddArcFont(fno3, gRecNew, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, k, pencode4)
                        ElseIf ArcSelectFids(i) > 0 Then
                            EditArcWall(ArcSelectFids(i), ArcSelectTypes(i), mcol, MidArcs(i), IntArcs(i), OutArcs(i))
                        End If
                    End If
                Next
                For i = 0 To ArcSelectFids.Length - 1
                    If ArcSelectFids(i) = -1 Then
                    ElseIf ArcSelectFids(i) = 0 Then
                    ElseIf ArcSelectFids(i) <= 0 Then
                        If mcol.Contains(CStr(-ArcSelectFids(i))) Then
                        Else
                            CadObj.DeleteObject(fno, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno1, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno2, -ArcSelectFids(i))
                            CadObj.DeleteObject(fno3, -ArcSelectFids(i))
                        End If
                    End If
                Next
            End If
        End If
        gRecNew = Nothing

    End Sub
    ''' <summary>
    ''' Makes two full passes over CrossPS, so every SameWallAdjust call (with 3) finishes before
    ''' any DealYGX runs. midCrossLines is one list, handed to FindCrossPtLine again for each point.
    ''' </summary>
    Public Sub LineDeleteAdjust()
        Dim midCrossLines As New ArrayList, i As Integer

        For i = 0 To CrossPS.Count - 1
            FindCrossPtLine(CType(CrossPS.Item(i), PointDouble), midCrossLines)
            SameWallAdjust(midCrossLines, CType(CrossPS.Item(i), PointDouble), 3)
        Next
        For i = 0 To CrossPS.Count - 1
            FindCrossPtLine(CType(CrossPS.Item(i), PointDouble), midCrossLines)
            DealYGX(midCrossLines, CType(CrossPS.Item(i), PointDouble))
        Next
    End Sub
    ''' <summary>
    ''' Removes wall fid and repairs the walls around it. It records the wall's centre endpoints in
    ''' CrossPS, trims lines at both ends when the thickness lookup is positive, and caps neighbours
    ''' of a T-wall. It then deletes the wall's four parts and calls ColectYGX.
    ''' </summary>
    Public Sub GatherInterLine(ByVal fid As Integer)
        Dim i, k As Integer
        Dim ids() As Integer
        Dim mbr As MBRVar
        Dim p1Pt1 As New PointDouble
        Dim p1Pt2 As New PointDouble
        Dim p3Pt1 As New PointDouble
        Dim p3Pt2 As New PointDouble
        Dim ptM1 As New PointDouble
        Dim ptMe1 As New PointDouble

        Dim tempGcadObj As GraphicsBlock
        Dim ptM2 As New PointDouble
        Dim ptMe2 As New PointDouble
        Dim flagI As Integer

        Dim midGrapchyLine As GraphicsBlock
        tempGcadObj = CadObj.GetObjValue(fno, fid)
        ' Without a centre line on fno there is nothing to remove. The centre line's pen code is
        ' kept in flagI for the endpoint trimming.
        If tempGcadObj Is Nothing Then Exit Sub
        flagI = tempGcadObj.PenCode
        '１,将关联的两个点记录下
        tempGcadObj.GetBegEndPoint(p1Pt1, p1Pt2)
        ' Both endpoints are appended, so CrossPS grows with every call until something else
        ' clears it.
        CrossPS.Add(p1Pt1)
        CrossPS.Add(p1Pt2)
        ptM1 = p1Pt1
        ptM2 = p1Pt2
        '2，找到与辅助线关联的所有线,计算出交点用来实现非关联部分的修改，
        '以为前提是没有交点的部分就不关联了，主要体现在内外线上,但马道线可以不考虑，因为马道线长度是一样的有交点
        tempGcadObj = CadObj.GetObjValue(fno1, fid)
        If Not tempGcadObj Is Nothing Then
            tempGcadObj.GetBegEndPoint(p1Pt1, p1Pt2)
            ' Side-line endpoints are taken only when both ends are valid; otherwise ptMe1/ptMe2
            ' or p3Pt1/p3Pt2 stay as newly constructed points.
            If Not ComponentMath.IsPtDblNothing(p1Pt1) AndAlso Not ComponentMath.IsPtDblNothing(p1Pt2) Then
                ptMe1 = p1Pt1
                ptMe2 = p1Pt2
            End If
        End If

        tempGcadObj = CadObj.GetObjValue(fno2, fid)
        If Not tempGcadObj Is Nothing Then
            tempGcadObj.GetBegEndPoint(p1Pt1, p1Pt2)
            If Not ComponentMath.IsPtDblNothing(p1Pt1) AndAlso Not ComponentMath.IsPtDblNothing(p1Pt2) Then
                p3Pt1 = p1Pt1
                p3Pt2 = p1Pt2
            End If
        End If
        ' Trimming runs once at each centre endpoint and only when the thickness lookup for the
        ' wall is above zero.
        k = GetWallPlyByFid(fno, fid)
        If k > 0 Then
            '删除不在关联上的交点
            DeleteCloseLine(ptM1, ptM2, ptMe1, ptMe2, p3Pt1, p3Pt2, ptM1, flagI)
            DeleteCloseLine(ptM1, ptM2, ptMe1, ptMe2, p3Pt1, p3Pt2, ptM2, flagI)
        End If

        '3.按命中区域来删除线
        mbr = New MBRVar
        LayerObjectClass.GetWallMbrValue(CadObj, fno, fid, mbr)
        ids = Nothing
        ' ids receives the fids of centre-layer objects inside the wall's bounding rectangle, and
        ' the wall's own fid is skipped below. An empty result ends the method before anything is
        ' deleted.
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ids, True)
        If Not ids Is Nothing Then
            If ids.Length = 0 Then Exit Sub
            ' MediPs and MidArcs are cleared before the neighbour loop, so values left by earlier
            ' operations are not reused.
            MediPs = Nothing
            MidArcs = Nothing

            For i = 0 To ids.Length - 1
                If ids(i) <> fid Then
                    midGrapchyLine = CadObj.GetObjValue(fno, ids(i))
                    ' Polyline neighbours are read as line walls, and every other object is read
                    ' as an arc wall.
                    If TypeOf midGrapchyLine Is PolyLineBlock Then
                        Call GetOldLineInfoByfid(ids(i))
                    Else
                        Call GetOldArcInfoByfid(ids(i))
                    End If

                End If
            Next
            Dim gRebNew As New GraphyRec, xdgoigle As Double, xdjiaodian As PointDouble, xdfenlei As Double
            Dim xdgoigle1 As Double, xdjiaodian1 As PointDouble, xdfenlei1 As Double
            CadObj.GetRecByfid(fno, fid, gRebNew)
            ' The neighbour caps below are built only when the removed wall has a T-wall type.
            If IsTWall(gRebNew.type) Then
                If Not MediPs Is Nothing Then
                    ' i steps over start points, so i / 2 is the entry index. Since i is even, the
                    ' Double result of / converts to an exact integer.
                    For i = 0 To MediPs.Length - 1 Step 2
                        '如果当前线是T墙线的话则不处理
                        If IsTWall(SelectTypes(i / 2)) Then Continue For
                        ' The neighbour is handled when its centre start lies on either side line
                        ' of the removed wall.
                        If ComponentMath.IsOnSect(MediPs(i), ptMe1, ptMe2) Or ComponentMath.IsOnSect(MediPs(i), p3Pt1, p3Pt2) Then
                            '删除内外结合线内的对应的线
                            DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))
                            '应该得到交点将其替换掉
                            xdfenlei = ComponentMath.GetPtToLine(MediPs(i), MediPs(i + 1), InnerPs(i))
                            xdjiaodian = ComponentMath.NormalLineInterSect(InnerPs(i), MediPs(i), MediPs(i + 1))
                            xdgoigle = ComponentMath.GetLineAngle(InnerPs(i), xdjiaodian)
                            ' InnerPs(i) and OuterPs(i) are replaced by points at distance
                            ' xdfenlei from MediPs(i), in opposite directions along angle
                            ' xdgoigle. For example, a distance of 120 places them 240 apart with
                            ' MediPs(i) midway.
                            InnerPs(i) = ComponentMath.GetExtendPt(MediPs(i), xdgoigle, xdfenlei)
                            OuterPs(i) = ComponentMath.GetExtendPt(MediPs(i), xdgoigle + 180, xdfenlei)
                            ' The new end cap is a separate object on fno1 with a fresh fid, type
                            ' -1 and the neighbour type's layer pen code.
                            Dim GrapchyRecNew As New GraphyRec
                            GrapchyRecNew.fid = ProjFid.NextVal
                            GrapchyRecNew.type = -1

                            Dim pencode As Integer = DBOperationClass.GetLayPenCode(SelectTypes(i / 2))
                            AddLine(fno1, GrapchyRecNew, InnerPs(i), OuterPs(i), pencode)
                        ElseIf ComponentMath.IsOnSect(MediPs(i + 1), ptMe1, ptMe2) Or ComponentMath.IsOnSect(MediPs(i + 1), p3Pt1, p3Pt2) Then
                            DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))

                            xdfenlei1 = ComponentMath.GetPtToLine(MediPs(i), MediPs(i + 1), InnerPs(i + 1))
                            xdjiaodian1 = ComponentMath.NormalLineInterSect(InnerPs(i + 1), MediPs(i), MediPs(i + 1))
                            xdgoigle1 = ComponentMath.GetLineAngle(InnerPs(i + 1), xdjiaodian1)
                            InnerPs(i + 1) = ComponentMath.GetExtendPt(MediPs(i + 1), xdgoigle1, xdfenlei1)
                            OuterPs(i + 1) = ComponentMath.GetExtendPt(MediPs(i + 1), xdgoigle1 + 180, xdfenlei1)


                            Dim GrapchyRecNew As New GraphyRec
                            GrapchyRecNew.fid = ProjFid.NextVal
                            GrapchyRecNew.type = -1
                            Dim pencode As Integer = DBOperationClass.GetLayPenCode(SelectTypes(i / 2))
                            AddLine(fno1, GrapchyRecNew, InnerPs(i + 1), OuterPs(i + 1), pencode)
                        End If
                    Next
                End If
            End If
            ' The removed wall is deleted only after all neighbours are adjusted, and ColectYGX
            ' runs last.
            CadObj.DeleteObject(fno, fid)
            CadObj.DeleteObject(fno1, fid)
            CadObj.DeleteObject(fno2, fid)
            CadObj.DeleteObject(fno3, fid)
            ColectYGX()
        End If

    End Sub

    ''' <summary>
    ''' Negative entries, -1 included, delete fid -value from all four layers. Positive entries
    ''' rewrite an existing wall's geometry in place and keep its stored status.
    ''' </summary>
    Public Sub DeletWall()
        Dim midPolyLine As New PolyLineBlock, gRecord As GraphyRec, ptn(1) As PointDouble, i, j As Integer
        Dim gRecOld As GraphyRec, gRecOld1 As GraphyRec
        midPolyLine.ps = ptn
        gRecord = New GraphyRec
        If Not SelectFids Is Nothing Then
            For i = 0 To SelectFids.Length - 1
                j = i * 2
                If SelectFids(i) <> 0 Then
                    If SelectFids(i) < 0 Then
                        CadObj.DeleteObject(fno, -SelectFids(i))
                        CadObj.DeleteObject(fno1, -SelectFids(i))
                        CadObj.DeleteObject(fno2, -SelectFids(i))
                        CadObj.DeleteObject(fno3, -SelectFids(i))
                    ElseIf SelectFids(i) > 0 Then
                        gRecOld = New GraphyRec
                        gRecord.fid = SelectFids(i)
                        ' A failed record lookup ends the whole method, so the remaining line and
                        ' arc entries are left unprocessed.
                        If Not CadObj.GetRecByfid(fno, gRecord.fid, gRecOld) Then Exit Sub
                        ' Line walls take their type from SelectTypes, while arc walls reuse the
                        ' type already stored in the record.
                        gRecord.type = SelectTypes(i)
                        gRecord.status = gRecOld.status
                        gRecord.caption = DBOperationClass.GetNameByType(SelectTypes(i))

                        EditLine(fno, gRecord, CadObj, MediPs(j), MediPs(j + 1))
                        EditLine(fno1, gRecord, CadObj, InnerPs(j), InnerPs(j + 1))
                        EditLine(fno2, gRecord, CadObj, OuterPs(j), OuterPs(j + 1))
                        ' The label is rewritten with the thickness for the wall's type.
                        EditLineFont(fno3, gRecord, CadObj, MediPs(j), MediPs(j + 1), DBOperationClass.GetWallPlyByType(gRecord.type))
                    End If
                End If
            Next
        End If
        If Not ArcSelectFids Is Nothing Then
            For i = 0 To ArcSelectFids.Length - 1
                If ArcSelectFids(i) <> 0 Then
                    If ArcSelectFids(i) < 0 Then
                        CadObj.DeleteObject(fno, -ArcSelectFids(i))
                        CadObj.DeleteObject(fno1, -ArcSelectFids(i))
                        CadObj.DeleteObject(fno2, -ArcSelectFids(i))
                        CadObj.DeleteObject(fno3, -ArcSelectFids(i))
                    ElseIf ArcSelectFids(i) > 0 Then
                        gRecord.fid = ArcSelectFids(i)
                        gRecOld1 = New GraphyRec
                        If Not CadObj.GetRecByfid(fno, gRecord.fid, gRecOld1) Then Exit Sub
                        gRecord.status = gRecOld1.status
                        gRecord.type = gRecOld1.type
                        gRecord.caption = DBOperationClass.GetNameByType(gRecord.type)
                        EditArc(fno, gRecord, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle)
                        EditArc(fno1, gRecord, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, IntArcs(i).StartAngle, IntArcs(i).EndAngle)
                        EditArc(fno2, gRecord, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, OutArcs(i).StartAngle, OutArcs(i).EndAngle)
                        EditArcFont(fno3, gRecord, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, DBOperationClass.GetWallPlyByType(gRecord.type))
                    End If
                End If
            Next
        End If
        gRecord = Nothing
    End Sub

    ''' <summary>
    ''' Returns a component's thickness by type. It returns 0 for type 0, for the railing class, and
    ''' when the pile-cap strip foundation query fails or finds no rows. All other types use the
    ''' wall width.
    ''' </summary>
    Private Function GetPlyByType(ByVal cptType As Int32) As Int32
        If cptType = 0 Then Return 0
        Dim ClassName As String, ply As Integer = 0
        ClassName = DBOperationClass.GetClassName(cptType)
        If ClassName = "栏杆" Then Return 0
        If ClassName = "条形基础(桩承台)" Then
            Dim ds As DataSet = Nothing
            ' The single parameter, cptType, binds to b.id.
            Dim sql As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(cptType)
            If g_db.QueryInterfacePara(sql, ds, "构件公共实例图形参数不成功！") = False Then
                Return 0
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Return 0
            End If
            ' The first value row is added once and the second twice, e.g. 300 and 100 give 300 +
            ' 2 × 100 = 500. Any further rows are ignored.
            ply += CInt(ds.Tables(0).Rows(0).Item("value"))
            If ds.Tables(0).Rows.Count > 1 Then ply += 2 * CInt(ds.Tables(0).Rows(1).Item("value"))
            Return ply
        End If
        Return GraphySizeClass.GetWallWidth(cptType)
    End Function
    ''' <summary>
    ''' The fno parameter hides the field of the same name. The result is -1 when no record exists,
    ''' which sets a missing wall apart from a type whose thickness is 0.
    ''' </summary>
    Private Function GetPlybyfid(ByVal fno As Integer, ByVal fid As Integer) As Int32
        Dim grecord As New GraphyRec
        If CadObj.GetRecByfid(fno, fid, grecord) Then
            Return GetPlyByType(grecord.type)
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Builds two-point side lines by shifting pt1-pt2 by Width to one side and by -Width to the
    ''' other. ReDim replaces whatever arrays the caller passed in.
    ''' </summary>
    Public Sub GetIntOutLine(ByRef IntLine() As PointDouble, ByRef OutLine() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Width As Integer)
        ReDim IntLine(1)
        ReDim OutLine(1)
        IntLine(0) = pt1 : IntLine(1) = pt2
        Call ComponentMath.MoveByCross(IntLine(0), IntLine(1), Width)

        OutLine(0) = pt1 : OutLine(1) = pt2
        ComponentMath.MoveByCross(OutLine(0), OutLine(1), -Width)
    End Sub
    '参数：cPt新的交点
    '参数：pt1，conpt之前辅助线起始点的最近点
    '      pt2  conpt 之前辅助线起始点的最近点
    '
    '得到两点的缩进方向

    Private Sub GetIntOutLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal cPt As PointDouble, _
                                                  ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef pt3 As PointDouble, ByRef pt4 As PointDouble)
        '和后一条线的夹角，cJiadg
        Dim cJiadg As Double, PBE2 As PointDouble, PBE1 As PointDouble
        ' k1 and k2 are entry indexes, so their start points sit at index 2k. cJiadg is the angle
        ' at cPt between the two walls' centre starts.
        PBE1 = MediPs(k1 * 2) : PBE2 = MediPs(k2 * 2)
        cJiadg = ComponentMath.GetTowLinesAngle(PBE1, PBE2, cPt)
        PBE2 = InnerPs(k1 * 2)
        ' For each wall, the inner line is chosen when its start makes a smaller angle at cPt with
        ' wall k1's centre start than cJiadg; otherwise the outer line is chosen. pt1-pt2 return
        ' wall k1's line and pt3-pt4 wall k2's.
        If ComponentMath.GetTowLinesAngle(PBE1, PBE2, cPt) < cJiadg Then
            pt1 = InnerPs(k1 * 2) : pt2 = InnerPs(k1 * 2 + 1)
        Else
            pt1 = OuterPs(k1 * 2) : pt2 = OuterPs(k1 * 2 + 1)
        End If
        PBE2 = InnerPs(k2 * 2)
        If ComponentMath.GetTowLinesAngle(PBE1, PBE2, cPt) < cJiadg Then
            pt3 = InnerPs(k2 * 2) : pt4 = InnerPs(k2 * 2 + 1)
        Else
            pt3 = OuterPs(k2 * 2) : pt4 = OuterPs(k2 * 2 + 1)
        End If
    End Sub
End Class
