' Turns loose CAD geometry into girder records: each Girder pairs two parallel side-line lists
' (llist0, llist1) with an Lbz annotation, and each ArcGirder pairs two concentric arcs with one.
' SetCol must run first to hand in the leader lines, annotation texts, line groups and arc groups;
' ComGirder then runs the whole pipeline and hands back four result collections. Leader lines are
' first chained onto texts. A cascade of matchers, strictest first, then takes a text, finds the
' nearest side line in lineShapes and a partner line at the annotated width, and removes both from
' the shared groups, so later passes only see what is left. Matched girders lying along the same
' pair of lines are merged and joined end to end, leftover lines become width-named girders, and
' single-side annotations finally split finished girders.
Imports CPTCalc.OrderClass
Imports CADComponentMath
Imports Func
Imports CadLib
Public Class ComGirderClass
    ''' <summary>
    ''' Inputs set by SetCol: lbzlinecol holds loose leader segments and lbzArcCol loose leader
    ''' arcs, both consumed as they are chained onto texts; lbztextcol holds texts for the first
    ''' stage of ComGirder, LbzNameCol texts for the second stage, and cuBzCol annotations applied
    ''' at the end to split finished girders.
    ''' </summary>
    Public lbzlinecol, lbzArcCol, lbztextcol, LbzNameCol, cuBzCol As New Collection
    ''' <summary>
    ''' Collection of groups, each a Collection of GirderLineShape; every matcher reads a group's
    ''' angle from its first line, so a group is expected to hold lines of one direction. Matched
    ''' lines are removed from their group, and emptied groups are dropped whenever a scan meets
    ''' them.
    ''' </summary>
    Public lineShapes As New Collection '保存直线形状表
    ''' <summary>
    ''' Groups of GirderArcShape; only groups with more than one arc are searched for concentric
    ''' pairs.
    ''' </summary>
    Public arcShapes As New Collection
    ''' <summary>
    ''' Queried only by GetNumbyGirder, for objects on the zqFnos layers.
    ''' </summary>
    Public Cadobj As CadCore
    ''' <summary>
    ''' Compared against the literals "次梁" and "基础梁" to choose the L or JCL prefix of names built
    ''' from a measured width.
    ''' </summary>
    Public cptclass_name As String
#Region "二次曲线处理"
    ''' <summary>
    ''' Texts from lbztextcol and LbzNameCol that lineSelectText has given leader lines; the
    ''' matchers read the last chained leader segment of each and remove a text once it produces a
    ''' girder.
    ''' </summary>
    Protected bncol, onlynamebncol As New Collection
    ''' <summary>
    ''' Finished girders that carry an annotation, returned as lineCol; also searched by
    ''' GetGirderName and split by the cuBzCol passes.
    ''' </summary>
    Protected linelastcol As New Collection
    ''' <summary>
    ''' Girders built from leftover lines without any annotation, named from their measured width
    ''' and returned as noLinecol.
    ''' </summary>
    Protected noSizeLineCol As New Collection
    ''' <summary>
    ''' Arc girders that got an annotation, either from a text or from an already-labelled arc with
    ''' the same centre.
    ''' </summary>
    Protected arcLastcol As New Collection
    ''' <summary>
    ''' Arc pairs that found no label at all, named from their width.
    ''' </summary>
    Protected ArcNoSizeCol As New Collection
    Protected TempPole As New Collection
    ''' <summary>
    ''' Exclusive upper bound on the side-to-side distance of an unannotated pair in GetNolbzGirder;
    ''' the lower bound there is fixed at 50.
    ''' </summary>
    Public MaxWidth As Integer = 1000
    ''' <summary>
    ''' Layer numbers searched by GetNumbyGirder; when empty or when iszqCheck is False, merged
    ''' girder groups get their leftover pieces by distance instead of by layer objects.
    ''' </summary>
    Public zqFnos() As Integer = Nothing
    Public iszqCheck As Boolean
    ''' <summary>
    ''' Largest gap between consecutive collinear lines that LianTongGirder and GetGirders close by
    ''' moving both ends to the midpoint; at the default 0 only ends that already coincide are
    ''' joined.
    ''' </summary>
    Public size As Integer
    ''' <summary>
    ''' Stores references to the caller's collections, not copies, so every removal the matchers
    ''' make is seen by the caller; it must run before ComGirder.
    ''' </summary>
    Public Sub SetCol(ByVal lbzlecol As Collection, ByVal lbzarccol As Collection, ByVal bzbstrcol As Collection, ByVal lbznamecol As Collection, ByVal cubzcol As Collection, ByVal lines As Collection, ByVal arcs As Collection, ByVal cad As CadCore, ByVal name As String)
        lbzlinecol = lbzlecol
        lbzArcCol = lbzarccol
        lbztextcol = bzbstrcol
        LbzNameCol = lbznamecol
        cuBzCol = cubzcol
        lineShapes = lines
        arcShapes = arcs
        Cadobj = cad
        cptclass_name = name
    End Sub
    ''' <summary>
    ''' Runs the whole pairing in a fixed order and hands back four collections. Order matters
    ''' because every pass removes the texts and lines it uses: passes with isppbn True, which
    ''' demand a partner line at the annotated width, run before the looser isppbn False passes, so
    ''' a measured guess never takes a line that an exact width match could still claim.
    ''' </summary>
    Public Sub ComGirder(ByRef lineCol As Collection, ByRef noLinecol As Collection, ByRef arcCol As Collection, ByRef noArcCol As Collection)
        Dim tempcol As New Collection
        Dim arcgirders As New Collection '弧形构件数组,待后面计算
        ' Concentric arc pairs are built first, so texts can be tried against arcs inside the same
        ' cascade as straight lines.
        GetArcGirder(arcgirders)
        '表格中有尺寸，根据表格中的名称寻找
        lineSelectText(lbztextcol, bncol, 1000) '文字和直线配对
        ' bncol now holds only texts that received leader lines. The strict round tries the
        ' matchers in falling strictness: same-angle group with IsLineChLine and IsSectSectBreak,
        ' any group with both tests, IsSectSectBreak alone, the arc pairs, then the proximity test
        ' of TextLbzSelectLine_jin within 1000.
        TextLbzSelectLine_angle_ch_x(bncol, tempcol, True)
        TextLbzSelectLine_ch_x(bncol, tempcol, True)
        TextLbzSelectline_X(bncol, tempcol, True)
        ArcGirderSelectLbz_x(bncol, arcgirders) '弧形跟文字查找相交
        TextLbzSelectLine_jin(bncol, tempcol, True, 1000) '文字和直线配对并且相交
        ' Second round over the texts still unmatched, now accepting the nearest overlapping line
        ' as partner instead of one at the annotated width; apart from the second pass of
        ' TextLbzSelectLine_jin these girders get bn False.
        TextLbzSelectLine_angle_ch_x(bncol, tempcol, False)
        TextLbzSelectLine_ch_x(bncol, tempcol, False)
        TextLbzSelectline_X(bncol, tempcol, False)
        TextLbzSelectLine_jin(bncol, tempcol, False, 1000)
        ' Texts that never got a leader line are matched by distance from the text itself, first
        ' requiring a width-matched partner, then not.
        NoLbzLineTextSelectLine(lbztextcol, tempcol, True, 1000)
        NoLbzLineTextSelectLine(lbztextcol, tempcol, False, 1000)
        '表格中无尺寸表注配对
        lineSelectText(LbzNameCol, onlynamebncol, 1000)
        ' Same cascade for LbzNameCol texts that got leader lines, but only in the strict round;
        ' LbzOnlyNameSelectLine then handles the texts still in LbzNameCol, taking the measured
        ' distance as the width.
        TextLbzSelectLine_angle_ch_x(onlynamebncol, tempcol, True)
        TextLbzSelectLine_ch_x(onlynamebncol, tempcol, True)
        TextLbzSelectline_X(onlynamebncol, tempcol, True)
        ArcGirderSelectLbz_x(onlynamebncol, arcgirders)
        TextLbzSelectLine_jin(onlynamebncol, tempcol, True, 1000) '文字和直线配对并且相交
        LbzOnlyNameSelectLine(LbzNameCol, tempcol, 1000)

        ' Arc pairs no text claimed either inherit the label of a labelled arc with the same
        ' centre or get a name from their width.
        ArcGirderSelectArcLastCol(arcgirders)
        '直梁配对
        Dim i As Integer = 1
        Dim girderid() As Integer = Nothing
        Dim isgetbn As Boolean
        ' Groups matched girders whose two sides lie on the same pair of lines (LineOnLine with
        ' tolerance 3, in either side order), so one long girder carrying several annotations is
        ' handled as a unit. The item at i is removed in both branches, so i is never advanced:
        ' the next unprocessed girder slides into position i.
        Do While i <= tempcol.Count
            Dim girder As Girder = tempcol(i)
            Dim girderline0 As GirderLineShape = girder.llist0(0)
            Dim girderline1 As GirderLineShape = girder.llist1(0)
            Dim girderline2, girderline3 As GirderLineShape
            Dim tempgirder As Girder
            Dim j As Integer
            j = i + 1
            girderid = Nothing
            isgetbn = False
            Do While j <= tempcol.Count
                tempgirder = tempcol(j) : girderline2 = tempgirder.llist0(0) : girderline3 = tempgirder.llist1(0)
                If (LineOnLine(girderline0.Pt1, girderline0.pt2, girderline2.Pt1, girderline2.pt2, 3) And LineOnLine(girderline1.Pt1, girderline1.pt2, girderline3.Pt1, girderline3.pt2, 3)) Or (LineOnLine(girderline0.Pt1, girderline0.pt2, girderline3.Pt1, girderline3.pt2, 3) And LineOnLine(girderline1.Pt1, girderline1.pt2, girderline2.Pt1, girderline2.pt2, 3)) Then '构件平行的情况
                    isgetbn = True
                    ' Grows girderid by one slot per match; the indices come out ascending because
                    ' j only increases.
                    If girderid Is Nothing OrElse girderid.Length = 0 Then ReDim girderid(0) Else ReDim Preserve girderid(girderid.Length)
                    girderid(girderid.Length - 1) = j
                End If
                j += 1
            Loop
            If isgetbn = False Then
                ' A girder with no partner is extended alone with its collinear lines and joined.
                GetGirderOtherLines(CType(tempcol(i), Girder))
                tempcol.Remove(i)
            Else
                ' One slot more than the matches, so the girder at i goes last. Removing matches
                ' from the highest index down keeps the lower stored indices valid, and since
                ' every match lies after i, tempcol(i) is still the same item when it is taken
                ' afterwards.
                Dim tgirders(girderid.Length) As Girder, k As Integer
                For k = girderid.Length - 1 To 0 Step -1
                    tgirders(k) = tempcol(girderid(k))
                    tempcol.Remove(girderid(k))
                Next
                tgirders(tgirders.Length - 1) = tempcol(i)
                tempcol.Remove(i)
                ' Without layer numbers, or with checking turned off, leftover line pieces go to
                ' the nearest annotated girder; otherwise GetGirderOtherLinesByZq hands them out
                ' using objects found on the zqFnos layers.
                If zqFnos Is Nothing OrElse zqFnos.Length = 0 OrElse iszqCheck = False Then
                    GetGirderOtherLines(tgirders)
                Else
                    GetGirderOtherLinesByZq(tgirders)
                End If
            End If
        Loop
        ' Leftover lines are paired among themselves only now, after every annotated match has
        ' taken its lines; the cuBzCol passes come last because they split girders already in
        ' linelastcol.
        GetnoNameLine()
        cuBzColSelectLine()
        cuBzColSelectLineNoSize()
        ' The outputs are the internal collections themselves, not copies.
        lineCol = linelastcol
        noLinecol = noSizeLineCol
        arcCol = Me.arcLastcol
        noArcCol = Me.ArcNoSizeCol
    End Sub
    ''' <summary>
    ''' 表注跟着线段查找尺寸线
    ''' </summary>
    ''' <param name="textcol"></param>
    ''' <param name="pbCol"></param>
    ''' <remarks></remarks>
    Protected Sub lineSelectText(ByRef textcol As Collection, ByRef pbCol As Collection, ByVal pdlen As Integer)
        ' For each leader segment, finds the closest text whose angle is within 5 of the segment's
        ' angle, measured by GetPtToTextMinlen, among unpaired texts in textcol and texts already
        ' in pbCol. A text already paired only wins if the new distance beats its stored
        ' distanceLen. The winner must be under pdlen, takes this segment as its first leader
        ' line, is extended by GetlbzLines and ends up in pbCol.
        Dim i, v As Integer, ischange As Boolean
        Dim lbz As Lbz
        Dim dis As Double
        Dim cadvar As MBRVar = New MBRVar()
        Dim line As GirderLineShape
        Dim nodeID As Integer, vlinelen As Double
        Dim ischangedis As Boolean
        i = 1
        ' i is advanced only when the segment at i stays; when it is consumed the next segment has
        ' slid into i, which is why the branches below use Continue While.
        While i <= lbzlinecol.Count()
            line = lbzlinecol(i)
            v = 1 : ischange = False : ischangedis = False
            '获取最小距离的文字
            While v <= textcol.Count()
                lbz = textcol(v)
                If IsWuchaCh(line.Angle, lbz.comtext.angle, 5) Then
                    dis = GetPtToTextMinlen(lbz.comtext, line.Pt1, line.pt2)
                    If ischange Then
                        If dis < vlinelen Then vlinelen = dis : nodeID = v
                    Else
                        ischange = True : vlinelen = dis : nodeID = v
                    End If
                End If
                v += 1
            End While
            v = 1
            ' A text already in pbCol takes the segment only if it is nearer than the distance it
            ' was paired at. Example: a segment 200 from an unpaired text and 150 from a paired
            ' text with distanceLen 400 goes to the paired text; had that distanceLen been 120,
            ' the unpaired text would win.
            While v <= pbCol.Count()
                lbz = pbCol(v)
                If IsWuchaCh(line.Angle, lbz.comtext.angle, 5) Then
                    dis = GetPtToTextMinlen(lbz.comtext, line.Pt1, line.pt2)
                    If ischange Then
                        If dis < vlinelen Then
                            If dis < lbz.distanceLen Then vlinelen = dis : nodeID = v : ischangedis = True
                        End If
                    Else
                        If dis < lbz.distanceLen AndAlso (ischangedis = False OrElse dis < vlinelen) Then vlinelen = dis : nodeID = v : ischangedis = True
                    End If

                End If
                v += 1
            End While
            ' vlinelen is not reset per segment, but the branches below only act when ischange or
            ' ischangedis was set for this segment, and then vlinelen was set for it too.
            If vlinelen < pdlen Then
                If ischangedis Then
                    ' Re-pairing: the text's earlier leader lines go back to the end of lbzlinecol
                    ' so later iterations can hand them to another text, and the text restarts its
                    ' chain from this segment.
                    lbz = pbCol(nodeID)
                    lbz.distanceLen = vlinelen
                    For v = 0 To lbz.Lines.Length - 1
                        lbzlinecol.Add(lbz.Lines(v))
                    Next
                    pbCol.Remove(nodeID)
                    lbzlinecol.Remove(i)
                    ReDim lbz.Lines(0) : lbz.Lines(0) = line
                    ' GetlbzLines takes i ByRef and lowers it when it removes an earlier segment,
                    ' so i again points at the next unprocessed segment.
                    GetlbzLines(lbz, i)
                    pbCol.Add(lbz)
                    Continue While
                Else
                    If ischange Then
                        lbz = textcol(nodeID)
                        lbz.distanceLen = vlinelen : ReDim lbz.Lines(0) : lbz.Lines(0) = line
                        lbzlinecol.Remove(i) : textcol.Remove(nodeID)
                        GetlbzLines(lbz, i)
                        pbCol.Add(lbz)
                        Continue While
                    End If
                End If
            End If
            i += 1
        End While
    End Sub
    '根据一个线段寻找其他的线段
    Protected Sub GetlbzLines(ByRef lbz As Lbz, ByRef id As Integer)
        Dim line, templine As GirderLineShape, arc, temparc As GirderArcShape
        Dim isGetLine As Boolean
        Dim points() As PointDouble = Nothing
        ' With no loose segments left it returns at once, even if arcs remain.
        If lbzlinecol.Count = 0 Then Exit Sub
        Do
            isGetLine = False
            If lbz.Lines Is Nothing Then Exit Do
            ' Only the newest segment is tested, so branches off earlier parts of the chain are
            ' not followed.
            line = lbz.Lines(lbz.Lines.Length() - 1)
            Dim i As Integer
            For i = 1 To lbzlinecol.Count()
                templine = lbzlinecol(i)
                If IsSamePoint(templine.Pt1, line.Pt1) OrElse IsSamePoint(templine.Pt1, line.pt2) OrElse IsSamePoint(templine.pt2, line.Pt1) OrElse IsSamePoint(templine.pt2, line.pt2) Then
                    ReDim Preserve lbz.Lines(lbz.Lines.Length())
                    lbz.Lines(lbz.Lines.Length() - 1) = templine
                    lbzlinecol.Remove(i)
                    ' Keeps the caller's index on the same segment after a removal ahead of it.
                    If i < id Then id -= 1
                    isGetLine = True
                    Exit For
                End If
            Next
            If isGetLine = False Then
                For i = 1 To lbzArcCol.Count()
                    temparc = lbzArcCol(i)
                    ' GetArcTowPs fills points with the arc's two end points; arcs are indexed
                    ' separately from segments, so id is not touched here.
                    ReDim points(0) : GetArcTowPs(temparc.OriginPt, temparc.Radius, temparc.StartAngle, temparc.EndAngle, points)
                    If IsSamePoint(points(0), line.Pt1) OrElse IsSamePoint(points(0), line.pt2) OrElse IsSamePoint(points(1), line.Pt1) OrElse IsSamePoint(points(1), line.pt2) Then
                        ReDim Preserve lbz.Lines(lbz.Lines.Length())
                        templine = New GirderLineShape() : templine.Pt1 = points(0) : templine.pt2 = points(1)
                        lbz.Lines(lbz.Lines.Length() - 1) = templine
                        lbzArcCol.Remove(i)
                        isGetLine = True
                        Exit For
                    End If
                Next
            End If
            If isGetLine = False Then Exit Do

        Loop
    End Sub
    ''' <summary>
    ''' 文字和直线平行配对
    ''' </summary>
    ''' <param name="lbztext">表注的集合</param>
    ''' <param name="col">配对好的构件存放的集合</param>
    ''' <remarks></remarks>
    Private Sub TextLbzSelectLine_angle_ch_x(ByRef lbztext As Collection, ByRef col As Collection, ByVal isppbn As Boolean)
        ' Each text is tried only against the first group in lineShapes whose first line shares
        ' its angle. Inside it, the line that passes IsLineChLine and IsSectSectBreak with the
        ' last leader segment and is nearest to either leader end is taken; GetOtherLine finds its
        ' partner and both lines leave the group. The text leaves lbztext only when a girder was
        ' built, otherwise index moves on.
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minId As Integer, index As Integer = 1
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection, i As Integer
        Dim getbn As Boolean
        Dim id As Integer
        Dim girder As Girder
        While index <= lbztext.Count()
            lbz = lbztext(index)
            line = lbz.Lines(lbz.Lines.Length() - 1)
            i = 1
            lineisdo = False : isselect = False
            While i <= lineShapes.Count()
                shapecol = lineShapes(i)
                ' Empty groups are dropped as they are met; Continue While re-reads the same
                ' position, which now holds the next group.
                If shapecol.Count = 0 Then
                    lineShapes.Remove(i)
                    Continue While
                End If
                Dim line0 As GirderLineShape = shapecol(1)
                Dim templine As GirderLineShape
                Dim angle As Double = line0.Angle
                If ComponentMath.IsSameAngle(lbz.comtext.angle, angle) Then
                    Dim j As Integer
                    For j = 1 To shapecol.Count()
                        templine = shapecol(j)
                        If IsLineChLine(line.Pt1, line.pt2, templine.Pt1, templine.pt2) And IsSectSectBreak(line.Pt1, line.pt2, templine.Pt1, templine.pt2) Then
                            ' The distance is the smaller of the two leader ends' distances to the
                            ' candidate line.
                            dis = Math.Min(GetPtToLine(templine.Pt1, templine.pt2, line.Pt1), GetPtToLine(templine.Pt1, templine.pt2, line.pt2))
                            If isselect = False Then
                                isselect = True : minId = j : mindis = dis
                            ElseIf dis < mindis Then
                                minId = j : mindis = dis
                            End If
                        End If
                    Next
                    If isselect Then
                        Dim tempgirder As New Girder
                        tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                        If GetOtherLine(lbz, minId, id, tempgirder.bn, shapecol, isppbn) Then
                            tempgirder.llist0.Add(shapecol(minId)) : tempgirder.llist1.Add(shapecol(id))
                            ' The higher index is removed first so the lower one still names the
                            ' same line.
                            If minId > id Then
                                shapecol.Remove(minId)
                                shapecol.Remove(id)
                            Else
                                shapecol.Remove(id)
                                shapecol.Remove(minId)
                            End If
                            tempgirder.lbz = lbz : '添加默认宽度
                            col.Add(tempgirder)
                            lineisdo = True
                        End If
                    End If
                    '无论如何如果lineshapes为0时移除这个集合
                    If shapecol.Count = 0 Then lineShapes.Remove(i)
                    ' Exit While stops after the first same-angle group even if it yielded
                    ' nothing, so later groups of the same angle are not tried here.
                    Exit While
                End If
                i += 1
            End While
            If lineisdo Then
                lbztext.Remove(index)
            Else
                index += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' 文字和直线垂直配对
    ''' </summary>
    ''' <param name="lbztext">表注的集合</param>
    ''' <param name="col">配对好的构件存放的集合</param>
    ''' <remarks></remarks>
    Private Sub TextLbzSelectLine_ch_x(ByRef lbztext As Collection, ByRef col As Collection, ByVal isppbn As Boolean)
        ' Same flow as TextLbzSelectLine_angle_ch_x but with no angle requirement: every group is
        ' scanned and the single nearest qualifying line across all groups wins, recorded as group
        ' minid and position mincect.
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minect, mincect, minid As Integer
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection
        Dim getbn As Boolean
        Dim id As Integer, index As Integer = 1, k As Integer
        Dim girder As Girder
        While index <= lbztext.Count()
            lbz = lbztext(index)
            line = lbz.Lines(lbz.Lines.Length() - 1)
            minect = 1 : lineisdo = False
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                For k = 1 To shapecol.Count()
                    Dim tempLine As GirderLineShape = shapecol(k)
                    If IsLineChLine(line.Pt1, line.pt2, tempLine.Pt1, tempLine.pt2) And IsSectSectBreak(line.Pt1, line.pt2, tempLine.Pt1, tempLine.pt2) Then
                        dis = Math.Min(GetPtToLine(tempLine.Pt1, tempLine.pt2, line.Pt1), GetPtToLine(tempLine.Pt1, tempLine.pt2, line.pt2))
                        If lineisdo = False Then
                            lineisdo = True : minid = minect : mincect = k : mindis = dis
                        ElseIf dis < mindis Then
                            minid = minect : mincect = k : mindis = dis
                        End If
                    End If
                Next
                minect += 1
            End While
            If lineisdo = True Then
                Dim tempgirder As New Girder
                tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                shapecol = lineShapes(minid)
                ' If no partner line is found, the text stays in lbztext and both lines stay in
                ' their group.
                If GetOtherLine(lbz, mincect, id, tempgirder.bn, shapecol, isppbn) Then
                    tempgirder.llist0.Add(shapecol(mincect)) : tempgirder.llist1.Add(shapecol(id))
                    If mincect > id Then
                        shapecol.Remove(mincect)
                        shapecol.Remove(id)
                    Else
                        shapecol.Remove(id)
                        shapecol.Remove(mincect)
                    End If
                    tempgirder.lbz = lbz : '添加默认宽度
                    col.Add(tempgirder)
                    If shapecol.Count = 0 Then lineShapes.Remove(minid)
                    lbztext.Remove(index)
                Else
                    index += 1
                End If
            Else
                index += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' 文字和直线x配对
    ''' </summary>
    ''' <param name="lbztext">表注的集合</param>
    ''' <param name="col">配对好的构件存放的集合</param>
    ''' <remarks></remarks>
    Private Sub TextLbzSelectline_X(ByRef lbztext As Collection, ByRef col As Collection, ByVal isppbn As Boolean)
        ' Loosest of the three leader tests: a line only needs to pass IsSectSectBreak with the
        ' last leader segment; the nearest across all groups is used, as in
        ' TextLbzSelectLine_ch_x.
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minect, mincect, minid As Integer
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection
        Dim getbn As Boolean
        Dim id As Integer, index As Integer = 1, k As Integer
        Dim girder As Girder
        While index <= lbztext.Count()
            lbz = lbztext(index)
            line = lbz.Lines(lbz.Lines.Length - 1)
            minect = 1 : lineisdo = False
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                For k = 1 To shapecol.Count()
                    Dim tempLine As GirderLineShape = shapecol(k)
                    If IsSectSectBreak(line.Pt1, line.pt2, tempLine.Pt1, tempLine.pt2) Then
                        dis = Math.Min(GetPtToLine(tempLine.Pt1, tempLine.pt2, line.Pt1), GetPtToLine(tempLine.Pt1, tempLine.pt2, line.pt2))
                        If lineisdo = False Then
                            lineisdo = True : minid = minect : mincect = k : mindis = dis
                        ElseIf dis < mindis Then
                            minid = minect : mincect = k : mindis = dis
                        End If
                    End If
                Next
                minect += 1
            End While
            If lineisdo = True Then
                Dim tempgirder As New Girder
                tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                shapecol = lineShapes(minid)
                If GetOtherLine(lbz, mincect, id, tempgirder.bn, shapecol, isppbn) Then
                    tempgirder.llist0.Add(shapecol(mincect)) : tempgirder.llist1.Add(shapecol(id))
                    If mincect > id Then
                        shapecol.Remove(mincect)
                        shapecol.Remove(id)
                    Else
                        shapecol.Remove(id)
                        shapecol.Remove(mincect)
                    End If
                    tempgirder.lbz = lbz : '添加默认宽度
                    col.Add(tempgirder)
                    If shapecol.Count = 0 Then lineShapes.Remove(minid)
                    lbztext.Remove(index)
                Else
                    index += 1
                End If
            Else
                index += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' 文字和直线交加匹配
    ''' </summary>
    ''' <param name="lbztext">表注的集合</param>
    ''' <param name="col">配对好的构件存放的集合</param>
    ''' <remarks></remarks>
    Private Sub TextLbzSelectLine_jin(ByRef lbztext As Collection, ByRef col As Collection, ByVal isppbn As Boolean, ByVal wuchalen As Integer)
        ' Two passes over the texts, both limited by wuchalen. The first takes, for each line, the
        ' leader end nearer to it and requires the foot of that end's perpendicular to land on the
        ' segment; the second, for texts still left, only asks that GetMinPtToLine from either
        ' leader end be under wuchalen, and marks every girder it builds with bn True.
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minect, mincect, minid As Integer
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection
        Dim getbn As Boolean
        Dim id As Integer, index As Integer = 1, k As Integer
        Dim girder As Girder, pt As PointDouble
        While index <= lbztext.Count()
            lbz = lbztext(index)
            line = lbz.Lines(lbz.Lines.Length - 1)
            minect = 1 : lineisdo = False
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                k = 1
                While k <= shapecol.Count()
                    Dim tempLine As GirderLineShape = shapecol(k)
                    ' Example: leader ends 40 and 900 from a line: the first end is used, its
                    ' perpendicular foot must fall within the segment, and 40 must be under
                    ' wuchalen (1000 in every call from ComGirder).
                    If GetPtToLine(tempLine.Pt1, tempLine.pt2, line.Pt1) < GetPtToLine(tempLine.Pt1, tempLine.pt2, line.pt2) Then
                        dis = GetPtToLine(tempLine.Pt1, tempLine.pt2, line.Pt1)
                        pt = NormalLineInterSect(line.Pt1, tempLine.Pt1, tempLine.pt2)
                    Else
                        dis = GetPtToLine(tempLine.Pt1, tempLine.pt2, line.pt2)
                        pt = NormalLineInterSect(line.pt2, tempLine.Pt1, tempLine.pt2)
                    End If
                    If IsOnSect(pt, tempLine.Pt1, tempLine.pt2) And dis < wuchalen Then
                        dis = Math.Min(GetPtToLine(tempLine.Pt1, tempLine.pt2, line.Pt1), GetPtToLine(tempLine.Pt1, tempLine.pt2, line.pt2))
                        If lineisdo = False Then
                            lineisdo = True : minid = minect : mincect = k : mindis = dis
                        ElseIf dis < mindis Then
                            minid = minect : mincect = k : mindis = dis
                        End If
                    End If
                    k += 1
                End While
                minect += 1
            End While
            If lineisdo = True Then
                Dim tempgirder As New Girder
                tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                shapecol = lineShapes(minid)
                If GetOtherLine(lbz, mincect, id, tempgirder.bn, shapecol, isppbn) Then
                    tempgirder.llist0.Add(shapecol(mincect)) : tempgirder.llist1.Add(shapecol(id))
                    If mincect > id Then
                        shapecol.Remove(mincect)
                        shapecol.Remove(id)
                    Else
                        shapecol.Remove(id)
                        shapecol.Remove(mincect)
                    End If
                    tempgirder.lbz = lbz : '添加默认宽度
                    col.Add(tempgirder)
                    If shapecol.Count = 0 Then lineShapes.Remove(minid)
                    lbztext.Remove(index)
                Else
                    index += 1
                End If
            Else
                index += 1
            End If
        End While
        '以上针对比较好的，接下来的是比较差
        index = 1
        While index <= lbztext.Count()
            lbz = lbztext(index)
            line = lbz.Lines(lbz.Lines.Length - 1)
            minect = 1 : lineisdo = False
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                k = 1
                While k <= shapecol.Count()
                    Dim tempLine As GirderLineShape = shapecol(k)
                    dis = Math.Min(GetMinPtToLine(line.Pt1, tempLine.pt2, tempLine.Pt1), GetMinPtToLine(line.pt2, tempLine.pt2, tempLine.Pt1))
                    If dis < wuchalen Then
                        If lineisdo = False Then
                            lineisdo = True : minid = minect : mincect = k : mindis = dis
                        ElseIf dis < mindis Then
                            minid = minect : mincect = k : mindis = dis
                        End If
                    End If
                    k += 1
                End While
                minect += 1
            End While
            If lineisdo = True Then
                Dim tempgirder As New Girder
                tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                shapecol = lineShapes(minid)
                If GetOtherLine(lbz, mincect, id, tempgirder.bn, shapecol, isppbn) Then
                    tempgirder.llist0.Add(shapecol(mincect)) : tempgirder.llist1.Add(shapecol(id))
                    If mincect > id Then
                        shapecol.Remove(mincect)
                        shapecol.Remove(id)
                    Else
                        shapecol.Remove(id)
                        shapecol.Remove(mincect)
                    End If
                    tempgirder.lbz = lbz : '添加默认宽度
                    ' This pass sets bn True whatever GetOtherLine reported, even when isppbn is
                    ' False.
                    tempgirder.bn = True
                    col.Add(tempgirder)
                    If shapecol.Count = 0 Then lineShapes.Remove(minid)
                    lbztext.Remove(index)
                Else
                    index += 1
                End If
            Else
                index += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Chooses how the partner line is found and what bn becomes: isppbn False takes the nearest
    ''' overlapping line within 1000 with bn False; a name-only text without widths takes the
    ''' nearest line and its distance as width, bn False; otherwise the partner must sit at an
    ''' annotated width within 2, bn True. GirderBn is set even when the search fails, but callers
    ''' then drop the girder.
    ''' </summary>
    Protected Function GetOtherLine(ByRef lbz As Lbz, ByVal index As Integer, ByRef tempid As Integer,
                                    ByRef GirderBn As Boolean, ByVal col As Collection, ByVal isppbn As Boolean) As Boolean
        If isppbn = False Then GirderBn = False : Return GetOtherLineNoSize(lbz, index, tempid, col, 1000)
        If lbz.isOnlyName Then
            If lbz.widths Is Nothing OrElse lbz.widths.Length = 0 Then GirderBn = False : Return GetOtherLineOnlynameNocu(lbz, index, tempid, col, 1000)
            GirderBn = True : Return GetOtherLine(lbz, index, tempid, col, 2)
        Else
            GirderBn = True : Return GetOtherLine(lbz, index, tempid, col, 2)
        End If
    End Function
    Private Function GetOtherLine(ByRef lbz As Lbz, ByVal index As Integer, ByRef tempid As Integer, ByVal col As Collection, ByVal wuchalen As Integer) As Boolean
        Dim l As GirderLineShape = col(index)
        Dim i As Integer
        For i = 1 To col.Count()
            If i = index Then Continue For
            Dim templ As GirderLineShape = col(i)
            If LineProjectionline(l.Pt1, l.pt2, templ.Pt1, templ.pt2) Then
                Dim temponlydis As Double = GetPtToLine(templ.Pt1, templ.pt2, l.Pt1)
                If lbz.isOnlyName = False Then '有宽度
                    If Math.Abs(lbz.width - temponlydis) < wuchalen Then
                        tempid = i : Return True
                    End If
                Else
                    ' widths being Nothing ends the whole search with False, not just this
                    ' candidate.
                    If lbz.widths Is Nothing Then Return False 'cad是否画宽度线
                    Dim j As Integer
                    For j = 0 To lbz.widths.Length - 1
                        If Math.Abs(lbz.widths(j) - temponlydis) < wuchalen Then
                            tempid = i : lbz.width = lbz.widths(j) : lbz.higth = lbz.higths(j) : Return True
                        End If
                    Next
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Picks the nearest overlapping line, measured from its start point to line id, and accepts it
    ''' if that distance is at most wuchaLen. A text with a size keeps its own width; a name-only
    ''' text takes the entry of widths closest to the measured distance, so widths 200, 300 and 400
    ''' with a distance of 310 give 300 and its matching higth.
    ''' </summary>
    Private Function GetOtherLineNoSize(ByRef lbz As Lbz, ByVal id As Integer, ByRef tempid As Integer, ByVal col As Collection, ByVal wuchaLen As Integer) As Boolean
        Dim l As GirderLineShape = col(id)
        Dim temp As GirderLineShape
        Dim isget As Boolean = False
        Dim i As Integer, minid As Integer, mindis As Double
        For i = 1 To col.Count()
            If i = id Then Continue For
            temp = col(i)
            If LineProjectionline(l.Pt1, l.pt2, temp.Pt1, temp.pt2) Then
                Dim tmindis As Double = GetPtToLine(l.Pt1, l.pt2, temp.Pt1)
                If isget = False Then
                    isget = True : mindis = tmindis : minid = i
                Else
                    If tmindis < mindis Then mindis = tmindis : minid = i
                End If
            End If
        Next
        If isget And mindis <= wuchaLen Then
            If lbz.isOnlyName = False Then
                tempid = minid : Return True
            Else
                ' A name-only text without widths fails here even though a line was found.
                If lbz.widths Is Nothing Then Return False
                Dim index As Integer = 0, tempdis As Double = Math.Abs(lbz.widths(0) - mindis)
                For i = 1 To lbz.widths.Length - 1 '获取最小的
                    If Math.Abs(lbz.widths(i) - mindis) < tempdis Then index = i : tempdis = Math.Abs(lbz.widths(i) - mindis)
                Next
                tempid = minid : lbz.width = lbz.widths(index) : lbz.higth = lbz.higths(index)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same nearest-line search as GetOtherLineNoSize, but the measured distance itself becomes the
    ''' text's width and higth is set to 1, so it needs no widths list.
    ''' </summary>
    Private Function GetOtherLineOnlynameNocu(ByRef lbz As Lbz, ByVal id As Integer, ByRef tempid As Integer, ByVal col As Collection, ByVal wuchaLen As Integer) As Boolean
        Dim l As GirderLineShape = col(id)
        Dim temp As GirderLineShape
        Dim isget As Boolean = False
        Dim i As Integer, minid As Integer, mindis As Double
        For i = 1 To col.Count()
            If i = id Then Continue For
            temp = col(i)
            If LineProjectionline(l.Pt1, l.pt2, temp.Pt1, temp.pt2) Then
                Dim tmindis As Double = GetPtToLine(l.Pt1, l.pt2, temp.Pt1)
                If isget = False Then
                    isget = True : mindis = tmindis : minid = i
                Else
                    If tmindis < mindis Then mindis = tmindis : minid = i
                End If
            End If
        Next
        If isget And mindis <= wuchaLen Then
            tempid = minid : lbz.width = mindis : lbz.higth = 1
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Matches texts that have no leader lines by distance from the text itself (GetPtToTextMinlen)
    ''' to lines of the first group sharing the text's angle. With isppbn True a line only counts if
    ''' IsHaveTheOtherGirder finds a partner at an annotated width within 2; the nearest counted
    ''' line must be under wuchalen and GetOtherLine must then find its partner.
    ''' </summary>
    Private Sub NoLbzLineTextSelectLine(ByRef textcol As Collection, ByRef col As Collection, ByVal isppbn As Boolean, ByVal wuchalen As Integer)
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minect, mincect, minid As Integer
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection
        Dim getbn As Boolean
        Dim id As Integer, index As Integer = 1
        Dim girder As Girder
        While index <= textcol.Count()
            lbz = textcol(index)
            minect = 1 : lineisdo = False : getbn = False
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                Dim angle As Double = lbz.comtext.angle, templine As GirderLineShape = shapecol(1)
                If ComponentMath.IsSameAngle(angle, templine.Angle) Then
                    mincect = 1
                    While mincect <= shapecol.Count()
                        line = shapecol(mincect)
                        ' The condition reduces to: IsHaveTheOtherGirder must hold when isppbn is
                        ' True, and with isppbn False every line of the group counts.
                        If (IsHaveTheOtherGirder(lbz, line, shapecol, 2) And isppbn) OrElse (isppbn = False) Then
                            dis = GetPtToTextMinlen(lbz.comtext, line.Pt1, line.pt2)
                            If lineisdo = False Then
                                lineisdo = True : minid = mincect : mindis = dis
                            Else
                                If dis < mindis Then minid = mincect : mindis = dis
                            End If
                        End If
                        mincect += 1
                    End While
                    If lineisdo And mindis < wuchalen Then
                        Dim tempgirder As New Girder
                        tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                        If GetOtherLine(lbz, minid, id, tempgirder.bn, shapecol, isppbn) Then
                            tempgirder.llist0.Add(shapecol(minid)) : tempgirder.llist1.Add(shapecol(id))
                            If minid > id Then
                                shapecol.Remove(minid)
                                shapecol.Remove(id)
                            Else
                                shapecol.Remove(id)
                                shapecol.Remove(minid)
                            End If
                            tempgirder.lbz = lbz : '添加默认宽度
                            getbn = True : col.Add(tempgirder)
                        End If
                    End If
                    ' minect still names the group just used, because the loop exits right after.
                    If shapecol.Count = 0 Then
                        lineShapes.Remove(minect)
                    End If
                    Exit While
                End If
                minect += 1
            End While
            If getbn = True Then
                textcol.Remove(index)
            Else
                index += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' True as soon as any line in tempcol overlaps le by projection and lies, measured from le's
    ''' start point, within wuchalen of the text's width, or of any entry of widths for a name-only
    ''' text; a name-only text without widths never qualifies.
    ''' </summary>
    Protected Function IsHaveTheOtherGirder(ByVal lbz As Lbz, ByVal le As GirderLineShape, ByVal tempcol As Collection, ByVal wuchalen As Integer) As Boolean
        Dim i As Integer = 1
        Dim tline0 As GirderLineShape, minct As Integer
        Dim mindis As Double
        For i = 1 To tempcol.Count()
            tline0 = tempcol(i)
            If LineProjectionline(le.Pt1, le.pt2, tline0.Pt1, tline0.pt2) Then
                '获取smallindex的值
                mindis = GetPtToLine(tline0.Pt1, tline0.pt2, le.Pt1)
                If lbz.isOnlyName = False Then
                    If Math.Abs(lbz.width - mindis) < wuchalen Then Return True
                Else
                    If lbz.widths Is Nothing Then Return False
                    For minct = 0 To lbz.widths.Length - 1
                        If Math.Abs(lbz.widths(minct) - mindis) < wuchalen Then Return True
                    Next
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' For texts still in LbzNameCol: within the first group sharing the text's angle, a line
    ''' qualifies when the perpendicular from the text's insertion point lands on it. The nearest
    ''' under wuchalen is paired through GetOtherLineOnlynameNocu, so the width is the measured
    ''' distance and bn is False. textcol is passed ByVal but is a reference, so removals reach the
    ''' caller's collection.
    ''' </summary>
    Private Sub LbzOnlyNameSelectLine(ByVal textcol As Collection, ByRef col As Collection, ByVal wuchalen As Integer)
        Dim lineisdo As Boolean = False, isselect As Boolean = False, minect, mincect, minid As Integer
        Dim lbz As Lbz, line As GirderLineShape, dis, mindis As Double, shapecol As Collection
        Dim getbn As Boolean, basepoint As PointDouble, id As Integer, index As Integer = 1, pt As PointDouble
        Dim girder As Girder
        While index <= textcol.Count()
            lbz = textcol(index) : minect = 1 : lineisdo = False : getbn = False : basepoint = lbz.comtext.pt
            While minect <= lineShapes.Count()
                shapecol = lineShapes(minect)
                If shapecol.Count = 0 Then lineShapes.Remove(minect) : Continue While
                If ComponentMath.IsSameAngle(lbz.comtext.angle, CType(shapecol(1), GirderLineShape).Angle) Then
                    mincect = 1
                    While mincect <= shapecol.Count()
                        line = shapecol(mincect) : pt = NormalLineInterSect(basepoint, line.Pt1, line.pt2)
                        If IsOnSect(pt, line.Pt1, line.pt2) Then
                            dis = GetPtToTextMinlen(lbz.comtext, line.Pt1, line.pt2)
                            If lineisdo = False Then
                                lineisdo = True : minid = mincect : mindis = dis
                            Else
                                If dis < mindis Then minid = mincect : mindis = dis
                            End If
                        End If
                        mincect += 1
                    End While
                    If lineisdo And mindis < wuchalen Then
                        Dim tempgirder As New Girder
                        tempgirder.llist0 = New ArrayList : tempgirder.llist1 = New ArrayList
                        If GetOtherLineOnlynameNocu(lbz, minid, id, shapecol, 1000) Then
                            tempgirder.llist0.Add(shapecol(minid)) : tempgirder.llist1.Add(shapecol(id))
                            If minid > id Then
                                shapecol.Remove(minid)
                                shapecol.Remove(id)
                            Else
                                shapecol.Remove(id)
                                shapecol.Remove(minid)
                            End If
                            tempgirder.lbz = lbz : '添加默认宽度
                            tempgirder.bn = False
                            getbn = True : col.Add(tempgirder)
                        End If
                    End If
                    If shapecol.Count = 0 Then
                        lineShapes.Remove(minect)
                    End If
                    Exit While
                End If
                minect += 1
            End While
            If getbn = True Then
                textcol.Remove(index) : Continue While
            End If
            index += 1
        End While
    End Sub
#End Region
    ''' <summary>
    ''' 配对集合中的单边宽度
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cuBzColSelectLine()
        ' Each annotation in cuBzCol is placed on the nearest side line, among finished girders in
        ' linelastcol with the same angle, where the perpendicular from the text point lands on
        ' the line. Within 2000, and only if the girder's width equals the annotation's,
        ' FxTwoGirder moves that line and its overlapping counterparts into a new girder carrying
        ' the annotation's width and higth. Annotations that fail stay for
        ' cuBzColSelectLineNoSize.
        If cuBzCol.Count = 0 Then Exit Sub
        Dim isGet As Boolean, girder As Girder, index, i1 As Integer, bzlcoltext As Lbz
        Dim firstLine, temp As GirderLineShape, tdis, minDis As Double
        Dim liney As PointDouble
        Dim index1, index2 As Integer, nearct As Integer
        Dim tempgirder As Girder
        Dim i As Integer
        index = 1
        Do While index <= cuBzCol.Count
            bzlcoltext = cuBzCol(index)
            isGet = False
            For i = 1 To linelastcol.Count()
                '整理构件集合
                girder = linelastcol(i)
                ' Girders missing a side are skipped so that llist0(0) exists.
                If girder.llist0.Count = 0 OrElse girder.llist1.Count = 0 Then Continue For
                firstLine = girder.llist0(0)
                If ComponentMath.IsSameAngle(bzlcoltext.comtext.angle, firstLine.Angle) Then
                    For i1 = 0 To girder.llist0.Count() - 1
                        temp = girder.llist0(i1)
                        liney = NormalLineInterSect(bzlcoltext.comtext.pt, temp.Pt1, temp.pt2)
                        If IsOnSect(liney, temp.Pt1, temp.pt2) Then
                            tdis = GetPtToLine(temp.Pt1, temp.pt2, bzlcoltext.comtext.pt)
                            If isGet = False Then
                                ' index1 records the side (0 for llist0, 1 for llist1), nearct the
                                ' line within it and index2 the girder.
                                isGet = True : index1 = 0 : minDis = tdis : index2 = i : nearct = i1
                            Else
                                If tdis < minDis Then
                                    index1 = 0 : minDis = tdis : index2 = i : nearct = i1
                                End If
                            End If
                        End If
                    Next

                    For i1 = 0 To girder.llist1.Count() - 1
                        temp = girder.llist1(i1)
                        liney = NormalLineInterSect(bzlcoltext.comtext.pt, temp.Pt1, temp.pt2)
                        If IsOnSect(liney, temp.Pt1, temp.pt2) Then
                            tdis = GetPtToLine(temp.Pt1, temp.pt2, bzlcoltext.comtext.pt)
                            If isGet = False Then
                                isGet = True : index1 = 1 : minDis = tdis : index2 = i : nearct = i1
                            Else
                                If tdis < minDis Then
                                    index1 = 1 : minDis = tdis : index2 = i : nearct = i1
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            If isGet And minDis < 2000 Then
                '获取配对的
                tempgirder = linelastcol(index2)
                ' A width mismatch leaves the annotation in cuBzCol and moves on to the next one.
                If tempgirder.lbz.width <> bzlcoltext.width Then
                    index = index + 1
                Else
                    ' The girder leaves linelastcol and each half is added back at the end only if
                    ' it still has lines on both sides, so a split that takes every line leaves
                    ' just the new girder.
                    linelastcol.Remove(index2)
                    Dim girder1 As New Girder
                    girder1.bn = tempgirder.bn : girder1.llist0 = New ArrayList : girder1.llist1 = New ArrayList
                    girder1.lbz = tempgirder.lbz : girder1.lbz.width = bzlcoltext.width : girder1.lbz.higth = bzlcoltext.higth

                    FxTwoGirder(tempgirder, girder1, index1, nearct)
                    If tempgirder.llist0.Count > 0 And tempgirder.llist1.Count > 0 Then
                        linelastcol.Add(tempgirder)
                    End If
                    If girder1.llist0.Count > 0 And girder1.llist1.Count > 0 Then
                        linelastcol.Add(girder1)
                    End If
                    cuBzCol.Remove(index)
                End If
            Else
                index = index + 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Same search as cuBzColSelectLine without the width check, for the annotations the first pass
    ''' left; the split-off part always gets bn False.
    ''' </summary>
    Private Sub cuBzColSelectLineNoSize()
        If cuBzCol.Count = 0 Then Exit Sub
        Dim isGet As Boolean, girder As Girder, index, i1 As Integer, bzlcoltext As Lbz
        Dim firstLine, temp As GirderLineShape, tdis, minDis As Double
        Dim liney As PointDouble
        Dim index1, index2 As Integer, nearct As Integer
        Dim tempgirder As Girder, i As Integer
        index = 1
        Do While index <= cuBzCol.Count
            bzlcoltext = cuBzCol(index)
            isGet = False
            For i = 1 To linelastcol.Count()
                '整理构件集合
                girder = linelastcol(i)
                If girder.llist0.Count = 0 OrElse girder.llist1.Count = 0 Then Continue For
                firstLine = girder.llist0(0)
                If ComponentMath.IsSameAngle(bzlcoltext.comtext.angle, firstLine.Angle) Then
                    For i1 = 0 To girder.llist0.Count() - 1
                        temp = girder.llist0(i1)
                        liney = NormalLineInterSect(bzlcoltext.comtext.pt, temp.Pt1, temp.pt2)
                        If IsOnSect(liney, temp.Pt1, temp.pt2) Then
                            tdis = GetPtToLine(temp.Pt1, temp.pt2, bzlcoltext.comtext.pt)
                            If isGet = False Then
                                isGet = True : index1 = 0 : minDis = tdis : index2 = i : nearct = i1
                            Else
                                If tdis < minDis Then
                                    index1 = 0 : minDis = tdis : index2 = i : nearct = i1
                                End If
                            End If
                        End If
                    Next

                    For i1 = 0 To girder.llist1.Count() - 1
                        temp = girder.llist1(i1)
                        liney = NormalLineInterSect(bzlcoltext.comtext.pt, temp.Pt1, temp.pt2)
                        If IsOnSect(liney, temp.Pt1, temp.pt2) Then
                            tdis = GetPtToLine(temp.Pt1, temp.pt2, bzlcoltext.comtext.pt)
                            If isGet = False Then
                                isGet = True : index1 = 1 : minDis = tdis : index2 = i : nearct = i1
                            Else
                                If tdis < minDis Then
                                    index1 = 1 : minDis = tdis : index2 = i : nearct = i1
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            If isGet And minDis < 2000 Then
                '获取配对的
                tempgirder = linelastcol(index2)
                linelastcol.Remove(index2)
                Dim girder1 As New Girder
                girder1.bn = False : girder1.llist0 = New ArrayList : girder1.llist1 = New ArrayList
                girder1.lbz = tempgirder.lbz : girder1.lbz.width = bzlcoltext.width : girder1.lbz.higth = bzlcoltext.higth

                FxTwoGirder(tempgirder, girder1, index1, nearct)
                If tempgirder.llist0.Count > 0 And tempgirder.llist1.Count > 0 Then
                    linelastcol.Add(tempgirder)
                End If
                If girder1.llist0.Count > 0 And girder1.llist1.Count > 0 Then
                    linelastcol.Add(girder1)
                End If
                cuBzCol.Remove(index)
            Else
                index = index + 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Moves one line, and the lines tied to it, from girder0 to girder1. id (0 or 1) gives the
    ''' side line index is taken from; lines on the opposite side that overlap it by projection
    ''' follow, then lines on the first side that overlap any of those. The expansion stops there,
    ''' so a line overlapping only these last additions stays in girder0.
    ''' </summary>
    Private Sub FxTwoGirder(ByRef girder0 As Girder, ByRef girder1 As Girder, ByVal id As Integer, ByVal index As Integer)
        Dim i, j As Integer, tempLine0, tempLine1 As GirderLineShape
        If id = 0 Then
            tempLine0 = girder0.llist0(index) : girder0.llist0.RemoveAt(index) : girder1.llist0.Add(tempLine0)
            i = 0
            ' i advances only when nothing is removed, because RemoveAt shifts the next line into
            ' i.
            Do While i <= girder0.llist1.Count() - 1
                tempLine1 = girder0.llist1(i)
                If LineProjectionline(tempLine0.Pt1, tempLine0.pt2, tempLine1.Pt1, tempLine1.pt2) Then
                    girder1.llist1.Add(tempLine1)
                    girder0.llist1.RemoveAt(i)
                Else
                    i += 1
                End If
            Loop
            For i = 0 To girder1.llist1.Count() - 1
                tempLine0 = girder1.llist1(i)
                j = 0
                Do While j <= girder0.llist0.Count() - 1
                    tempLine1 = girder0.llist0(j)
                    If LineProjectionline(tempLine0.Pt1, tempLine0.pt2, tempLine1.Pt1, tempLine1.pt2) Then
                        girder1.llist0.Add(tempLine1)
                        girder0.llist0.RemoveAt(j)
                    Else
                        j += 1
                    End If
                Loop
            Next

        Else
            tempLine0 = girder0.llist1(index) : girder0.llist1.RemoveAt(index) : girder1.llist1.Add(tempLine0)

            i = 0 '获取另一个值
            Do While i <= girder0.llist0.Count() - 1
                tempLine1 = girder0.llist0(i)
                If LineProjectionline(tempLine0.Pt1, tempLine0.pt2, tempLine1.Pt1, tempLine1.pt2) Then
                    girder1.llist0.Add(tempLine1)
                    girder0.llist0.RemoveAt(i)
                Else
                    i += 1
                End If
            Loop
            For i = 0 To girder1.llist0.Count() - 1
                tempLine0 = girder1.llist0(i)
                j = 0
                Do While j <= girder0.llist1.Count() - 1
                    tempLine1 = girder0.llist1(j)
                    If LineProjectionline(tempLine0.Pt1, tempLine0.pt2, tempLine1.Pt1, tempLine1.pt2) Then
                        girder1.llist1.Add(tempLine1)
                        girder0.llist1.RemoveAt(j)
                    Else
                        j += 1
                    End If
                Loop
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs GetNolbzGirder on every group that still holds at least two lines.
    ''' </summary>
    Private Sub GetnoNameLine()
        Dim allCollects As Collection
        Dim i As Integer
        For i = 1 To lineShapes.Count
            allCollects = lineShapes(i)
            If allCollects.Count = 0 OrElse allCollects.Count = 1 Then
                Continue For
            End If
            GetNolbzGirder(allCollects)
        Next
    End Sub
    ''' <summary>
    ''' Pairs leftover lines within one group: for line i, the nearest other line that overlaps by
    ''' projection and is not collinear (IsOnTheSameLine with 0.5 and 5) becomes its partner if
    ''' their distance is over 50 and under MaxWidth. Collinear pieces are then gathered for both
    ''' sides, and the girder takes the label of a close parallel annotated girder if GetGirderName
    ''' finds one, else a name built from its width.
    ''' </summary>
    Private Sub GetNolbzGirder(ByRef col As Collection)
        If col.Count <= 1 Then Exit Sub
        Dim issetbn As Boolean
        Dim index As Integer = 1, tempindex As Integer
        Dim gline, tgirderLine As GirderLineShape, tempdis, minDis As Double
        Dim girder As Girder
        Dim i As Integer = 1
        While i <= col.Count
            gline = col(i)
            tempindex = 1 : issetbn = False
            While tempindex <= col.Count
                If tempindex = i Then
                    tempindex = tempindex + 1
                    Continue While
                End If
                tgirderLine = col(tempindex)
                If LineProjectionline(gline.Pt1, gline.pt2, tgirderLine.Pt1, tgirderLine.pt2) And (IsOnTheSameLine(gline.Pt1, gline.pt2, tgirderLine.Pt1, tgirderLine.pt2, 0.5, 5) = False) Then
                    tempdis = GetPtToLine(gline.Pt1, gline.pt2, tgirderLine.Pt1)
                    ' Single-line If: the first candidate is taken when nothing is chosen yet,
                    ' otherwise only a nearer one replaces it.
                    If issetbn = False Then issetbn = True : minDis = tempdis : index = tempindex Else If minDis > tempdis Then minDis = tempdis : index = tempindex
                End If
                tempindex = tempindex + 1
            End While
            '求出宽度
            If issetbn And minDis < MaxWidth And minDis > 50 Then
                girder = New Girder
                girder.bn = False
                girder.llist0 = New ArrayList : girder.llist1 = New ArrayList
                '追加构件,
                girder.llist0.Add(col(i)) : girder.llist1.Add(col(index))
                ' The higher index is removed first; when the partner came before i, i drops by
                ' one, so in both orders i afterwards names the line that followed the original
                ' line i.
                If i < index Then col.Remove(index) : col.Remove(i) Else col.Remove(i) : col.Remove(index) : i = i - 1
                ' i is passed ByRef so GetGirderLine keeps it on that line while removing further
                ' lines ahead of it.
                GetGirderLine(girder.llist0(0), girder.llist1(0), girder.llist0, girder.llist1, i, col)
                If girder.llist0.Count() = 0 Or girder.llist1.Count() = 0 Then
                    i = i + 1
                Else
                    If GetGirderName(linelastcol, girder) = False Then
                        girder.lbz = New Lbz : girder.lbz.width = minDis : girder.lbz.higth = 1
                        ' CInt rounds the distance, so 249.6 gives the name L250* for class "次梁";
                        ' for a class name matching neither literal, name and classname stay
                        ' unset.
                        If cptclass_name = "次梁" Then
                            girder.lbz.name = "L" & CInt(minDis) & "*" : girder.lbz.classname = "次梁"
                        ElseIf cptclass_name = "基础梁" Then
                            girder.lbz.name = "JCL" & CInt(minDis) & "*" : girder.lbz.classname = "基础梁"
                        End If
                        noSizeLineCol.Add(girder)
                    Else
                        linelastcol.Add(girder)
                    End If
                End If
            Else
                i = i + 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Moves every line of col collinear with le0 into list and every one collinear with le1 into
    ''' templist, keeping id on the same line. Then any line in list that overlaps no line of
    ''' templist by projection goes back to the end of col, and likewise templist against the
    ''' already pruned list, so each side keeps only pieces that face the other.
    ''' </summary>
    Private Sub GetGirderLine(ByVal le0 As GirderLineShape, ByVal le1 As GirderLineShape, ByRef list As ArrayList, ByRef templist As ArrayList, ByRef id As Integer, ByRef col As Collection)
        Dim templine As GirderLineShape
        Dim i As Integer = 1, minId As Integer
        While i <= col.Count()
            templine = col(i)
            If IsOnTheSameLine(le0.Pt1, le0.pt2, templine.Pt1, templine.pt2, 0.5, 5) Then
                list.Add(templine)
                If i < id Then id = id - 1
                col.Remove(i)
            ElseIf IsOnTheSameLine(le1.Pt1, le1.pt2, templine.Pt1, templine.pt2, 0.5, 5) Then
                templist.Add(templine)
                If i < id Then id = id - 1
                col.Remove(i)
            Else
                i += 1
            End If
        End While
        i = 0
        Dim bn As Boolean = False
        Do While i < list.Count()
            le0 = list(i) : bn = False
            For minId = 0 To templist.Count() - 1
                le1 = templist(minId)
                If LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2) Then bn = True : Exit For
            Next
            If bn = False Then
                col.Add(list(i)) : list.RemoveAt(i)
            Else
                i = i + 1
            End If
        Loop
        i = 0
        Do While i < templist.Count()
            le0 = templist(i) : bn = False
            For minId = 0 To list.Count() - 1
                le1 = list(minId)
                If LineProjectionline(le0.Pt1, le0.pt2, le1.Pt1, le1.pt2) Then bn = True : Exit For
            Next
            If bn = False Then
                col.Add(templist(i)) : templist.RemoveAt(i)
            Else
                i = i + 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Finds the closest parallel annotated girder in linelastcol: for each, sums the distances
    ''' from the new girder's two side start points to the other girder's sides, in whichever side
    ''' pairing gives the smaller sum, and ignores sums of 1000 or more. The closest one's lbz goes
    ''' to the new girder with bn False. Example: sides 20 and 30 away give 50, which qualifies.
    ''' </summary>
    Private Function GetGirderName(ByRef linelastcol As Collection, ByRef girder As Girder) As Boolean
        Dim girder0 As GirderLineShape = girder.llist0(0), girder1 As GirderLineShape = girder.llist1(0)
        Dim minid, i As Integer, ismingirder As Boolean = False, minlen, templen As Double, tempgirder As Girder, girder2, girder3 As GirderLineShape
        For i = 1 To linelastcol.Count()
            tempgirder = linelastcol(i) : girder2 = tempgirder.llist0(0) : girder3 = tempgirder.llist1(0)
            '判断是否平行
            If ComponentMath.IsParallel(girder2.Pt1, girder2.pt2, girder0.Pt1, girder0.pt2) = False Then
                Continue For
            End If
            templen = Math.Min(GetPtToLine(girder2.Pt1, girder2.pt2, girder0.Pt1) + GetPtToLine(girder3.Pt1, girder3.pt2, girder1.Pt1), GetPtToLine(girder2.Pt1, girder2.pt2, girder1.Pt1) + GetPtToLine(girder3.Pt1, girder3.pt2, girder0.Pt1))
            If templen >= 1000 Then Continue For
            If ismingirder Then
                If templen < minlen Then minlen = templen : minid = i
            Else
                ismingirder = True : minlen = templen : minid = i
            End If
        Next
        If ismingirder Then
            girder.lbz = CType(linelastcol(minid), Girder).lbz : girder.bn = False : Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Collects the lines collinear with each side from lineShapes, closes small gaps along each
    ''' side and adds the girder to linelastcol; a girder left with an empty side is not added.
    ''' </summary>
    Private Sub GetGirderOtherLines(ByVal girder As Girder)
        Dim le0 As GirderLineShape = girder.llist0(0), le1 As GirderLineShape = girder.llist1(0)
        GetGirderLine(le0, le1, girder.llist0, girder.llist1) '获取与横梁相关的线段
        If girder.llist0.Count() = 0 Or girder.llist1.Count() = 0 Then Exit Sub '找到其他相关的线段
        LianTongGirder(girder.llist0)
        LianTongGirder(girder.llist1)
        linelastcol.Add(girder)
    End Sub
    ''' <summary>
    ''' Sorts the side's lines, then for each neighbouring pair orders their four end points with
    ''' PtOrder and, if the inner gap from pts(1) to pts(2) is at most size, moves both inner ends
    ''' to its midpoint. Example with size 50: (0,0)-(1000,0) and (1020,0)-(2000,0) have a gap of 20
    ''' and become (0,0)-(1010,0) and (1010,0)-(2000,0).
    ''' </summary>
    Private Sub LianTongGirder(ByRef list0 As ArrayList)
        If list0 Is Nothing Then Exit Sub
        If list0.Count() <= 1 Then Exit Sub
        GirderLineSort(list0) '按照顺序排列,第一个最低,之后递增
        Dim line0, line1 As GirderLineShape
        Dim pts(3) As PointDouble
        Dim i As Integer
        For i = 0 To list0.Count() - 2
            line0 = list0(i) : line1 = list0(i + 1)
            pts(0) = line0.Pt1 : pts(1) = line0.pt2 : pts(2) = line1.Pt1 : pts(3) = line1.pt2
            PtOrder(pts)
            If CalcDistance(pts(1), pts(2)) <= size Then
                Dim tpt As PointDouble = New PointDouble((pts(1).X + pts(2).X) * 0.5, (pts(1).Y + pts(2).Y) * 0.5)
                line0.Pt1 = pts(0) : line0.pt2 = tpt : line1.Pt1 = tpt : line1.pt2 = pts(3)
                ' Written back so the next pair starts from the adjusted line.
                list0(i) = line0 : list0(i + 1) = line1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Like the collection overload, but searches lineShapes: only the first group whose angle
    ''' matches le0 is scanned, lines collinear with le0 go to list and those collinear with le1 to
    ''' templist, and pieces without a facing piece on the other side return to that group, which is
    ''' dropped if it ends empty. If nothing was collected it returns before pruning.
    ''' </summary>
    Private Sub GetGirderLine(ByVal le0 As GirderLineShape, ByVal le1 As GirderLineShape, ByRef list As ArrayList, ByRef templist As ArrayList)
        Dim k As Integer = 1, i As Integer, templine As GirderLineShape, bn As Boolean = False, maxId As Integer
        Dim temp0 As GirderLineShape, temp1 As GirderLineShape '获取其他的直线
        While k <= lineShapes.Count()
            Dim tempcol As Collection = lineShapes(k)
            If tempcol.Count = 0 Then lineShapes.Remove(k) : Continue While
            If ComponentMath.IsSameAngle(le0.Angle, CType(tempcol(1), GirderLineShape).Angle) Then
                i = 1
                While i <= tempcol.Count()
                    templine = tempcol(i)
                    If IsOnTheSameLine(le0.Pt1, le0.pt2, templine.Pt1, templine.pt2, 0.5, 5) Then
                        bn = True : list.Add(templine) : tempcol.Remove(i)
                    ElseIf IsOnTheSameLine(le1.Pt1, le1.pt2, templine.Pt1, templine.pt2, 0.5, 5) Then
                        bn = True : templist.Add(templine) : tempcol.Remove(i)
                    Else
                        i = i + 1
                    End If
                End While
                maxId = k : Exit While
            End If
            k += 1
        End While
        If bn = False Then Exit Sub
        k = 0 : bn = False
        Do While k < list.Count()
            temp0 = list(k) : bn = False
            For i = 0 To templist.Count() - 1
                temp1 = templist(i)
                If LineProjectionline(temp0.Pt1, temp0.pt2, temp1.Pt1, temp1.pt2) Then bn = True : Exit For
            Next
            If bn = False Then
                Dim tcol As Collection = lineShapes(maxId) : tcol.Add(list(k)) : list.RemoveAt(k)
            Else
                k = k + 1
            End If
        Loop

        k = 0
        Do While k < templist.Count() '取出多余的线段
            temp1 = templist(k) : bn = False
            For i = 0 To list.Count() - 1
                temp0 = list(i)
                If LineProjectionline(temp1.Pt1, temp1.pt2, temp0.Pt1, temp0.pt2) Then
                    bn = True : Exit For
                End If
            Next
            If bn = False Then
                Dim tcol As Collection = lineShapes(maxId) : tcol.Add(templist(k)) : templist.RemoveAt(k)
            Else
                k = k + 1
            End If
        Loop
        If CType(lineShapes(maxId), Collection).Count() = 0 Then lineShapes.Remove(maxId)
    End Sub
    ''' <summary>
    ''' Handles annotated girders that share one pair of side lines. Each is first turned so its
    ''' llist0 lies on the same line as girder(0).llist0, then gathers overlapping pieces. Remaining
    ''' collinear pieces are grouped into sub-girders, and each sub-girder in turn joins the array
    ''' with the label of the annotated girder whose llist0 line has the closest end point;
    ''' GetGirders finally sorts, joins and stores them all.
    ''' </summary>
    Private Sub GetGirderOtherLines(ByVal girder() As Girder)
        Dim temp0 As GirderLineShape, i, k As Integer, i1 As Integer = 1
        Dim tdis As Double, iseq, iseq1 As Integer
        Dim girder0 As GirderLineShape = girder(0).llist0(0)
        For i1 = 1 To girder.Length() - 1
            temp0 = girder(i1).llist0(0)
            If IsOnTheSameLine(girder0.Pt1, girder0.pt2, temp0.Pt1, temp0.pt2, 0.5, 5) = False Then
                ' Swapping the two lists keeps side 0 of every girder on the same line, which the
                ' end-to-end joining in GetGirders relies on.
                Dim tempcol As ArrayList = girder(i1).llist0 : girder(i1).llist0 = girder(i1).llist1 : girder(i1).llist1 = tempcol
            End If
        Next

        For i1 = 0 To girder.Length - 1 '首先获取放大了的缝隙
            ' Pieces lying on one side and overlapping the other side are taken first, so the
            ' GetGirderLine call below sees only the leftover pieces.
            GetGirderProjectiLine(girder(i1))
        Next
        Dim list0, list1 As New ArrayList
        Dim le0 As GirderLineShape = girder(0).llist0(0), le1 As GirderLineShape = girder(0).llist1(0)
        GetGirderLine(le0, le1, list0, list1) '获取与横梁相关的线段
        ' With no leftover pieces the annotated girders are simply sorted, joined and stored.
        If list0.Count() = 0 Then '找到其他相关的线段
            GetGirders(girder) : Exit Sub
        End If
        GirderLineSort(list0) : GirderLineSort(list1)
        Dim girders As New Collection '再次简化
        GetGirders(girders, list0, list1)
        If girders Is Nothing OrElse girders.Count = 0 Then GetGirders(girder) : Exit Sub
        ' Each round attaches exactly one sub-girder, the closest over all pairs, so the loop ends
        ' after as many rounds as there were sub-girders.
        Do While girders.Count() <> 0
            Dim isGetgirder As Boolean = False
            For i = 0 To girder.Length() - 1
                For i1 = 1 To girders.Count()
                    list0 = girder(i).llist0
                    For k = 0 To list0.Count - 1
                        ' Sub-girders already attached are part of girder too, so later pieces can
                        ' chain off them; the distance is the smallest gap between any two end
                        ' points.
                        Dim r As Double = GetTwoLineLength(list0(k), CType(girders(i1), Girder).llist0(0))
                        If isGetgirder = False Then
                            isGetgirder = True : tdis = r : iseq = i : iseq1 = i1
                        Else
                            If r < tdis Then
                                tdis = r : iseq = i : iseq1 = i1
                            End If
                        End If
                    Next
                Next
            Next
            Dim tempgirder As Girder = girders(iseq1) : tempgirder.bn = False
            tempgirder.lbz = girder(iseq).lbz : ReDim Preserve girder(girder.Length()) : girder(girder.Length - 1) = tempgirder
            girders.Remove(iseq1)
        Loop
        GetGirders(girder)
    End Sub
    ''' <summary>
    ''' Sorts the girders by OrderClass.ComporGirderline on their first llist0 line, closes gaps
    ''' inside each side, then closes the gap between the last line of each girder and the first
    ''' line of the next on both sides, and adds every girder to linelastcol in sorted order.
    ''' </summary>
    Private Sub GetGirders(ByVal girders() As Girder)
        If girders Is Nothing OrElse girders.Length() = 0 Then Exit Sub
        Dim i, k As Integer
        Dim line0 As GirderLineShape
        Dim temp As Girder, line1 As GirderLineShape
        For i = 0 To girders.Length() - 2
            For k = i + 1 To girders.Length() - 1
                line0 = girders(i).llist0(0)
                line1 = girders(k).llist0(0)
                ' Swap-based sort: for each i, any later girder that compares before it is swapped
                ' into position i.
                If OrderClass.ComporGirderline(line1, line0) Then
                    temp = girders(i) : girders(i) = girders(k) : girders(k) = temp
                End If
            Next
        Next
        For i = 0 To girders.Length() - 1 '连通.从小到大
            LianTongGirder(girders(i).llist0) : LianTongGirder(girders(i).llist1)
        Next

        Dim pts(3) As PointDouble
        For i = 0 To girders.Length() - 2
            line0 = girders(i).llist0(girders(i).llist0.Count() - 1)
            line1 = girders(i + 1).llist0(0)
            pts(0) = line0.Pt1 : pts(1) = line0.pt2 : pts(2) = line1.Pt1 : pts(3) = line1.pt2
            PtOrder(pts)
            If CalcDistance(pts(1), pts(2)) <= size Then
                Dim tpt As PointDouble = New PointDouble((pts(1).X + pts(2).X) * 0.5, (pts(1).Y + pts(2).Y) * 0.5)
                line0.Pt1 = pts(0) : line0.pt2 = tpt : line1.Pt1 = tpt : line1.pt2 = pts(3)
                girders(i).llist0(girders(i).llist0.Count() - 1) = line0 : girders(i + 1).llist0(0) = line1
            End If

            line0 = girders(i).llist1(girders(i).llist1.Count() - 1)
            line1 = girders(i + 1).llist1(0)
            pts(0) = line0.Pt1 : pts(1) = line0.pt2 : pts(2) = line1.Pt1 : pts(3) = line1.pt2
            PtOrder(pts)
            If CalcDistance(pts(1), pts(2)) <= size Then
                Dim tpt As PointDouble = New PointDouble((pts(1).X + pts(2).X) * 0.5, (pts(1).Y + pts(2).Y) * 0.5)
                line0.Pt1 = pts(0) : line0.pt2 = tpt : line1.Pt1 = tpt : line1.pt2 = pts(3)
                girders(i).llist1(girders(i).llist1.Count() - 1) = line0 : girders(i + 1).llist1(0) = line1
            End If
            linelastcol.Add(girders(i))
        Next
        ' After the For loop i equals Length - 1, so this adds the last girder; with a single
        ' girder the loop never runs and i is 0. Example with three girders: the loop adds 0 and
        ' 1, this line adds 2.
        linelastcol.Add(girders(i))
    End Sub
    ''' <summary>
    ''' Variant used when zqFnos layers are checked: after orienting and gathering as
    ''' GetGirderOtherLines does, the girders are sorted and the sub-girders built from leftover
    ''' pieces are walked in order, each appended to the current annotated girder gid. gid moves on
    ''' when the next girder compares before the piece, or when GetNumbyGirder says the current one
    ''' already touches more layer objects than its lbz.num; it never passes the last girder.
    ''' </summary>
    Private Sub GetGirderOtherLinesByZq(ByVal girders() As Girder)
        Dim girder As Girder, i As Integer = 1, line0 As GirderLineShape
        Dim j As Integer, i1 As Integer
        Dim list0, list1 As ArrayList
        Dim le0 As GirderLineShape = girders(0).llist0(0), le1 As GirderLineShape = girders(0).llist1(0)
        For i = 1 To girders.Length() - 1 '修正
            line0 = girders(i).llist0(0)
            If IsOnTheSameLine(le0.Pt1, le0.pt2, line0.Pt1, line0.pt2, 0.5, 5) = False Then
                list1 = girders(i).llist0 : girders(i).llist0 = girders(i).llist1 : girders(i).llist1 = list1
            End If
        Next
        For i1 = 0 To girders.Length - 1 '首先获取放大了的缝隙
            GetGirderProjectiLine(girders(i1))
        Next
        list0 = New ArrayList : list1 = New ArrayList

        le0 = girders(0).llist0(0) : le1 = girders(0).llist1(0)
        GetGirderLine(le0, le1, list0, list1) '获取与横梁相关的线段
        If list0.Count() = 0 Then
            GetGirders(girders) : Exit Sub
        End If      '找到其他相关的线段
        OrderClass.GirderLineSort(list0) : OrderClass.GirderLineSort(list1)
        Dim mbrvar As New MBRVar
        Dim girders1 As New Collection
        GetGirders(girders1, list0, list1)
        For i = 0 To girders.Length - 2
            For i1 = i + 1 To girders.Length() - 1
                le0 = girders(i).llist0(0) : le1 = girders(i1).llist0(0)
                If OrderClass.ComporGirderline(le1, le0) Then
                    girder = girders(i) : girders(i) = girders(i1) : girders(i1) = girder
                End If
            Next
        Next

        '获取zqFno图层对象,找出多余的
        Dim gd As Girder, gid As Integer = 0
        For i = 1 To girders1.Count()
            le0 = girders(gid).llist0(0)
            gd = girders1(i)
            le1 = gd.llist0(0) : Dim tgirder As Girder = gd
            If OrderClass.ComporGirderline(le1, le0) Then
            Else
                If gid <> girders.Length - 1 Then
                    Dim nextline As GirderLineShape = girders(gid + 1).llist0(0)
                    If OrderClass.ComporGirderline(nextline, le1) Then
                        gid = gid + 1
                    Else
                        If GetNumbyGirder(girders(gid)) Then gid = gid + 1
                    End If
                End If
            End If

            ' The pieces' lines are merged into that girder's sides rather than kept as separate
            ' girders; LianTongGirder sorts each side later inside GetGirders.
            For j = 0 To tgirder.llist0.Count - 1
                gd = girders(gid) : gd.llist0.Add(tgirder.llist0(j)) '追加
            Next

            For j = 0 To tgirder.llist1.Count - 1
                gd = girders(gid) : gd.llist1.Add(tgirder.llist1(j)) '追加
            Next
        Next
        GetGirders(girders)
    End Sub
    ''' <summary>
    ''' Counts distinct layer objects touching side 0 of gr: for each of its sorted lines, every
    ''' zqFnos layer is queried within the line's bounding box (GetMbrValue), each object's geometry
    ''' is fetched (through GetWallAreaObj when GetFNO gives 201) and the object is kept if either
    ''' end of the line lies on its path. Returns True when the count exceeds gr.lbz.num.
    ''' </summary>
    Private Function GetNumbyGirder(ByVal gr As Girder) As Boolean
        Dim giderlist, zqnamelist() As ArrayList, i, j, tempint As Integer, ij As Integer = 0
        Dim pds() As PointDouble, bn As Boolean, CadLayerCol As Collection = Nothing
        Dim cadvar As New MBRVar, intObjectsvalue() As Integer = Nothing, CadObjValue As GraphicsBlock = Nothing, cadid As Integer = 0
        ' giderlist is gr.llist0 itself, so the girder's side is sorted in place.
        giderlist = gr.llist0 : GirderLineSort(giderlist)
        Dim zqstr As String = "", cuCol As Collection, tgirderLine As GirderLineShape, parr() As PointDouble
        ReDim pds(3) : bn = True : cuCol = New Collection
        For i = 1 To giderlist.Count()
            ReDim pds(1) : tgirderLine = giderlist(i - 1) : pds(0) = tgirderLine.Pt1 : pds(1) = tgirderLine.pt2
            GetMbrValue(pds, cadvar)
            For j = 0 To zqFnos.Length() - 1
                intObjectsvalue = Nothing
                Cadobj.GetLayerObj(zqFnos(j), cadvar.XMin, cadvar.YMin, cadvar.XMax, cadvar.YMax, intObjectsvalue, True)
                If intObjectsvalue Is Nothing OrElse intObjectsvalue.Length() = 0 Then Continue For
                For Each cadid In intObjectsvalue
                    ' cuCol is keyed by the object id's text, so an object found from several
                    ' lines or layers counts once.
                    If cuCol.Contains(cadid) Then Continue For
                    CadObjValue = Nothing
                    If GetFNO(zqFnos(j)) = 201 Then
                        CadObjValue = GetWallAreaObj(Cadobj, zqFnos(j), cadid)
                    Else
                        CadObjValue = Cadobj.GetObjValue(zqFnos(j), cadid)
                    End If
                    If CadObjValue Is Nothing Then Continue For
                    If (OverlayClass.IsOnObjPath(CadObjValue, pds(0)) OrElse OverlayClass.IsOnObjPath(CadObjValue, pds(1))) Then
                        cuCol.Add(cadid, Trim(cadid))
                    End If
                Next
            Next
        Next
        If cuCol.Count() > gr.lbz.num Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Takes l, the distance of linept0 from the line through pt0 and pt1, calls MoveByCross on
    ''' each pair with half of it, then returns in zpt0 and zpt1 the first and last of the four
    ''' points after PtOrder.
    ''' </summary>
    Private Sub GetlineByTwoLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble, ByRef zpt0 As PointDouble, ByRef zpt1 As PointDouble)
        Dim l As Double = GetPtToLine(pt0, pt1, linept0)
        MoveByCross(pt0, pt1, l / 2, linept0)
        MoveByCross(linept0, linept1, l / 2, pt0)
        Dim pt(3) As PointDouble
        pt(0) = pt0 : pt(1) = pt1 : pt(2) = linept0 : pt(3) = linept1 : PtOrder(pt)
        zpt0 = pt(0) : zpt1 = pt(3)
    End Sub
    ''' <summary>
    ''' Takes from lineShapes the pieces that lie on one side of the girder and overlap its other
    ''' side by projection, adding them to that side. Scanning stops at the first same-angle group
    ''' that still has lines left; a group it empties is removed and the scan goes on to the group
    ''' that slides into the same position.
    ''' </summary>
    Private Sub GetGirderProjectiLine(ByRef girder As Girder)
        Dim templine0 As GirderLineShape = girder.llist0(0), templine1 As GirderLineShape = girder.llist1(0)
        Dim linecol As Collection, lineshape, templine As GirderLineShape, i, j As Integer
        i = 1
        While i <= lineShapes.Count()
            linecol = lineShapes(i)
            If linecol.Count() = 0 Then lineShapes.Remove(i) : Continue While
            j = 1
            If ComponentMath.IsSameAngle(templine0.Angle, CType(linecol(1), GirderLineShape).Angle) Then
                j = 1
                While j <= linecol.Count()
                    lineshape = linecol(j)
                    If IsOnTheSameLine(templine0.Pt1, templine0.pt2, lineshape.Pt1, lineshape.pt2, 0.5, 5) AndAlso LineProjectionline(templine1.Pt1, templine1.pt2, lineshape.Pt1, lineshape.pt2) Then
                        girder.llist0.Add(lineshape) : linecol.Remove(j)
                    ElseIf IsOnTheSameLine(templine1.Pt1, templine1.pt2, lineshape.Pt1, lineshape.pt2, 0.5, 5) AndAlso LineProjectionline(templine0.Pt1, templine0.pt2, lineshape.Pt1, lineshape.pt2) Then
                        girder.llist1.Add(lineshape) : linecol.Remove(j)
                    Else
                        j = j + 1
                    End If
                End While
                If linecol.Count <> 0 Then Exit While
                lineShapes.Remove(i)
            Else
                i = i + 1
            End If
        End While

    End Sub
    ''' <summary>
    ''' Splits two sorted side lists into sub-girders: the first remaining line of list seeds a
    ''' span, every line of either list overlapping the span by projection is absorbed and widens it
    ''' through GetMaxLenPT, and this repeats until a round absorbs nothing. It stops when either
    ''' list runs out, and also right after emitting a sub-girder with nothing on the second side,
    ''' which is still added to gs.
    ''' </summary>
    Protected Sub GetGirders(ByRef gs As Collection, ByVal list As ArrayList, ByVal templist As ArrayList)
        Dim IsGirdertemplist As New ArrayList, temppts As New ArrayList
        Dim tgirder As Girder, gline As GirderLineShape
        Dim isGet As Boolean, i As Integer
        Do While (list.Count <> 0) And (templist.Count <> 0)
            gline = list(0) : IsGirdertemplist = New ArrayList : temppts = New ArrayList
            IsGirdertemplist.Add(gline) : list.RemoveAt(0)
            Do While 1 = 1
                i = 0 : isGet = False
                Do While i < list.Count()
                    If LineProjectionline(gline.Pt1, gline.pt2, CType(list(i), GirderLineShape).Pt1, CType(list(i), GirderLineShape).pt2) Then
                        IsGirdertemplist.Add(list(i))
                        Me.GetMaxLenPT(gline, list(i))
                        ' After RemoveAt the following line is passed over in this round, but the
                        ' round repeats while anything was absorbed, so it is checked again.
                        list.RemoveAt(i)
                        isGet = True
                    End If
                    i = i + 1
                Loop
                i = 0
                Do While i < templist.Count()
                    If LineProjectionline(gline.Pt1, gline.pt2, CType(templist(i), GirderLineShape).Pt1, CType(templist(i), GirderLineShape).pt2) Then
                        temppts.Add(templist(i))
                        Me.GetMaxLenPT(gline, templist(i))
                        templist.RemoveAt(i)
                        isGet = True
                    End If
                    i = i + 1
                Loop
                If isGet = False Then
                    tgirder = New Girder()
                    tgirder.llist0 = IsGirdertemplist : tgirder.llist1 = temppts
                    gs.Add(tgirder)
                    Exit Do
                End If
            Loop
            If temppts.Count() = 0 Then Exit Sub
        Loop
    End Sub
    ''' <summary>
    ''' Widens le to cover temple's extent along le's own line: temple's end points are projected
    ''' onto le, the four points ordered and the outer two kept. Example: le (0,0)-(100,0) and
    ''' temple (80,30)-(150,30) give feet (80,0) and (150,0), so le becomes (0,0)-(150,0).
    ''' </summary>
    Protected Sub GetMaxLenPT(ByRef le As GirderLineShape, ByVal temple As GirderLineShape)
        Dim pts(3) As PointDouble
        pts(0) = le.Pt1 : pts(1) = le.pt2
        pts(2) = NormalLineInterSect(temple.Pt1, le.Pt1, le.pt2) : pts(3) = NormalLineInterSect(temple.pt2, le.Pt1, le.pt2)
        OrderClass.PtOrder(pts) : le.Pt1 = pts(0) : le.pt2 = pts(3)
    End Sub
    ''' <summary>
    ''' Returns the position of the first girder in gs that girder compares before by
    ''' ComporGirderline, or gs.Length when none does.
    ''' </summary>
    Private Function GetIdInthelist(ByVal girder As Girder, ByVal gs() As Girder) As Integer
        Dim girderline0 As GirderLineShape = girder.llist0(0)
        Dim i As Integer
        For i = 0 To gs.Length() - 1
            If OrderClass.ComporGirderline(girderline0, gs(i).llist0(0)) Then
                Return i
            End If
        Next
        Return gs.Length
    End Function
    ''' <summary>
    ''' Smallest of the four end-point distances. Example: (0,0)-(10,0) and (13,4)-(30,4) give 5,
    ''' from (10,0) to (13,4).
    ''' </summary>
    Private Function GetTwoLineLength(ByVal line0 As GirderLineShape, ByVal line1 As GirderLineShape) As Double
        Dim minDis As Double = 0, tempdis As Double
        minDis = CalcDistance(line0.Pt1, line1.Pt1)
        tempdis = CalcDistance(line0.Pt1, line1.pt2) : If tempdis < minDis Then minDis = tempdis
        tempdis = CalcDistance(line0.pt2, line1.Pt1) : If tempdis < minDis Then minDis = tempdis
        tempdis = CalcDistance(line0.pt2, line1.pt2) : If tempdis < minDis Then minDis = tempdis
        Return minDis
    End Function
#Region "弧形构件方法"
    ''' <summary>
    ''' Builds concentric pairs inside each arc group holding more than one arc, accepting radius
    ''' differences strictly between 10 and 1000.
    ''' </summary>
    Private Sub GetArcGirder(ByRef arccol As Collection)
        Dim arcgirder As Collection, i As Integer = 1
        While i <= arcShapes.Count()
            arcgirder = arcShapes(i)
            If arcgirder.Count() > 1 Then
                GetArcLastCol(arcgirder, arccol, 10, 1000)
            End If
            i += 1
        End While
    End Sub
    ''' <summary>
    ''' Pairs arcs i and j of one group when ArcProjectionArc reports an overlap, filling projArc,
    ''' and the radius difference lies strictly between the two limits; the new ArcGirder takes
    ''' projArc's centre, radius and angles, and the difference becomes its width with higth 1. Both
    ''' arcs leave the group, the later one first, so i then names the next unpaired arc.
    ''' </summary>
    Private Sub GetArcLastCol(ByRef col As Collection, ByRef arccol As Collection, ByVal minWidthWucha As Integer, ByVal maxWidthWucha As Integer)
        Dim i As Integer = 1, j As Integer = 1, arc1, arc2, projArc As GirderArcShape, pt As PointDouble, r As Double
        Dim isget As Boolean = False, arcgirder As ArcGirder, l As Integer
        '获取配对的弧形构件
        projArc = New GirderArcShape() : isget = False : arcgirder = New ArcGirder
        ' i stops one short of the end because a partner j must follow it.
        Do While i <= col.Count() - 1
            arc1 = col(i) : isget = False : j = i + 1
            Do While j <= col.Count()
                arc2 = col(j)
                If ArcProjectionArc(arc1, arc2, projArc) Then
                    ' l is an Integer, so the difference is rounded: radii 5000 and 5240.4 give
                    ' 240, which passes with limits 10 and 1000.
                    l = Math.Abs(arc1.Radius - arc2.Radius)
                    If l < maxWidthWucha And l > minWidthWucha Then
                        isget = True : arcgirder = New ArcGirder()
                        arcgirder.originpt = projArc.OriginPt : arcgirder.startang = projArc.StartAngle : arcgirder.radius = projArc.Radius
                        arcgirder.endAng = projArc.EndAngle : arcgirder.lbz = New Lbz()
                        arcgirder.lbz.width = l : arcgirder.lbz.higth = 1 : arccol.Add(arcgirder)
                        col.Remove(j) : col.Remove(i)
                    End If
                End If
                If isget Then
                    Exit Do
                Else : j = j + 1
                End If
            Loop
            If isget = False Then
                i = i + 1
            End If
        Loop

    End Sub
    ''' <summary>
    ''' For arc pairs no text claimed: one that shares its centre (IsSamePoint) with an arc already
    ''' in arcLastcol and whose radius is within 50 of it takes that arc's lbz and bn, and arcs
    ''' labelled here can lend their label to later ones. Others get a name from their width, L for
    ''' class "次梁" and JCL for any other class, and go to ArcNoSizeCol.
    ''' </summary>
    Private Sub ArcGirderSelectArcLastCol(ByRef arccol As Collection)
        Dim i0 As Integer, id As Integer = 1, j0 As Integer = 1, i2 As Integer, j2 As Integer = 1, isGet As Boolean = False, arcgirder, templine As ArcGirder
        Dim tpt As PointDouble, ptdis, angle1, angle2, minang As Double
        Dim pt1, pt2 As PointDouble
        arcgirder = New ArcGirder
        '直梁与弧梁
        If arccol.Count() = 0 Then Exit Sub
        i0 = 1
        Do While i0 <= arccol.Count
            id = 1 : arcgirder = arccol(i0) : isGet = False
            Do While id <= arcLastcol.Count()
                templine = arcLastcol(id)
                If IsSamePoint(arcgirder.originpt, templine.originpt) And Math.Abs(arcgirder.radius - templine.radius) < 50 Then
                    arcgirder.lbz = templine.lbz : arcgirder.bn = templine.bn
                    arcLastcol.Add(arcgirder) : isGet = True : Exit Do
                End If
                id = id + 1
            Loop
            If isGet Then
                arccol.Remove(i0)
            Else
                If Me.cptclass_name = "次梁" Then
                    arcgirder.lbz.higth = 1 : arcgirder.lbz.name = "L" & arcgirder.lbz.width & "*"
                    arcgirder.lbz.classname = cptclass_name
                Else
                    arcgirder.lbz.higth = 1 : arcgirder.lbz.name = "JCL" & arcgirder.lbz.width & "*"
                    arcgirder.lbz.classname = cptclass_name
                End If
                ArcNoSizeCol.Add(arcgirder) : i0 += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Matches texts with leader lines to arc pairs: of the last leader segment's two ends, the one
    ''' whose distance from the arc's centre is closer to the radius is used; it must lie on the arc
    ''' span within 5 (PtIsOnThenArc), and that radial offset must be below the pair's width. A
    ''' matched text and arc both leave their collections, and the arc goes to arcLastcol.
    ''' </summary>
    Private Sub ArcGirderSelectLbz_x(ByRef textcol As Collection, ByRef arccol As Collection)
        Dim i0 As Integer, id As Integer = 1, j0 As Integer = 1, i2 As Integer, j2 As Integer = 1, isGet As Boolean = False, arcgirder As ArcGirder
        Dim tpt As PointDouble, ptdis, angle1, angle2, minang As Double
        Dim pt1, pt2, pt As PointDouble
        arcgirder = New ArcGirder
        '直梁与弧梁
        If arccol.Count() = 0 Then Exit Sub
        i0 = 1
        Do While i0 <= textcol.Count()
            Dim Textlbz As Lbz = textcol(i0) : pt = Textlbz.Lines(Textlbz.Lines.Length() - 1).Pt1
            id = 1 : isGet = False
            Do While id <= arccol.Count()
                arcgirder = arccol(id)
                pt1 = arcgirder.originpt
                minang = Math.Abs(CalcDistance(pt, pt1) - arcgirder.radius)
                pt2 = Textlbz.Lines(Textlbz.Lines.Length() - 1).pt2
                angle2 = Math.Abs(CalcDistance(pt2, pt1) - arcgirder.radius)
                ' minang and angle2 hold radial offsets, not angles. Example: radius 5000 with
                ' ends 5030 and 5600 from the centre gives offsets 30 and 600, so the first end is
                ' used and 30 must be under the arc's width.
                If minang < angle2 Then
                    tpt = pt
                    If PtIsOnThenArc(arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, tpt, 5) = False Then id = id + 1 : Continue Do
                    ptdis = minang
                Else
                    tpt = pt2
                    If PtIsOnThenArc(arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, tpt, 5) = False Then id = id + 1 : Continue Do
                    ptdis = angle2
                End If
                If ptdis < arcgirder.lbz.width Then
                    If Textlbz.isOnlyName = False Then
                        arcgirder.lbz = Textlbz : arcgirder.bn = True : arcLastcol.Add(arcgirder) : arccol.Remove(id) : isGet = True
                    Else
                        If Textlbz.widths Is Nothing = False Then
                            Dim minIndex As Integer
                            For minIndex = 0 To Textlbz.widths.Length - 1
                                ' A name-only text takes the widths entry within 2 of the arc's
                                ' width with bn True; failing that it takes widths(0) with bn
                                ' False, and without widths it copies the arc's width with higth 1
                                ' and bn False. Example: arc width 240 with widths 200 and 240
                                ' selects 240.
                                If Math.Abs(Textlbz.widths(minIndex) - arcgirder.lbz.width) < 2 Then
                                    Textlbz.width = Textlbz.widths(minIndex) : Textlbz.higth = Textlbz.higths(minIndex)
                                    arcgirder.lbz = Textlbz : arcgirder.bn = True : arcLastcol.Add(arcgirder) : arccol.Remove(id) : isGet = True
                                    Exit For
                                End If
                            Next
                            If isGet = False Then
                                Textlbz.width = Textlbz.widths(0) : Textlbz.higth = Textlbz.higths(0)
                                arcgirder.lbz = Textlbz : arcgirder.bn = False : arcLastcol.Add(arcgirder) : arccol.Remove(id) : isGet = True
                            End If
                        Else
                            Textlbz.width = arcgirder.lbz.width : Textlbz.higth = 1
                            arcgirder.lbz = Textlbz : arcgirder.bn = False : arcLastcol.Add(arcgirder) : arccol.Remove(id) : isGet = True
                        End If

                    End If
                End If
                If isGet Then
                    Exit Do
                Else
                    id = id + 1
                End If
            Loop
            If isGet Then
                textcol.Remove(i0)
            Else
                i0 = i0 + 1
            End If
        Loop
    End Sub
#End Region
End Class
