' Turns door and window openings on walls into 3D data. AddAngleLineDoor and AddArcDoor read a
' straight or arc-shaped block and work out its heights. They then pass a semicolon-separated
' key=value string tagged IfcWallRelation to Cad3D.AddBuildingElement, with lengths divided by
' div. The other routines work on LineHight records, each a plan segment with a bottom and top
' height at both ends: GetCrosslinePt clips an opening's span to a wall segment, GetdoorWall
' splits a wall around a span, and WlineKouWline subtracts the opening's height band. The
' remaining wall pieces are appended to a Collection passed ByRef through these calls, and
' WlineSanWei draws one such piece as a closed six-faced box.
Option Strict Off
Option Explicit On

Imports CadLib
Imports Func

Partial Public Class BaseGraphy
       '门窗加线属于该门窗
    Protected Sub AddAngleLineDoor(ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByVal ps1 As PointDouble, ByVal uHeight1 As Double, ByVal ps2 As PointDouble, ByVal uheight2 As Double, ByVal dheight As Double, ByVal wply As Integer, ByVal movewidth As Integer)
        ' Reads the polyline for the opening; only its first two points are used, as the opening's
        ' run along the wall, and a missing or one-point list ends the call with nothing added.
        Dim p As PolyLineBlock = CadObj.GetObjValue(fno, fid)
        If p.ps Is Nothing Then Exit Sub
        If p.ps.Length < 2 Then Exit Sub
        Dim pt0 As PointDouble = p.ps(0), pt1 As PointDouble = p.ps(1), tmppt As PointDouble
        ' Swapping whenever PtOrder returns zero or more puts pt0 and pt1 in one fixed order,
        ' whichever way the line was drawn.
        If PtOrder(pt0, pt1) >= 0 Then
            tmppt = pt0
            pt0 = pt1
            pt1 = tmppt
        End If
        Dim vPolysOpt() As Integer = Nothing
        Dim swaleFno As Integer = LayerObjectClass.Swalefno(wfno, DoorWindowClass.MFno)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(p, mbr)
        CadObj.GetLayerObj(CadObj.GetRealFno(LayerObjectClass.GetPaperIdByFno(fno), DoorWindowClass.MFno), mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, vPolysOpt, True)
        Dim hbg10 As Double, hbg20 As Double
        ' The wall's top runs from ps1 at uHeight1 to ps2 at uheight2; GetPsBgByline fills its
        ' last argument with the height at the given point by its position along that line.
        GetPsBgByline(pt0, ps1, uHeight1, ps2, uheight2, hbg10)
        GetPsBgByline(pt1, ps1, uHeight1, ps2, uheight2, hbg20)
        '上下面的始末点；下始末点同上
        Dim wline As LineHight
        ' The record uses the sill height dheight as the bottom at both ends, so it describes the
        ' opening from sill to wall top.
        wline.pt0 = pt0 : wline.pt1 = pt1
        wline.downhight0 = dheight : wline.downhight1 = dheight
        wline.uphight0 = hbg10 : wline.uphight1 = hbg20
        Dim maxuphight As Integer
        ' H is the larger top height less the sill; e.g. 3000 and dheight 900 give H = 2100,
        ' written as "H=2.1". CInt rounds a fraction to the nearest integer, with halves going to
        ' the even one.
        maxuphight = CInt(Math.Max(uHeight1, uheight2) - dheight)

        ' Each pair ends with a semicolon, so the pieces can be joined by plain concatenation;
        ' parent names the source object and its pen.
        Dim parent As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & p.PenCode & ";"
        Dim h As String = "H=" & maxuphight / div & ";"
        ' CZ1 and CZ2 are the top heights at pt0 and pt1, taken from the wall line, less the sill.
        Dim localstr As String = "CZ1=" & (wline.uphight0 - dheight) / div & ";CZ2=" & (wline.uphight1 - dheight) / div & ";"
        ' Z is the sill's absolute height, e.g. floorHeight 6000 and dheight 900 give 6900 before
        ' division by div.
        Dim z As String = "Z=" & (floorHeight + dheight) / div & ";"
        Dim Th As String = "Th=" & wply / div & ";"
        Dim relationid As String = "RelationWall=" & wfid & ";"
        Dim pts As String = "PTS=" & wline.pt0.X / div & "," & wline.pt0.Y / div & "," & wline.pt1.X / div & "," & wline.pt1.Y / div & ";"

        ' Pieces are joined as parent, type, wall id, points, H, CZ1/CZ2, Z and Th.
        Cad3D.AddBuildingElement(parent & "T=" & "IfcWallRelation" & ";" & relationid & pts & h & localstr & z & Th)

    End Sub
    '三维图检查Vi
    Private Sub WlineSanWei(ByVal wline As LineHight, ByVal wply As Integer, ByVal floorheight As Double)    '墙体矩形的上下面的始末点；下始末点同上
        ' Builds the wall piece's plan rectangle by shifting the centre line half the thickness to
        ' each side with MoveByCross, then emits its six faces to Cad3D.
        Dim vptarr(0 To 3) As PointDouble
        Dim temppts(0 To 1) As PointDouble
        temppts(0) = wline.pt0
        temppts(1) = wline.pt1
        ComponentMath.MoveByCross(temppts(0), temppts(1), -wply / 2)
        vptarr(0) = temppts(0)
        vptarr(1) = temppts(1)
        temppts(0) = wline.pt0
        temppts(1) = wline.pt1
        ' The second side is stored in reverse (pt1 then pt0) so the four corners run around the
        ' rectangle rather than crosswise.
        ComponentMath.MoveByCross(temppts(0), temppts(1), wply / 2)
        vptarr(2) = temppts(1)
        vptarr(3) = temppts(0)
        ' Swapping 0 with 3 and 1 with 2 reverses the ring while corners 0 and 3 stay at pt0's end
        ' and 1 and 2 at pt1's end, so the heights paired with them below stay correct.
        If Not MathClass.GetPtsDirect(vptarr) Then
            Dim temppt As PointDouble = vptarr(0)
            vptarr(0) = vptarr(3)
            vptarr(3) = temppt
            temppt = vptarr(1)
            vptarr(1) = vptarr(2)
            vptarr(2) = temppt
        End If
        ' Each face is four corners of three values: plan X, then height plus floorheight, then
        ' plan Y, so height sits in the middle slot.
        Dim v3dpts(0 To 11) As Double
        v3dpts(0) = vptarr(0).X : v3dpts(1) = wline.uphight0 + floorheight : v3dpts(2) = vptarr(0).Y
        v3dpts(3) = vptarr(1).X : v3dpts(4) = wline.uphight1 + floorheight : v3dpts(5) = vptarr(1).Y
        v3dpts(6) = vptarr(2).X : v3dpts(7) = wline.uphight1 + floorheight : v3dpts(8) = vptarr(2).Y
        v3dpts(9) = vptarr(3).X : v3dpts(10) = wline.uphight0 + floorheight : v3dpts(11) = vptarr(3).Y

        Cad3D.AddPolygon(v3dpts, 2, False)
        ' The bottom face lists corners as 3-2-1-0, the reverse of the top's order.
        v3dpts(0) = vptarr(3).X : v3dpts(1) = wline.downhight0 + floorheight : v3dpts(2) = vptarr(3).Y
        v3dpts(3) = vptarr(2).X : v3dpts(4) = wline.downhight1 + floorheight : v3dpts(5) = vptarr(2).Y
        v3dpts(6) = vptarr(1).X : v3dpts(7) = wline.downhight1 + floorheight : v3dpts(8) = vptarr(1).Y
        v3dpts(9) = vptarr(0).X : v3dpts(10) = wline.downhight0 + floorheight : v3dpts(11) = vptarr(0).Y
        Cad3D.AddPolygon(v3dpts, 2, False)
        ' The four sides follow, each listed top corners first then bottoms: pt0's end, side 0-1,
        ' pt1's end, side 2-3.
        v3dpts(0) = vptarr(0).X : v3dpts(1) = wline.uphight0 + floorheight : v3dpts(2) = vptarr(0).Y
        v3dpts(3) = vptarr(3).X : v3dpts(4) = wline.uphight0 + floorheight : v3dpts(5) = vptarr(3).Y
        v3dpts(6) = vptarr(3).X : v3dpts(7) = wline.downhight0 + floorheight : v3dpts(8) = vptarr(3).Y
        v3dpts(9) = vptarr(0).X : v3dpts(10) = wline.downhight0 + floorheight : v3dpts(11) = vptarr(0).Y
        Cad3D.AddPolygon(v3dpts, 2, False)
        v3dpts(0) = vptarr(1).X : v3dpts(1) = wline.uphight1 + floorheight : v3dpts(2) = vptarr(1).Y
        v3dpts(3) = vptarr(0).X : v3dpts(4) = wline.uphight0 + floorheight : v3dpts(5) = vptarr(0).Y
        v3dpts(6) = vptarr(0).X : v3dpts(7) = wline.downhight0 + floorheight : v3dpts(8) = vptarr(0).Y
        v3dpts(9) = vptarr(1).X : v3dpts(10) = wline.downhight1 + floorheight : v3dpts(11) = vptarr(1).Y
        Cad3D.AddPolygon(v3dpts, 2, False)
        v3dpts(0) = vptarr(2).X : v3dpts(1) = wline.uphight1 + floorheight : v3dpts(2) = vptarr(2).Y
        v3dpts(3) = vptarr(1).X : v3dpts(4) = wline.uphight1 + floorheight : v3dpts(5) = vptarr(1).Y
        v3dpts(6) = vptarr(1).X : v3dpts(7) = wline.downhight1 + floorheight : v3dpts(8) = vptarr(1).Y
        v3dpts(9) = vptarr(2).X : v3dpts(10) = wline.downhight1 + floorheight : v3dpts(11) = vptarr(2).Y
        Cad3D.AddPolygon(v3dpts, 2, False)
        v3dpts(0) = vptarr(3).X : v3dpts(1) = wline.uphight0 + floorheight : v3dpts(2) = vptarr(3).Y
        v3dpts(3) = vptarr(2).X : v3dpts(4) = wline.uphight1 + floorheight : v3dpts(5) = vptarr(2).Y
        v3dpts(6) = vptarr(2).X : v3dpts(7) = wline.downhight1 + floorheight : v3dpts(8) = vptarr(2).Y
        v3dpts(9) = vptarr(3).X : v3dpts(10) = wline.downhight0 + floorheight : v3dpts(11) = vptarr(3).Y
        Cad3D.AddPolygon(v3dpts, 2, False)
    End Sub
    ''' <summary>
    ''' Clips the opening span dpt0-dpt1 to the wall segment pt0-pt1 in place and returns False when
    ''' they share no stretch. E.g. wall 0-1000 along X and opening 800-1200: only dpt0 lies on the
    ''' wall and pt0 is not on the opening, so dpt1 becomes pt1 and the span is 800-1000.
    ''' </summary>
    Private Function GetCrosslinePt(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByRef dpt0 As PointDouble, ByRef dpt1 As PointDouble) As Boolean
        If ComponentMath.IsOnSect(dpt0, pt0, pt1) And ComponentMath.IsOnSect(dpt1, pt0, pt1) Then Return True
        ' When the wall lies inside the opening, the opening is cut down to the wall's ends.
        If ComponentMath.IsOnSect(pt0, dpt0, dpt1) And ComponentMath.IsOnSect(pt1, dpt0, dpt1) Then
            dpt0 = pt0
            dpt1 = pt1
            Return True
        End If
        If ComponentMath.IsOnSect(dpt0, pt0, pt1) Then
            If ComponentMath.IsOnSect(pt0, dpt0, dpt1) Then
                dpt1 = pt0
            Else
                dpt1 = pt1
            End If
            Return True
        End If
        If ComponentMath.IsOnSect(dpt1, pt0, pt1) Then
            If ComponentMath.IsOnSect(pt0, dpt0, dpt1) Then
                dpt0 = pt0
            Else
                dpt0 = pt1
            End If
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Splits wall piece wline around the span dpt0-dpt1: the code pairs dpt0 with wline.pt0 and
    ''' dpt1 with wline.pt1, adds the wall outside the span to col, then adds what remains inside
    ''' the span above and below the opening.
    ''' </summary>
    Private Sub GetdoorWall(ByVal wline As LineHight, ByVal dpt0 As PointDouble, ByVal dpt1 As PointDouble, ByVal dh As Double, ByVal type As Integer, ByRef col As Collection)    '获取该线分为两段,dh为门窗位,H门窗高
        ' A zero-length span leaves the wall whole.
        If ComponentMath.IsSamePoint(dpt0, dpt1) = True Then
            col.Add(wline)
            Exit Sub
        End If
        Dim wdownhee As Double, wuphee As Double
        Dim H As Integer

        Dim infoarr() As Integer = Nothing
        ' Bottom and top are interpolated at both span ends so the split pieces keep the wall's
        ' slope.
        GetPsBgByline(dpt0, wline.pt0, wline.downhight0, wline.pt1, wline.downhight1, wdownhee)
        GetPsBgByline(dpt0, wline.pt0, wline.uphight0, wline.pt1, wline.uphight1, wuphee)
        Dim wdownhee1 As Double, wuphee1 As Double
        GetPsBgByline(dpt1, wline.pt0, wline.downhight0, wline.pt1, wline.downhight1, wdownhee1)
        GetPsBgByline(dpt1, wline.pt0, wline.uphight0, wline.pt1, wline.uphight1, wuphee1)
        If ComponentMath.IsSamePoint(wline.pt0, dpt0) = False Then
            AddLinetoCol(wline.pt0, wline.downhight0, wline.uphight0, dpt0, wdownhee, wuphee, col)
        End If
        If ComponentMath.IsSamePoint(wline.pt1, dpt1) = False Then
            AddLinetoCol(dpt1, wdownhee1, wuphee1, wline.pt1, wline.downhight1, wline.uphight1, col)
        End If

        ' The graphy type picks which entries of the element's size table give the opening height
        ' H and the extra rise added to dh; dh is ByVal, so the rise stays local.
        Dim graphyType As Integer = MemoryProperDataClass.GetGraphyType(type)
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(type), infoarr)
        Select Case graphyType
            Case 23, 25, 28, 46, 47, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67
                Select Case graphyType
                    Case 23, 25, 28
                        H = infoarr(1)
                    Case 46, 47, 58, 59, 61, 62
                        H = infoarr(6)
                        dh += infoarr(10)
                    Case 60
                        H = infoarr(5)
                        dh += infoarr(9)
                    Case 63
                        H = infoarr(7)
                        dh += infoarr(11)
                    Case 64, 65, 66, 67
                        H = infoarr(5)
                        dh += infoarr(9)
                End Select
                ' Line1 is the wall over the span and line2 the opening band from dh to dh+H;
                ' WlineKouWline keeps only the wall outside the band.
                Dim Line1 As LineHight = New LineHight()
                Line1.pt0 = dpt0 : Line1.downhight0 = wdownhee : Line1.uphight0 = wuphee
                Line1.pt1 = dpt1 : Line1.downhight1 = wdownhee1 : Line1.uphight1 = wuphee1

                Dim line2 As LineHight = New LineHight()
                line2.pt0 = dpt0 : line2.downhight0 = dh : line2.uphight0 = dh + H
                line2.pt1 = dpt1 : line2.downhight1 = dh : line2.uphight1 = dh + H
                WlineKouWline(Line1, line2, col)

            ' For these types and any type not listed, nothing is added for the span itself, so
            ' the wall there is left out.
            Case 24, 27
            Case 26, 29
            Case 84
                '好像有两条线
                Dim uph1, uph2 As Double
                uph1 = dh + infoarr(1)
                uph2 = uph1 + infoarr(2)
                Dim wuphee2 As Double = uph2 + infoarr(3)

                ' Here the band subtracted runs from dh to dh plus infoarr(1).
                Dim Line1 As LineHight = New LineHight()
                Line1.pt0 = dpt0 : Line1.downhight0 = wdownhee : Line1.uphight0 = wuphee
                Line1.pt1 = dpt1 : Line1.downhight1 = wdownhee1 : Line1.uphight1 = wuphee1

                Dim line2 As LineHight = New LineHight()
                line2.pt0 = dpt0 : line2.downhight0 = dh : line2.uphight0 = uph1
                line2.pt1 = dpt1 : line2.downhight1 = dh : line2.uphight1 = uph1
                WlineKouWline(Line1, line2, col)

        End Select
    End Sub
    ''' <summary>
    ''' Subtracts band tempwline from wall piece wline and adds what stays to col, as at most one
    ''' strip below and one above. Heights are compared end by end; where a band edge is above the
    ''' wall edge at one end and below at the other, the edges cross and the strip stops at the
    ''' crossing, tapering to zero height there.
    ''' </summary>
    Private Sub WlineKouWline(ByVal wline As LineHight, ByVal tempwline As LineHight, ByRef col As Collection)   '求处于线上面矩形中的线，将它加入到wlinecol中
        ' A band wholly at or below the wall bottom, or wholly at or above its top, leaves the
        ' wall whole.
        If (tempwline.uphight0 <= wline.downhight0 And tempwline.uphight1 <= wline.downhight1) Then
            col.Add(wline)
            Exit Sub
        End If
        If (tempwline.downhight0 >= wline.uphight0 And tempwline.downhight1 >= wline.uphight1) Then '立在墙上的情况
            col.Add(wline)
            Exit Sub
        End If
        Dim db, db1, wid, scale As Double, f As Double
        wid = ComponentMath.CalcDistance(wline.pt0, wline.pt1)
        Dim pt As PointDouble
        ' The opening starts at or above the wall bottom at both ends. The strip below it is added
        ' unless the bottoms match at both ends, so no zero-height piece is made.
        If (tempwline.downhight0 >= wline.downhight0 And tempwline.downhight1 >= wline.downhight1) Then   '不管立墙与坐下墙,以上是大于情况
            If (tempwline.downhight0 <> wline.downhight0 Or tempwline.downhight1 <> wline.downhight1) Then
                '加入一段不相交的线要作闭合
                AddLinetoCol(wline.pt0, wline.downhight0, tempwline.downhight0, wline.pt1, wline.downhight1, tempwline.downhight1, col)
            End If
            ' A band top at or over the wall top at both ends leaves nothing above.
            If tempwline.uphight0 >= wline.uphight0 And tempwline.uphight1 >= wline.uphight1 Then
                Exit Sub  '高度都大于
            Else
                ' A band top at or under the wall top at both ends leaves a full-length strip
                ' above it.
                If tempwline.uphight0 <= wline.uphight0 And tempwline.uphight1 <= wline.uphight1 Then
                    AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                    Exit Sub '只有一个底线时
                End If
                ' Reached only when the opening's top crosses the wall's top strictly, so db and
                ' db1 are both nonzero. f = wid * db1 / (db + db1); e.g. wid 3000, db 200, db1 100
                ' gives scale 2 and f = 1000, so the crossing lies f back from pt1.
                db = Math.Abs(tempwline.uphight0 - wline.uphight0)
                db1 = Math.Abs(tempwline.uphight1 - wline.uphight1)
                scale = db / db1
                f = wid / (1 + scale)
                pt = ComponentMath.GetExtendPt(wline.pt0, wline.pt1, -f)
                Dim wpth As Double
                GetPsBgByline(pt, wline.pt0, wline.uphight0, wline.pt1, wline.uphight1, wpth)
                '如果交点的高度所处的那条线的端点是小的情况
                If tempwline.uphight0 < wline.uphight0 And tempwline.uphight1 > wline.uphight1 Then
                    AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, pt, wpth, wpth, col)
                Else
                    AddLinetoCol(pt, wpth, wpth, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                End If
            End If
        ElseIf (tempwline.downhight0 <= wline.downhight0 And tempwline.downhight1 <= wline.downhight1) Then  '实际是坐墙上的以下是小于情况
            ' The band reaches at or under the wall bottom at both ends, so no strip below is made
            ' and only the top is handled.
            If tempwline.uphight0 >= wline.uphight0 And tempwline.uphight1 >= wline.uphight1 Then
                Exit Sub   '高度都大于
            Else
                If tempwline.uphight0 <= wline.uphight0 And tempwline.uphight1 <= wline.uphight1 Then
                    AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                    Exit Sub '只有一个底线时
                End If
                db = Math.Abs(tempwline.uphight0 - wline.uphight0)
                db1 = Math.Abs(tempwline.uphight1 - wline.uphight1)
                scale = db / db1
                f = wid / (1 + scale)
                pt = ComponentMath.GetExtendPt(wline.pt0, wline.pt1, -f)
                Dim wpth As Double
                GetPsBgByline(pt, wline.pt0, wline.uphight0, wline.pt1, wline.uphight1, wpth)
                '如果交点的高度所处的那条线的端点是小的情况
                If tempwline.uphight0 < wline.uphight0 And tempwline.uphight1 > wline.uphight1 Then
                    AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, pt, wpth, wpth, col)
                Else
                    AddLinetoCol(pt, wpth, wpth, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                End If
            End If
        Else
            ' The band bottom crosses the wall bottom strictly, so db and db1 are nonzero; e.g. db
            ' 100 and db1 300 with wid 4000 give scale 1/3 and f 3000.
            db = Math.Abs(tempwline.downhight0 - wline.downhight0)
            db1 = Math.Abs(tempwline.downhight1 - wline.downhight1)
            scale = db / db1
            f = wid / (1 + scale)
            pt = ComponentMath.GetExtendPt(wline.pt0, wline.pt1, -f)
            Dim wpth As Double
            GetPsBgByline(pt, wline.pt0, wline.downhight0, wline.pt1, wline.downhight1, wpth)
            ' Band bottom under the wall bottom at pt0 and over it at pt1 puts the wall below the
            ' band between the crossing and pt1; otherwise between pt0 and the crossing.
            If tempwline.downhight0 < wline.downhight0 And tempwline.downhight1 > wline.downhight1 Then
                AddLinetoCol(pt, wpth, wpth, wline.pt1, wline.downhight1, tempwline.downhight1, col)
            Else
                AddLinetoCol(wline.pt0, wline.downhight0, tempwline.downhight0, pt, wpth, wpth, col)
            End If
            '上面相交才添加线，下面没相交不用加。
            If tempwline.uphight0 >= wline.uphight0 And tempwline.uphight1 >= wline.uphight1 Then
                Exit Sub
            Else
                If tempwline.uphight0 <= wline.uphight0 And tempwline.uphight1 <= wline.uphight1 Then
                    AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                    Exit Sub '只有一个底线时
                Else
                    '加上面两个点长度和模型
                    db = Math.Abs(tempwline.uphight0 - wline.uphight0)
                    db1 = Math.Abs(tempwline.uphight1 - wline.uphight1)
                    scale = db / db1
                    f = wid / (1 + scale)
                    pt = ComponentMath.GetExtendPt(wline.pt0, wline.pt1, -f)
                    GetPsBgByline(pt, wline.pt0, wline.uphight0, wline.pt1, wline.uphight1, wpth)
                    If tempwline.uphight0 < wline.uphight0 And tempwline.uphight1 > wline.uphight1 Then
                        AddLinetoCol(wline.pt0, tempwline.uphight0, wline.uphight0, pt, wpth, wpth, col)
                    Else
                        AddLinetoCol(pt, wpth, wpth, wline.pt1, tempwline.uphight1, wline.uphight1, col)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Packs point, bottom and top for one end, then the same for the other, into a new LineHight
    ''' and appends it to col.
    ''' </summary>
    Private Sub AddLinetoCol(ByVal pt0 As PointDouble, ByVal downht As Double, ByVal upht As Double, ByVal pt1 As PointDouble, ByVal downht1 As Double, ByVal upht1 As Double, ByRef col As Collection)
        Dim line As New LineHight
        line.pt0 = pt0
        line.downhight0 = downht
        line.uphight0 = upht
        line.pt1 = pt1
        line.downhight1 = downht1
        line.uphight1 = upht1
        col.Add(line)
    End Sub
    Protected Sub AddArcDoor(ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByVal wPly As Integer, ByVal dheight As Integer, _
                           ByVal wheight As Integer, ByVal moveWidth As Integer)
        ' Reads the arc block for a curved opening; its centre and radius come from the block's
        ' bounding rectangle DblMbr.
        Dim a1 As ArcBlock = CadObj.GetObjValue(fno, fid)
        Dim a As ArcBlock = a1
        Dim parent As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & a1.PenCode & ";"
        ' H is wheight as given, not measured from the sill as in the straight case.
        Dim h As String = "H=" & wheight / div & ";"
        ' CZ1 and CZ2 are fixed at 0 for arcs.
        Dim CZ As String = "CZ1=" & 0 & ";" & "CZ2=" & 0 & ";"

        Dim z As String = "Z=" & (floorHeight + dheight) / div & ";"
        Dim Th As String = "Th=" & wPly / div & ";"
        Dim relationid As String = "RelationWall=" & wfid & ";"
        Dim ps0 As PointDouble = ComponentMath.GetOriginPtByMbr(a.DblMbr)
        Dim r As Double = ComponentMath.GetRadiusByMbr(a.DblMbr)
        ' Each angle is mirrored as 360 minus it, with start and end swapped so the sweep keeps
        ' its extent: StartAng 30 and EndAng 90 become 270 and 330. Subtraction and division bind
        ' tighter than &, so each value is computed before it is appended.
        Dim arc As String = "ARC=" & ps0.X / div & "," & ps0.Y / div & "," & r / div & "," & 360 - a.EndAng & "," & 360 - a.StartAng & ";"
        ' Joined in the same key order as the straight case, with ARC in place of PTS.
        Cad3D.AddBuildingElement(parent & "T=" & "IfcWallRelation" & ";" & relationid & arc & h & CZ & z & Th)
    End Sub
End Class
