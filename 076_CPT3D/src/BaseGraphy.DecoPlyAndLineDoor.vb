' Finds the wall or girder that a drawn decoration strip runs along, reads plate sizes from the
' property-size tables, and sends 3D building elements to PubModule.Cad3D. GetDecoWalll and
' GetDecoGirder search CAD layers inside the strip's bounding rectangle. They return the matched
' layer number and object id through ByRef arguments, or False when nothing fits. GetMTJUDHeight
' combines GetMTJPly with GetJCCPTUpHeight to get a top and a bottom height. ADDXieMian2 turns an
' ordered union outline into a three-point plate record. AddLineDoor and AddShuanCenWall emit a
' wall-relation record or stacked solids from the CAD geometry.
Imports Cad3DLib
Imports CadLib
Imports Func
Imports FileOper
Imports FloorProperData
Imports System.Math
Partial Public Class BaseGraphy

    '获取装饰条对应的墙
    Protected Function GetDecoWalll(ByVal fno As Integer, ByVal fid As Integer, ByRef wfno As Integer, ByRef wfid As Integer) As Boolean
        ' Both outputs start at 0, but once the base wall layer is computed below, a False return
        ' leaves wfno holding that base value rather than 0.
        wfno = 0
        wfid = 0
        Dim decodata As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If decodata Is Nothing Then Return False
        ' wfno is a base layer number: candidate walls are read from wfno + 1 and wfno + 2, and a
        ' match returns wfno raised to one of those two.
        wfno = LayerObjectClass.Swalefno(fno, WallClass.MFno)
        Dim cusDfnos1() As Integer = Nothing, cusDfnos2() As Integer = Nothing, cusDfnos() As Integer = Nothing, mbr As New MBRVar
        Dim wdata As GraphicsBlock
        LayerObjectClass.GetMbrValue(decodata, mbr)
        CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, cusDfnos1)
        CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, cusDfnos2)
        ' The single id list cusDfnos built here is used by all three passes below, looked up on
        ' layer wfno + 1 and, where noted, on wfno + 2.
        ComponentMath.Getfids(cusDfnos1, cusDfnos2, cusDfnos)
        If cusDfnos Is Nothing Then Return False
        Dim rec As New GraphyRec, i%
        ' First pass, layer wfno + 1: skips type 0 and objects of a different kind from the strip,
        ' then tries the custom type first, polylines next and arcs last.
        For i = 0 To cusDfnos.Length - 1
            wdata = CadObj.GetObjValue(wfno + 1, cusDfnos(i), rec)
            If wdata Is Nothing Then Continue For
            If Not LayerObjectClass.IsSameType(decodata, wdata) Then Continue For
            If rec.type = 0 Then Continue For
            If rec.type = PFType.PT_客户定制 Then
                ' Custom walls are read as polylines; one whose first two points coincide is
                ' skipped.
                If ComponentMath.IsSamePoint(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1)) Then Continue For   '2014---自定义不输出
                If ComponentMath.IsLineCantionLine(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1), CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) Then
                    ' mbr is replaced by the custom wall's own box; none of the later passes read
                    ' mbr again.
                    LayerObjectClass.GetMbrValue(wdata, mbr)
                    Dim ffids() As Integer = Nothing, m%
                    CadObj.GetLayerObj(wfno + 1, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids)
                    ' With nothing on wfno + 1 inside the custom wall's box, only wfno + 2 is
                    ' tried, and any object there of nonzero type is taken.
                    If ffids Is Nothing Then
                        CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids)
                        If ffids Is Nothing Then
                            Continue For
                        End If
                        For m = 0 To ffids.Length - 1
                            CadObj.GetRecByfid(wfno + 2, ffids(m), rec)
                            If rec.type <> 0 Then
                                wfid = ffids(m)
                                wfno = wfno + 2
                                Return True
                            End If
                        Next
                    Else
                        ' On wfno + 1 the first object that is neither type 0 nor custom wins; if
                        ' none qualifies, the same box is searched again on wfno + 2.
                        For m = 0 To ffids.Length - 1
                            CadObj.GetRecByfid(wfno + 1, ffids(m), rec)
                            If rec.type = PFType.PT_客户定制 Or rec.type = 0 Then
                                Continue For
                            Else
                                wfid = ffids(m)
                                wfno = wfno + 1
                                Return True
                            End If
                        Next
                        CadObj.GetLayerObj(wfno + 2, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, ffids)
                        If ffids Is Nothing Then Continue For
                        For m = 0 To ffids.Length - 1
                            CadObj.GetRecByfid(wfno + 2, ffids(m), rec)
                            If rec.type <> 0 Then
                                wfid = ffids(m)
                                wfno = wfno + 2
                                Return True
                            End If
                        Next
                    End If
                End If
            ElseIf TypeOf decodata Is PolyLineBlock Then
                If TypeOf wdata Is PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1), CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) Then
                        wfid = cusDfnos(i)
                        wfno = wfno + 1
                        Return True
                    End If
                End If
            ElseIf TypeOf wdata Is ArcBlock Then
                If ComponentMath.IsArcParallel(decodata, wdata) Then
                    wfid = cusDfnos(i)
                    wfno = wfno + 1
                    Return True
                End If
            End If
        Next

        ' Second pass, layer wfno + 2, with the same polyline and arc tests but no special
        ' handling for the custom type.
        For i = 0 To cusDfnos.Length - 1
            wdata = CadObj.GetObjValue(wfno + 2, cusDfnos(i), rec)
            If rec.type = 0 Then Continue For
            If Not LayerObjectClass.IsSameType(decodata, wdata) Then Continue For
            If TypeOf decodata Is PolyLineBlock Then
                If TypeOf wdata Is PolyLineBlock Then
                    If ComponentMath.IsSamePoint(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1)) Then Continue For
                    If ComponentMath.IsLineCantionLine(CType(wdata, PolyLineBlock).ps(0), CType(wdata, PolyLineBlock).ps(1), CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) Then
                        wfid = cusDfnos(i)
                        wfno = wfno + 2
                        Return True
                    End If
                End If
            ElseIf TypeOf wdata Is ArcBlock Then
                If ComponentMath.IsArcParallel(decodata, wdata) Then
                    wfid = cusDfnos(i)
                    wfno = wfno + 2
                    Return True
                End If
            End If
        Next
        ' Third, looser pass: a polyline wall only has to be parallel to the strip with either end
        ' on the strip's line, and each id is tried on wfno + 1 before wfno + 2.
        Dim wpt0 As PointDouble, wpt1 As PointDouble, dpt0 As PointDouble, dpt1 As PointDouble
        For i = 0 To cusDfnos.Length - 1
            wdata = CadObj.GetObjValue(wfno + 1, cusDfnos(i), rec)
            If rec.type = 0 Then Continue For
            If Not LayerObjectClass.IsSameType(decodata, wdata) Then Continue For
            wdata.GetBegEndPoint(wpt0, wpt1)
            If TypeOf decodata Is PolyLineBlock Then
                ' The strip's endpoints are read here and reused for the wfno + 2 test of the same
                ' id.
                decodata.GetBegEndPoint(dpt0, dpt1)
                If ComponentMath.IsParallel(dpt0, dpt1, wpt0, wpt1) = False Then Continue For
                If (ComponentMath.IsOnLine(wpt0, dpt0, dpt1) Or ComponentMath.IsOnLine(wpt1, dpt0, dpt1)) Then
                    wfno = wfno + 1
                    wfid = cusDfnos(i)
                    Return True
                End If
                wdata = CadObj.GetObjValue(wfno + 2, cusDfnos(i))
                If wdata Is Nothing Then Continue For
                wdata.GetBegEndPoint(wpt0, wpt1)
                If (ComponentMath.IsOnLine(wpt0, dpt0, dpt1) Or ComponentMath.IsOnLine(wpt1, dpt0, dpt1)) Then
                    wfno = wfno + 2
                    wfid = cusDfnos(i)
                    Return True
                End If
            ElseIf TypeOf wdata Is ArcBlock Then
                If ComponentMath.IsArcParallel(decodata, wdata) Then
                    wfid = cusDfnos(i)
                    wfno = wfno + 1
                    Return True
                End If
                wdata = CadObj.GetObjValue(wfno + 2, cusDfnos(i))
                If wdata Is Nothing Then Continue For
                If ComponentMath.IsArcParallel(decodata, wdata) Then
                    wfid = cusDfnos(i)
                    wfno = wfno + 2
                    Return True
                End If
            End If
        Next
        ' Reaching here means no pass matched, and wfno is left at the base value.
        Return False
    End Function

    '获取装饰条对应的梁
    Protected Function GetDecoGirder(ByVal fno As Integer, ByVal fid As Integer, ByRef gfno As Integer, ByRef gfid As Integer) As Boolean
        gfno = 0
        gfid = 0
        Dim decodata As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If decodata Is Nothing Then Return False
        ' The girder layer is taken from the structural plan paper of the current floorNum; gfno
        ' keeps that layer number even when False is returned.
        Dim pid As Integer = PaperClass.GetPaperId("结构平面图", floorNum)
        gfno = CadObj.GetRealFno(pid, GriderClass.MWFno)
        Dim cusDfnos() As Integer = Nothing, mbr As New MBRVar
        LayerObjectClass.GetMbrValue(decodata, mbr)
        CadObj.GetLayerObj(gfno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, cusDfnos)
        Dim gdata As GraphicsBlock = Nothing
        If cusDfnos IsNot Nothing Then
            For i As Integer = 0 To cusDfnos.Length - 1
                gdata = CadObj.GetObjValue(gfno, cusDfnos(i))
                If TypeOf decodata Is PolyLineBlock Then
                    If TypeOf gdata Is PolyLineBlock Then
                        ' Each segment of a polyline girder is tested. A segment that lies along
                        ' the strip counts only if it is longer than half the strip: for a strip
                        ' 3000 long, a 1600 segment matches and a 1400 one does not.
                        For j As Integer = 0 To CType(gdata, PolyLineBlock).ps.Length - 2
                            If ComponentMath.IsLineAtLine(CType(gdata, PolyLineBlock).ps(j), CType(gdata, PolyLineBlock).ps(j + 1), CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) Then
                                If ComponentMath.CalcDistance(CType(gdata, PolyLineBlock).ps(j), CType(gdata, PolyLineBlock).ps(j + 1)) > ComponentMath.CalcDistance(CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) / 2 Then
                                    gfid = cusDfnos(i)
                                    Return True
                                End If
                            End If

                        Next
                    ElseIf TypeOf gdata Is UnionBlock Then
                        ' A union girder's data collection is indexed from 1.
                        For j As Integer = 1 To CType(gdata, UnionBlock).data.Count
                            Dim gdata2 As GraphicsBlock = CType(gdata, UnionBlock).data.Item(j)
                            If TypeOf gdata2 Is PolyLineBlock Then
                                ' Only the first two points of each polyline member of a union
                                ' girder are tested, with the same half-length rule.
                                If ComponentMath.IsLineAtLine(CType(gdata2, PolyLineBlock).ps(0), CType(gdata2, PolyLineBlock).ps(1), CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) Then
                                    If ComponentMath.CalcDistance(CType(gdata2, PolyLineBlock).ps(0), CType(gdata2, PolyLineBlock).ps(1)) > ComponentMath.CalcDistance(CType(decodata, PolyLineBlock).ps(0), CType(decodata, PolyLineBlock).ps(1)) / 2 Then
                                        gfid = cusDfnos(i)
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    End If
                ElseIf TypeOf decodata Is ArcBlock Then
                    ' Arcs are matched by the centre points GetOriginPtByMbr derives from the two
                    ' bounding boxes; radius is not compared.
                    If TypeOf gdata Is ArcBlock AndAlso ComponentMath.IsSamePoint(ComponentMath.GetOriginPtByMbr(gdata.DblMbr), ComponentMath.GetOriginPtByMbr(decodata.DblMbr)) Then
                        gfid = cusDfnos(i)
                        Return True
                    End If
                    If Not TypeOf gdata Is UnionBlock Then Continue For
                    For j As Integer = 1 To CType(gdata, UnionBlock).data.Count
                        Dim gdata2 As GraphicsBlock = CType(gdata, UnionBlock).data.Item(j)
                        If TypeOf gdata2 Is ArcBlock Then
                            Dim pt0 As PointDouble = ComponentMath.GetOriginPtByMbr(gdata2.DblMbr)
                            Dim pt1 As PointDouble = ComponentMath.GetOriginPtByMbr(decodata.DblMbr)
                            If ComponentMath.IsSamePoint(pt0, pt1) Then
                                gfid = cusDfnos(i)
                                Return True
                            End If
                        End If
                    Next
                End If
            Next i
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks up the size table of the type's public id and returns its first entry; the call
    ''' expects the lookup to fill at least one entry.
    ''' </summary>
    Public Function GetMTJPly(ByVal [type] As Integer) As Integer
        Dim sizeArr As Integer() = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId([type]), sizeArr)
        Return sizeArr(0)
    End Function

    ''' <summary>
    ''' Same first-entry lookup as GetMTJPly.
    ''' </summary>
    Public Function GetDBHJDPly(ByVal [type] As Integer) As Integer
        Dim sizeArr As Integer() = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId([type]), sizeArr)
        Return sizeArr(0)
    End Function

    ''' <summary>
    ''' Same first-entry lookup as GetMTJPly.
    ''' </summary>
    Public Function GetQLBHJDPly(ByVal [type] As Integer) As Integer
        Dim sizeArr As Integer() = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId([type]), sizeArr)
        Return sizeArr(0)
    End Function

    ''' <summary>
    ''' Delegates to MemoryProperDataClass with this drawing's CadObj.
    ''' </summary>
    Protected Function GetJCCPTUpHeight(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Return MemoryProperDataClass.GetJCCPTUpHeight(CadObj, fno, fid)
    End Function

    ''' <summary>
    ''' The bottom is the top height minus the size of the object's record type: an up height of
    ''' 3000 with a size of 120 gives a bottom of 2880.
    ''' </summary>
    Public Sub GetMTJUDHeight(ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        Dim ply As Integer
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ply = GetMTJPly(rec.type)
        upHeight = GetJCCPTUpHeight(fno, fid)
        dowHeight = upHeight - ply
    End Sub

    ''' <summary>
    ''' Emits one IfcPlate from three points of the union outline; each point's height comes from
    ''' GetPsBg and is lowered by ply.
    ''' </summary>
    Public Sub ADDXieMian2(ByVal fno As Integer, ByVal fid As Integer, ByVal pencode As Integer, ByVal unionobj As UnionBlock, ByVal unionData As String, ByVal hpt0 As PointDouble, ByVal hheight As Double, ByVal hpt1 As PointDouble, ByVal angle As Double, ByVal ply As Integer, ByVal floorhight As Double)

        ' Sorting and de-duplicating first puts the members in order, so that each member's ends
        ' meet the next one; the walk below relies on this.
        unionobj.SortSegment()
        unionobj.RemoveRepeatPt()
        ' pts holds two endpoints per member: member j fills pts(2j-2) and pts(2j-1).
        Dim j As Integer, pts(unionobj.data.Count * 2 - 1) As PointDouble, pslist As New Collection
        Dim flag As Boolean, rec(unionobj.data.Count - 1) As Collection
        Dim sum As Double = 0
        Dim wl0 As Double, wl1 As Double
        For j = 1 To unionobj.data.Count
            CType(unionobj.data(j), GraphicsBlock).GetBegEndPoint(pts(j * 2 - 2), pts(j * 2 - 1))
        Next
        ' Manhattan distances from each end of the first member to the nearer end of the second.
        ' This needs at least two members.
        wl0 = Min(Abs(pts(0).X - pts(2).X) + Abs(pts(0).Y - pts(2).Y), Abs(pts(0).X - pts(3).X) + Abs(pts(0).Y - pts(3).Y))
        wl1 = Min(Abs(pts(1).X - pts(2).X) + Abs(pts(1).Y - pts(2).Y), Abs(pts(1).X - pts(3).X) + Abs(pts(1).Y - pts(3).Y))
        ' The walk starts at the first member's end that is farther from the second member. For
        ' (0,0)-(100,0) followed by a member starting at (100,0), wl0 = 100 and wl1 = 0, so j = 0
        ' and the walk starts at (0,0).
        If wl0 < wl1 Then
            j = 1
        Else

            j = 0
        End If
        Dim cx As Single = pts(j).X, cy As Single = pts(j).Y, k As Integer = 0
        For j = 1 To unionobj.data.Count
            rec(j - 1) = New Collection
            '判断当前线段是正序还是逆序
            If Abs(pts(k).X - cx) + Abs(pts(k).Y - cy) <= Abs(pts(k + 1).X - cx) + Abs(pts(k + 1).Y - cy) Then
                flag = True

                cx = pts(k + 1).X
                cy = pts(k + 1).Y
            Else
                flag = False
                cx = pts(k).X
                cy = pts(k).Y
            End If
            ' Polyline members pass their point array and arc members the arc itself to AddPs,
            ' along with flag.
            If TypeOf unionobj.data(j) Is PolyLineBlock Then
                AddPs(rec(j - 1), CType(unionobj.data(j), PolyLineBlock).ps, flag)
            Else
                AddPs(rec(j - 1), CType(unionobj.data(j), ArcBlock), flag)
            End If

            k = k + 2
        Next

        ' The member collections are 1-based and read in X,Y pairs from item 3, so items 1 and 2
        ' of every member are not copied.
        For k = 0 To rec.Length - 1
            For j = 3 To rec(k).Count Step 2

                pslist.Add(CDbl(rec(k)(j)))
                pslist.Add(CDbl(rec(k)(j + 1)))
            Next
        Next
        Dim counter As Integer = 1


        Dim hh As Double()
        ' Each point takes three slots (X, Z, Y), and pslist holds two values per point, hence the
        ' factor 1.5.
        ReDim hh(CInt(pslist.Count * 1.5) - 1)
        j = 0
        For k = 1 To pslist.Count Step 2
            hh(j) = pslist.Item(k)
            j = j + 1

            ' sum is read back after GetPsBg as the point's height.
            GetPsBg(New PointDouble(pslist.Item(k), pslist.Item(k + 1)), hpt0, CType(hheight, Integer), hpt1, angle, sum, floorhight)


            hh(j) = sum - ply
            j = j + 1
            hh(j) = pslist.Item(k + 1)
            j = j + 1

            ' counter stops rising at 3, so this always compares the third point's Z with the
            ' first two. The loop runs on to the end when they are equal and stops at once
            ' otherwise; either way the third point becomes PT3.
            If counter > 2 Then
                If (hh(3 * counter - 2) = hh(1)) And (hh(3 * (counter) - 2) = hh(4)) Then
                    Continue For
                Else
                    Exit For
                End If


            End If

            counter = counter + 1

        Next
        ' With fewer than three points hh is shorter than counter * 3. For two points, hh has 6
        ' slots and counter is 3, so nothing is emitted.
        If hh.Length < counter * 3 Then Exit Sub
        ' Every coordinate and height is divided by div; PT values use slots 0 and 2 of each
        ' triple and Z uses slot 1.
        PubModule.Cad3D.AddBuildingElement("FNO=" & fno & ";ID=" & fid & ";PenCode=" & pencode & ";T=IfcPlate;H=" & (ply / div) & ";PT1=" & hh(0) / div & "," & hh(2) / div & ";Z1=" & hh(1) / div & ";PT2=" & hh(3) / div & "," & hh(5) / div & ";Z2=" & hh(4) / div & ";PT3=" & hh((counter * 3) - 3) / div & "," & hh((counter * 3) - 1) / div & ";Z3=" & hh((counter * 3) - 2) / div & ";" & unionData)

    End Sub

    '增加线类门
    Protected Sub AddLineDoor(ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, ByVal wPly As Integer, ByVal dheight As Integer, ByVal wheight As Integer, ByVal moveWidth As Integer)
        ' The door line is read as a polyline and needs at least two points.
        Dim drawObj As PolyLineBlock = CadObj.GetObjValue(fno, fid)
        If drawObj.ps Is Nothing OrElse drawObj.ps.Length < 2 Then Exit Sub
        Dim pt0 As PointDouble = drawObj.ps(0), pt1 As PointDouble = drawObj.ps(1), dfno As Integer
        ' The endpoints are swapped whenever PtOrder returns zero or more.
        If PtOrder(pt0, pt1) >= 0 Then
            Dim pt2 As PointDouble = pt0
            pt0 = pt1 : pt1 = pt2
        End If
        Dim rec As Integer(), cusDfnos As Integer(), mbr As MBRVar
        rec = Nothing : dfno = LayerObjectClass.Swalefno(wfno, DoorWindowClass.MFno)
        mbr = New MBRVar : LayerObjectClass.GetMbrValue(drawObj, mbr)
        ' The door/window layer on the same paper as fno is searched inside the line's bounding
        ' rectangle.
        CadObj.GetLayerObj(CadObj.GetRealFno(LayerObjectClass.GetPaperIdByFno(fno), DoorWindowClass.MFno), mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, rec)
        ' When that search finds nothing, a wall-relation record is emitted instead. For example,
        ' with floorHeight 3000, dheight 900 and div = 1000, Z is 3.9.
        If rec Is Nothing OrElse rec.Length = 0 Then
            Dim str0$, str1$, str2$, str3$, str4$, str5$, str6$
            str0 = "FNO=" & fno & ";ID=" & fid & ";PenCode=" & drawObj.PenCode & ";"
            str1 = "CZ1=" & CStr(0) & ";CZ2=" & CStr(0) & ";"
            str2 = "H=" & CStr(wheight / div) & ";"
            str3 = "Z=" & CStr((floorHeight + dheight) / div) & ";"
            str4 = "Th=" & CStr(wPly / div) & ";"
            str5 = "RelationWall=" & CStr(wfid) & ";"
            str6 = "PTS=" & pt0.X / div & "," & pt0.Y / div & "," & pt1.X / div & "," & pt1.Y / div & ";"
            PubModule.Cad3D.AddBuildingElement(str0 & "T=IfcWallRelation;" & str5 & str6 & str2 & str1 & str3 & str4)
        Else
            ' Here bottom heights are dheight and top heights dheight + wheight at both ends, e.g.
            ' 900 and 3000 for an opening 2100 high.
            OrderLineDoor(dfno, rec)
            Dim hight As LineHight : hight.pt0 = pt0 : hight.pt1 = pt1
            hight.downhight0 = dheight : hight.downhight1 = dheight
            hight.uphight0 = dheight + wheight : hight.uphight1 = dheight + wheight
        End If
    End Sub

    ''' <summary>
    ''' Needs a size table of exactly four entries: entries 1 to 3 are stacked section heights above
    ''' Dheigth. AddCube takes wply as the fifth argument, the sixth as a height and the seventh as
    ''' a base elevation.
    ''' </summary>
    Private Sub AddShuanCenWall(ByVal fno As Integer, ByVal fid As Integer, ByVal Dheigth As Integer, ByVal wply As Integer, ByVal floorHeight As Integer, ByVal wallHeight As Integer)
        Dim drawObj As GraphicsBlock, rec As New GraphyRec
        drawObj = CadObj.GetObjValue(fno, fid, rec)
        Dim hightArr As Integer() = Nothing
        MemoryProperDataClass.GetMapInfoSize(MemoryProperDataClass.GetPubId(rec.type), hightArr)
        If hightArr Is Nothing Then Exit Sub
        If drawObj Is Nothing Then Exit Sub
        If hightArr.Length <> 4 Then Exit Sub
        If TypeOf drawObj Is PolyLineBlock Then
            Dim pline As PolyLineBlock = CType(drawObj, PolyLineBlock)


            ' Four slabs, each 5 high, mark the section boundaries at Dheigth, +h1, +h1+h2 and
            ' +h1+h2+h3.
            PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, 5, Dheigth)

            PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, 5, Dheigth + hightArr(1))


            PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, 5, Dheigth + hightArr(1) + hightArr(2))
            PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, 5, Dheigth + hightArr(1) + hightArr(2) + hightArr(3))
            ' Wall fill from floorHeight up to Dheigth, or the full wallHeight when Dheigth
            ' reaches the wall top. With floor 0, wall 3000 and Dheigth 900, the fill is 900 high
            ' at 0.
            If Dheigth < floorHeight + wallHeight Then
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, Dheigth - floorHeight, floorHeight)
            Else
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, wallHeight, floorHeight)
            End If
            ' The middle section is trimmed by whatever passes the wall top. With Dheigth 900, h1
            ' 600, h2 1800 and a top at 3000, the overshoot is 300, so the section is 1500 high;
            ' if the overshoot exceeds h2, its height is 0.
            If hightArr(2) + Dheigth + hightArr(1) < floorHeight + wallHeight Then
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, hightArr(2), Dheigth + hightArr(1))
            Else
                Dim Upheigth As Double = hightArr(2) + Dheigth + hightArr(1) - floorHeight - wallHeight
                If hightArr(2) - Upheigth < 0 Then
                    Upheigth = 0
                Else
                    Upheigth = hightArr(2) - Upheigth
                End If
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, Upheigth, Dheigth + hightArr(1))
            End If
            ' Fill from the last boundary to the wall top. With floor 0, wall 3000, Dheigth 900
            ' and sections 300, 600 and 300, the boundary is at 2100 and the fill is 900.
            If Dheigth + hightArr(1) + hightArr(2) + hightArr(3) < floorHeight + wallHeight Then
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, wallHeight - (Dheigth - floorHeight + hightArr(1) + hightArr(2) + hightArr(3)), Dheigth + hightArr(1) + hightArr(2) + hightArr(3))
            Else
                PubModule.Cad3D.AddCube(pline.ps(0).X, pline.ps(0).Y, pline.ps(1).X, pline.ps(1).Y, wply, 0, Dheigth + hightArr(1) + hightArr(2) + hightArr(3))
            End If
            ' Each end point is shifted by +wply/2 and -wply/2 through MoveByCross, so the end
            ' cubes span the wall thickness.
            Dim pt0 As PointDouble = pline.ps(0), pt1 As PointDouble = pline.ps(0), sp0 As PointDouble = pline.ps(1), sp1 As PointDouble = pline.ps(1)
            ComponentMath.MoveByCross(pt0, sp0, wply / 2)
            ComponentMath.MoveByCross(pt1, sp1, -wply / 2)
            PubModule.Cad3D.AddCube(pt0.X, pt0.Y, pt1.X, pt1.Y, 10, hightArr(1), Dheigth)
            PubModule.Cad3D.AddCube(sp0.X, sp0.Y, sp1.X, sp1.Y, 10, hightArr(1), Dheigth)
            PubModule.Cad3D.AddCube(pt0.X, pt0.Y, pt1.X, pt1.Y, 10, hightArr(3), Dheigth + hightArr(1) + hightArr(2))
            PubModule.Cad3D.AddCube(sp0.X, sp0.Y, sp1.X, sp1.Y, 10, hightArr(3), Dheigth + hightArr(1) + hightArr(2))
        Else
            ' Any object that is not a polyline is read as an arc, with centre and radius taken
            ' from its bounding box.
            Dim arc As ArcBlock = CType(drawObj, ArcBlock)
            Dim orgPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim readis As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' Angles become 360 - EndAng to 360 - StartAng: 30 to 90 becomes 270 to 330.
            PubModule.Cad3D.AddArcSolidOnY(orgPt.X, orgPt.Y, readis, wply, 5, 360 - arc.EndAng, 360 - arc.StartAng, Dheigth)
            PubModule.Cad3D.AddArcSolidOnY(orgPt.X, orgPt.Y, readis, wply, 5, 360 - arc.EndAng, 360 - arc.StartAng, Dheigth + hightArr(1))
            PubModule.Cad3D.AddArcSolidOnY(orgPt.X, orgPt.Y, readis, wply, 5, 360 - arc.EndAng, 360 - arc.StartAng, Dheigth + hightArr(1) + hightArr(2))
            PubModule.Cad3D.AddArcSolidOnY(orgPt.X, orgPt.Y, readis, wply, 5, 360 - arc.EndAng, 360 - arc.StartAng, Dheigth + hightArr(1) + hightArr(2) + hightArr(3))
            Dim pts1(1) As PointDouble, pts2(1) As PointDouble
            ' pts2 lies on the inner radius and pts1 on the outer one, so each end cube joins the
            ' inner and outer point at one arc end; no wall-fill pieces are made for arcs.
            ComponentMath.GetArcTowPs(orgPt, readis - wply / 2, 360 - arc.EndAng, 360 - arc.StartAng, pts2)
            ComponentMath.GetArcTowPs(orgPt, readis + wply / 2, 360 - arc.EndAng, 360 - arc.StartAng, pts1)
            PubModule.Cad3D.AddCube(pts1(0).X, pts1(0).Y, pts2(0).X, pts2(0).Y, 10, hightArr(1), Dheigth)
            PubModule.Cad3D.AddCube(pts1(1).X, pts1(1).Y, pts2(1).X, pts2(1).Y, 10, hightArr(1), Dheigth)
            PubModule.Cad3D.AddCube(pts1(0).X, pts1(0).Y, pts2(0).X, pts2(0).Y, 10, hightArr(3), Dheigth + hightArr(1) + hightArr(2))
            PubModule.Cad3D.AddCube(pts1(1).X, pts1(1).Y, pts2(1).X, pts2(1).Y, 10, hightArr(3), Dheigth + hightArr(1) + hightArr(2))
        End If

    End Sub
End Class
