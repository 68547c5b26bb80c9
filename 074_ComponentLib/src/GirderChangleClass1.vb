' Changes girders in an elevation drawing: it records each girder as a database component and then
' draws it on CAD layers. ChangleGirder takes collections of straight and arc girders and runs
' them through DrawtoLineGirder and DrawtoArcGirder. Both match or create a public component
' (pub_cpt_item) and an insertion record (ins_cpt_item) for the paper. Both share the TempPole
' cache of insertion ids keyed by girder name. Draw pairs the edge lines of a straight girder into
' centre lines, joins close ones and passes them to ApendGirder, while DrawARC draws arcs
' directly. Init must run after paperid is set, because every drawing call uses the layer codes it
' resolves.
Imports CPTCalc.FrmCalc
Imports System.Convert
Imports Func
Imports CadLib
''' <summary>
''' Girder editor built on DrawGirderClass; it keeps per-instance state (paperid, TempPole, size),
''' so one object should serve one paper's edit.
''' </summary>
Public Class GirderChangleClass1
    Inherits DrawGirderClass
    '修改立面时专用类
    Public paperid As Integer
    ''' <summary>
    ''' Maps a girder name to a Collection of insertion ids already made in this object, so later
    ''' girders with the same name reuse them instead of querying again.
    ''' </summary>
    Dim TempPole As New Collection '存放单图次1—2#暂存集合
    ''' <summary>
    ''' Largest gap between the endpoints of two successive centre lines in Draw that still joins
    ''' them into one girder; for example, with size 200, a gap of 150 joins and 250 does not.
    ''' </summary>
    Public size As Integer
    ''' <summary>
    ''' Fixed pen code used by DrawARC and ApendGirder when the second graphic parameter equals 1.
    ''' </summary>
    Dim CAD_PenCode As Integer = 7
    ''' <summary>
    ''' Resolves the layer codes for paperid into the RealLCNO, RealLCNO1, RealLFCNO and RealMSCNO
    ''' values that the drawing methods pass to the CAD calls, then sets up the layer for this
    ''' paper.
    ''' </summary>
    Public Overrides Sub Init()
        RealLCNO = GetRealCNO(paperid, LCNO)
        RealLCNO1 = GetRealCNO(paperid, GirderClass.LCNO1)
        RealLFCNO = GetRealCNO(paperid, LFCNO)
        RealMSCNO = GetRealCNO(paperid, MSCNO)  '''ms mini 字
        InitLayer("梁", paperid)
    End Sub
    '修改梁主函数
    Public Sub ChangleGirder(ByVal Linelastcol As collection, ByVal noSizeLinecol As Collection, ByVal arclastcol As Collection, ByVal NosizeArcCol As Collection, ByVal isChangleNosize As Boolean)
        ' Straight girders go first, then arcs, so arcs whose name matches a straight girder reuse
        ' its ids from TempPole; the no-size collections are processed only when isChangleNosize
        ' is True, after the sized ones, so they can find ids cached by them.
        DrawtoLineGirder(Linelastcol) '画线梁
        DrawtoArcGirder(arclastcol)    '画弧梁
        If isChangleNosize = True Then
            DrawtoLineGirder(noSizeLinecol) '画无网线梁
            DrawtoArcGirder(NosizeArcCol)    '画无弧网梁
        End If
    End Sub

    ''' <summary>
    ''' Walks lastcol from index 1, and each girder that gets an insertion id is drawn and removed;
    ''' when the loop ends, only zero-sized girders whose name was never cached are left in lastcol
    ''' for the caller.
    ''' </summary>
    Private Function DrawtoLineGirder(ByVal lastcol As Collection) As Boolean
        Dim ins_id As Integer
        Dim cpt_id, graphytype As Integer
        Dim girder As New Girder
        Dim sSize As String
        Dim rs As DataSet = Nothing
        Dim i As Integer
        Dim NewPubId As Integer
        Dim girderlbz As Lbz
        Dim CopyName As String
        Dim tempName As String = ""
        sSize = ""
        '缩略图中Code类似 cpt_dwx qxl_jz jz_cj;
        '名称类似y3t 100×100比较得到构件元素表中的id
        '然后查询出构件中现有type，添加到插入表构件中，获取插入id
        '将id加入集合中
        i = 1

        ' Holds the two graphic parameters, width then height, passed to IsCompletelySame and
        ' AddPubCpt.
        Dim size(1) As Integer

        ' Count is re-read on every pass because items are removed inside the loop.
        Do While i <= lastcol.count
            girder = CType(lastcol(i), Girder)
            girderlbz = girder.lbz
            ' Size text is width, "×", height; for example, 300 and 600 give "300×600".
            sSize = girderlbz.width & "×" & girderlbz.higth

            size(0) = girderlbz.width
            size(1) = girderlbz.higth

            ' Looks up the class id and graphic type from the class name; the returned Boolean is
            ' not checked, so on a miss cpt_id and graphytype keep their previous values.
            Getcpt_id_graphytype(cpt_id, graphytype, girderlbz.classname) '获取构件id 和ID对应的画图种类
            '通过cpt_id和name、尺寸获取构件插入id

            If girderlbz.width = 0 Or girderlbz.higth = 0 Then
                ' A girder with no width or height can only borrow the first insertion id already
                ' cached under its name; it never creates database records.
                If TempPole.Contains(girderlbz.name) Then
                    Dim TempInsId As Collection = CType(TempPole(girderlbz.name), Collection)
                    ins_id = TempInsId(1)
                    Draw(girder, ins_id)
                    ' Remove shifts the next item into index i, so i is not advanced here.
                    lastcol.Remove(i)
                Else

                    ' No cached id exists yet, so the item is left in lastcol and the loop moves
                    ' past it.
                    i = i + 1
                    GoTo 100
                End If
            Else


                ' A name seen before is compared with each cached insertion id, and the first
                ' whose stored width and height match this girder is reused.
                If TempPole.Contains(girderlbz.name) Then
                    Dim TempInsId As Collection = CType(TempPole(girderlbz.name), Collection)
                    For k As Integer = 1 To TempInsId.Count
                        ins_id = CType(TempInsId.Item(k), Integer)
                        ' Match requires the public item's two parameters to equal width and
                        ' height in order.
                        If IsSameGirder(girder.lbz.width, girder.lbz.higth, ins_id, cpt_id, graphytype) Then
                            Draw(girder, ins_id)
                            lastcol.Remove(i)
                            GoTo 100
                        End If
                    Next
                    ' No cached id fits this size, so the database is checked for a same-named
                    ' item of this class; an identical one is reused, a different one gets a new
                    ' copy name and a new public component.
                    If IsRepeatItem(cpt_id, girderlbz.name, sSize) Then
                        If IsCompletelySame(cpt_id, girderlbz.name, sSize, graphytype, size, NewPubId) Then
                            ' IsInIns_cpt fills ins_id when the paper already has an insertion of
                            ' NewPubId; only otherwise is a new insertion added.
                            If Not IsInIns_cpt(NewPubId, paperid, ins_id) Then
                                '插入插入构件表
                                AddInsCpt(ins_id, paperid, NewPubId)
                            End If
                        Else
                            '尺寸不一样,名称不一样
                            CopyName = GetCopyName(cpt_id, girderlbz.name)
                            '插入新的公共构件
                            AddPubCpt(cpt_id, NewPubId, CopyName, sSize, graphytype, size)
                            '插入插入构件表
                            AddInsCpt(ins_id, paperid, NewPubId)
                        End If
                    Else
                        ' Not a repeat, so a public component is created under the girder's own
                        ' name.
                        CopyName = girderlbz.name
                        AddPubCpt(cpt_id, NewPubId, CopyName, sSize, graphytype, size)
                        AddInsCpt(ins_id, paperid, NewPubId)
                    End If

                    '添加到temp集合
                    CType(TempPole(girderlbz.name), Collection).Add(ins_id)

                    '画梁
                    Draw(girder, ins_id)
                    ' Every sized girder ends with an ins_id appended to its name's cache entry,
                    ' drawn, and removed at index i without advancing i.
                    lastcol.Remove(i)
                Else
                    ' Same lookup as above for a name not yet in TempPole; afterwards a new cache
                    ' entry is created for the name.
                    If IsRepeatItem(cpt_id, girderlbz.name, sSize) Then
                        If IsCompletelySame(cpt_id, girderlbz.name, sSize, graphytype, size, NewPubId) Then
                            If Not IsInIns_cpt(NewPubId, paperid, ins_id) Then
                                '插入插入构件表
                                AddInsCpt(ins_id, paperid, NewPubId)
                            End If
                        Else
                            '尺寸不一样,名称不一样
                            CopyName = GetCopyName(cpt_id, girderlbz.name)
                            '插入新的公共构件
                            AddPubCpt(cpt_id, NewPubId, CopyName, sSize, graphytype, size)
                            '插入插入构件表
                            AddInsCpt(ins_id, paperid, NewPubId)
                        End If
                    Else
                        AddPubCpt(cpt_id, NewPubId, girderlbz.name, sSize, graphytype, size)
                        AddInsCpt(ins_id, paperid, NewPubId)
                    End If
                    ' The name can be cached by now only if it appeared earlier in this call's
                    ' flow, so both cases are handled.
                    If TempPole.Contains(girderlbz.name) Then
                        CType(TempPole(girderlbz.name), Collection).Add(ins_id)
                    Else
                        Dim TempInsId As New Collection
                        TempInsId.Add(ins_id)
                        TempPole.Add(TempInsId, girderlbz.name)
                    End If


                    Draw(girder, ins_id)
                    lastcol.Remove(i)

                End If

            End If

100:


        Loop
    End Function


    ''' <summary>
    ''' True only when the insertion's public item belongs to class cpt_id with graphic type
    ''' graphytype and has exactly two parameters, the first equal to width and the second to higth.
    ''' </summary>
    Private Function IsSameGirder(ByVal width As Integer, ByVal higth As Integer, ByVal ins_id As Integer, ByVal cpt_id As Integer, ByVal graphytype As Integer) As Boolean
        Dim sqlstr As String = ""
        Dim Desrs As DataSet = Nothing
        ' Parameters are ordered by b.id, so row 0 is width and row 1 is height, the same order
        ' AddPubCpt receives in the size array.
        sqlstr = "select value from ins_cpt_item a,pub_cpt_item_param b ,pub_cpt_item c where a.pub_id= b.pid and a.id=? and a.pub_id=c.id and c.pid=? and c.graphytype=?  order by b.id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ins_id)
        g_db.SqlParameters.Add(cpt_id)
        g_db.SqlParameters.Add(graphytype)
        If Not g_db.QueryInterfacePara(sqlstr, Desrs, "查询公共构件名称出错！") Then Return False

        If Desrs Is Nothing OrElse Desrs.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        ' Anything other than two parameters, including a failed query or no rows, counts as no
        ' match.
        If Desrs.Tables(0).Rows.Count <> 2 Then Return False
        If CType(Desrs.Tables(0).Rows(0).Item(0), Integer) = width And CType(Desrs.Tables(0).Rows(1).Item(0), Integer) = higth Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Builds centre lines from the two edge-line lists of a straight girder, joins those separated
    ''' by less than size, and draws each result through DrawGirderIsTrue together with the other
    ''' calls on RealLCNO.
    ''' </summary>
    Private Sub Draw(ByVal girder As Girder, ByVal ins_id As Integer)

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim IsInsect As Boolean
        Dim line0, line1 As GirderLineShape
        Dim res() As PointDouble
        Dim HCol As New Collection
        ' Both lists are sorted first, so pairing and later joining follow that order.
        OrderClass.GirderLineSort(girder.llist0)
        OrderClass.GirderLineSort(girder.llist1)
        Dim dis As Double
        ' Each line of llist0 is paired with the first line of llist1 that LineProjectionline
        ' reports as parallel and overlapping; unpaired lines are skipped and never drawn.
        While i < girder.llist0.Count
            line0 = girder.llist0(i)
            IsInsect = False
            j = 0
            While j < girder.llist1.Count
                line1 = girder.llist1(j)
                If LineProjectionline(line0.Pt1, line0.pt2, line1.Pt1, line1.pt2) Then
                    IsInsect = True
                    Exit While
                End If
                j = j + 1
            End While
            If IsInsect Then
                ReDim res(3)
                res(0) = line0.Pt1
                res(1) = line0.pt2
                res(2) = line1.Pt1
                res(3) = line1.pt2
                ' dis is the distance from res(2) to the line through res(0) and res(1); each edge
                ' is moved half of it toward the other, so both land on the centre line.
                dis = ComponentMath.GetPtToLine(res(0), res(1), res(2))
                ComponentMath.MoveByCross(res(0), res(1), dis / 2, res(2))
                ComponentMath.MoveByCross(res(2), res(3), dis / 2, res(0))
                ' After the shift all four points lie on one line, and ordering them gives the
                ' outer ends as res(0) and res(3), which span both edges.
                OrderClass.PtOrder(res)
                Dim line3 As New GirderLineShape
                line3.Pt1 = res(0)
                line3.pt2 = res(3)
                HCol.Add(line3)
                ' Both paired lines are removed, so i stays put and the next llist0 line takes
                ' index i; j still points at the matched llist1 line because of Exit While.
                girder.llist0.RemoveAt(i)
                girder.llist1.RemoveAt(j)

            Else
                i = i + 1
            End If

        End While

        If Not HCol Is Nothing Then
            ' No pairs means nothing is drawn for this girder.
            If HCol.Count = 0 Then Exit Sub
            line0 = HCol(1)
            ' A single centre line is drawn as it is.
            If HCol.Count = 1 Then

                LengthShortLine1(line0.Pt1, line0.pt2, RealLCNO)
                LengthShortLine2(line0.Pt1, line0.pt2, RealLCNO, ins_id)
                YCLParallel(line0.Pt1, line0.pt2, RealLCNO, ins_id)    '插入平面图
                '传入插入构件id和点，


                DrawGirderIsTrue(line0.Pt1, line0.pt2, ins_id, girder.bn)
            Else
                Dim line2 As GirderLineShape
                Dim TwoLineLength As Double
                Dim res1() As PointDouble
                ' line0 collects the run being joined: a close line2 extends it to the outer ends
                ' of both, and a distant line2 causes line0 to be drawn and replaced by line2.
                For i = 2 To HCol.Count
                    line2 = HCol(i)
                    TwoLineLength = GetTwoLineLength(line0, line2)
                    ' Example: line0 from (0,0) to (1000,0) and line2 from (1100,0) to (2000,0)
                    ' are 100 apart, so with size 200 they become one line from (0,0) to (2000,0).
                    If TwoLineLength < size Then
                        ReDim res1(3)
                        res1(0) = line0.Pt1
                        res1(1) = line0.pt2
                        res1(2) = line2.Pt1
                        res1(3) = line2.pt2
                        OrderClass.PtOrder(res1)
                        line0.Pt1 = res1(0)
                        line0.pt2 = res1(3)
                    Else
                        LengthShortLine1(line0.Pt1, line0.pt2, RealLCNO)
                        LengthShortLine2(line0.Pt1, line0.pt2, RealLCNO, ins_id)
                        YCLParallel(line0.Pt1, line0.pt2, RealLCNO, ins_id)    '插入平面图
                        '传入插入构件id和点，

                        DrawGirderIsTrue(line0.Pt1, line0.pt2, ins_id, girder.bn)
                        line0 = line2
                    End If
                    ' The last run is still pending after the loop ends, so it is drawn on the
                    ' final pass.
                    If i = HCol.Count Then
                        LengthShortLine1(line0.Pt1, line0.pt2, RealLCNO)
                        LengthShortLine2(line0.Pt1, line0.pt2, RealLCNO, ins_id)
                        YCLParallel(line0.Pt1, line0.pt2, RealLCNO, ins_id)    '插入平面图
                        '传入插入构件id和点，

                        DrawGirderIsTrue(line0.Pt1, line0.pt2, ins_id, girder.bn)
                    End If
                Next
            End If
            HCol = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same matching and caching flow as DrawtoLineGirder, applied to arc girders and drawn with
    ''' DrawARC; zero-sized arcs without a cached name stay in lastcol.
    ''' </summary>
    Private Function DrawtoArcGirder(ByVal lastcol As Collection) As Boolean
        Dim ins_id As Integer
        Dim cpt_id, grapytype As Integer
        Dim arcgirder As New ArcGirder
        Dim sSize As String
        Dim rs As DataSet = Nothing
        Dim i As Integer
        Dim NewPubId As Integer
        Dim girderlbz As Lbz
        Dim CopyName As String
        Dim TempName As String = ""
        sSize = ""

        i = 1

        Dim size(1) As Integer

        While i <= lastcol.count
            arcgirder = CType(lastcol(i), ArcGirder)

            girderlbz = arcgirder.lbz
            sSize = girderlbz.width & "×" & girderlbz.higth

            size(0) = girderlbz.width
            size(1) = girderlbz.higth

            Getcpt_id_graphytype(cpt_id, grapytype, girderlbz.classname)

            ' A zero width or height can only reuse the first insertion id cached under this name.
            If girderlbz.width = 0 Or girderlbz.higth = 0 Then '当尺寸未定时
                If TempPole.Contains(girderlbz.name) Then
                    Dim TempInsId As Collection = CType(TempPole(girderlbz.name), Collection)
                    ins_id = TempInsId(1)
                    DrawARC(arcgirder, ins_id)
                    lastcol.Remove(i)
                Else

                    ' The item is left in place and skipped.
                    i = i + 1
                End If
            Else


                ' Cached ids for this name are tried first, and only when none fits the size does
                ' the database lookup run.
                If TempPole.Contains(girderlbz.name) Then
                    Dim TempInsId As Collection = CType(TempPole(girderlbz.name), Collection)
                    For k As Integer = 1 To TempInsId.Count
                        ins_id = CType(TempInsId.Item(k), Integer)
                        If IsSameGirder(arcgirder.lbz.width, arcgirder.lbz.higth, ins_id, cpt_id, grapytype) Then
                            DrawARC(arcgirder, ins_id)
                            lastcol.Remove(i)
                            GoTo 100
                        End If
                    Next

                    If IsRepeatItem(cpt_id, girderlbz.name, sSize) Then
                        If IsCompletelySame(cpt_id, girderlbz.name, sSize, grapytype, size, NewPubId) Then
                            If Not IsInIns_cpt(NewPubId, paperid, ins_id) Then
                                '插入插入构件表
                                AddInsCpt(ins_id, paperid, NewPubId)
                            End If
                        Else
                            '尺寸不一样,名称不一样
                            CopyName = GetCopyName(cpt_id, girderlbz.name)
                            '插入新的公共构件
                            AddPubCpt(cpt_id, NewPubId, CopyName, sSize, grapytype, size)
                            '插入插入构件表
                            AddInsCpt(ins_id, paperid, NewPubId)
                        End If
                    Else
                        CopyName = girderlbz.name
                        AddPubCpt(cpt_id, NewPubId, CopyName, sSize, grapytype, size)
                        AddInsCpt(ins_id, paperid, NewPubId)
                    End If

                    ' The name is known to be in TempPole in this branch, so the id is appended
                    ' directly.
                    CType(TempPole(girderlbz.name), Collection).Add(ins_id)

                    DrawARC(arcgirder, ins_id)
                    lastcol.Remove(i)

                Else


                    If IsRepeatItem(cpt_id, girderlbz.name, sSize) Then
                        If IsCompletelySame(cpt_id, girderlbz.name, sSize, grapytype, size, NewPubId) Then
                            If Not IsInIns_cpt(NewPubId, paperid, ins_id) Then
                                '插入插入构件表
                                AddInsCpt(ins_id, paperid, NewPubId)
                            End If
                        Else
                            '尺寸不一样,名称不一样
                            CopyName = GetCopyName(cpt_id, girderlbz.name)
                            '插入新的公共构件
                            AddPubCpt(cpt_id, NewPubId, CopyName, sSize, grapytype, size)
                            '插入插入构件表
                            AddInsCpt(ins_id, paperid, NewPubId)
                        End If
                    Else
                        AddPubCpt(cpt_id, NewPubId, girderlbz.name, sSize, grapytype, size)
                        AddInsCpt(ins_id, paperid, NewPubId)
                    End If
                    If TempPole.Contains(girderlbz.name) Then
                        CType(TempPole(girderlbz.name), Collection).Add(ins_id)
                    Else
                        Dim TempInsId As New Collection
                        TempInsId.Add(ins_id)
                        TempPole.Add(TempInsId, girderlbz.name)
                    End If
                    DrawARC(arcgirder, ins_id)
                    lastcol.Remove(i)

                End If


            End If
100:

        End While

    End Function


    ''' <summary>
    ''' Draws an arc girder as a centre arc, an outline of inner and outer arcs joined by end lines,
    ''' a name label and a description label, with the widths taken from the public component's
    ''' parameters.
    ''' </summary>
    Private Sub DrawARC(ByVal arcgirder As ArcGirder, ByVal ins_id As Integer)
        ' An arc that IsArcCoincide reports on the RealLCNO layer is not drawn again.
        If IsArcCoincide(arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, RealLCNO) Then Exit Sub
        Dim size() As Integer = Nothing
        GetMapInfoById(GetPubId(ins_id), size)  '从公共构件图形库中获取宽度

        Dim LineblockArry() As CadLib.PolyLineBlock
        ' The first parameter is the width, and half of it offsets each side from the centre
        ' radius; for example, width 300 gives inner radius r-150 and outer radius r+150.
        Dim linewidth As Integer = CInt(size(0) / 2)
        Dim LineColor As Integer


        '添加弧梁
        Dim zhiyu, sdbg, sdbgs As Integer
        zhiyu = 0

        Dim ArcBlockArry() As ArcBlock

        Dim DbgString As String = ""

        ' A non-numeric bottom-elevation combo text sets zhiyu to 1; a numeric one sets zhiyu to 0
        ' and is passed on as the elevation text.
        If IsNumeric(GirderAttribute.ComboDBG.Text) = False Then
            zhiyu = 1
        Else
            zhiyu = 0
            DbgString = GirderAttribute.ComboDBG.Text
        End If
        Dim dxbgstring As String = GetInsProperPapram(ins_id, "支撑点底标高(mm)")

        ' The status value comes from the combo setting and the insertion's support-point bottom
        ' elevation parameter.
        sdbg = ApendGirderParam(zhiyu, DbgString, DbgString, "", dxbgstring)
        Dim reference As New GraphyRec
        reference.fid = ProjFid.NextVal
        reference.type = ins_id
        reference.status = sdbg
        reference.caption = GetNameByType(ins_id)
        LineColor = GetLayPenCode(reference.type)

        ReDim LineblockArry(1)
        Dim pts1() As PointDouble = Nothing

        Dim pts2() As PointDouble = Nothing
        ' GetArcTowPs fills the two end points of each offset arc, and the end lines join the
        ' matching ends of the inner and outer arcs.
        ComponentMath.GetArcTowPs(arcgirder.originpt, arcgirder.radius - linewidth, arcgirder.startang, arcgirder.endAng, pts1)
        ComponentMath.GetArcTowPs(arcgirder.originpt, arcgirder.radius + linewidth, arcgirder.startang, arcgirder.endAng, pts2)
        LineblockArry(0) = LineObj(pts1(0), pts2(0))
        LineblockArry(1) = LineObj(pts1(1), pts2(1))

        ReDim ArcBlockArry(1)

        ArcBlockArry(0) = ArcObj(arcgirder.originpt, arcgirder.radius - linewidth, arcgirder.startang, arcgirder.endAng)
        ArcBlockArry(1) = ArcObj(arcgirder.originpt, arcgirder.radius + linewidth, arcgirder.startang, arcgirder.endAng)

        ' The pen depends on bn and the second parameter: bn with a value above 1 uses the layer
        ' pen, a value of exactly 1 uses CAD_PenCode, and anything else uses the layer pen plus
        ' one.
        If arcgirder.bn And size(1) > 1 Then
            '所有图元归在一起
            AddArc(RealLCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, LineColor)
            AddUnion(RealLCNO1, reference, CadObj, LineblockArry, ArcBlockArry, LineColor, LineColor)
            AddArcFont(RealLFCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth, LineColor)
            ' 添加梁底标高
            reference.caption = GetdescriptByType(ins_id)
            ' The caption is switched to the description before this label, which is drawn further
            ' out by FontSize than the name label.
            AddArcFont(RealMSCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth + FontSize, LineColor)

        Else
            If size(1) = 1 Then
                AddArc(RealLCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, CAD_PenCode)
                AddUnion(RealLCNO1, reference, CadObj, LineblockArry, ArcBlockArry, CAD_PenCode, CAD_PenCode)
                AddArcFont(RealLFCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth, CAD_PenCode)
                ' 添加梁底标高
                reference.caption = GetdescriptByType(ins_id)
                AddArcFont(RealMSCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth + FontSize, CAD_PenCode)
            Else
                AddArc(RealLCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, LineColor + 1)
                AddUnion(RealLCNO1, reference, CadObj, LineblockArry, ArcBlockArry, LineColor, LineColor + 1)
                AddArcFont(RealLFCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth, LineColor + 1)
                ' 添加梁底标高
                reference.caption = GetdescriptByType(ins_id)
                AddArcFont(RealMSCNO, reference, CadObj, arcgirder.originpt, arcgirder.radius, arcgirder.startang, arcgirder.endAng, linewidth + FontSize, LineColor + 1)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Offsets the centre line pt1-pt2 by half the girder width on each side to get the two edge
    ''' polylines, then draws them through ApendGirder; for example, width 250 gives edges 125 from
    ''' the centre.
    ''' </summary>
    Sub DrawGirderIsTrue(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal bn As Boolean)
        Dim ps1() As PointDouble = Nothing
        Dim ps2() As PointDouble = Nothing
        ' type is an insertion id, and the width is read from its public component and graphic
        ' type.
        Dim width As Integer = GraphySizeClass.GetGirderWidth(GetPubId(type), GetGraphytype(GetPubId(type)))
        GraphySizeClass.GetGirderPs(pt1, pt2, width / 2, ps1, ps2)
        ApendGirder(ps1, ps2, type, bn)

    End Sub

    ''' <summary>
    ''' Draws both edge polylines and two labels for an insertion id, with the pen chosen from bn
    ''' and the second graphic parameter in the same way as DrawARC.
    ''' </summary>
    Private Sub ApendGirder(ByVal ps1() As PointDouble, ByVal ps2() As PointDouble, ByVal type As Integer, ByVal bn As Boolean)
        Dim sdbg, zhiyu As Integer
        Dim LineColor, curLc As Integer
        zhiyu = 0      '初始时等于零
        Dim string1 As String = ""
        ' zhiyu is 1 for a non-numeric combo text and 0 otherwise; it also sets curLc below.
        If IsNumeric(GirderAttribute.ComboDBG.Text) = False Then
            zhiyu = 1
        Else
            zhiyu = 0
            string1 = GirderAttribute.ComboDBG.Text
        End If
        Dim dxbgString As String = GetInsProperPapram(type, "支撑点底标高(mm)")
        sdbg = ApendGirderParam(zhiyu, string1, string1, "", dxbgString)

        Dim reference As New GraphyRec
        reference.fid = ProjFid.NextVal
        reference.type = type
        reference.status = sdbg
        reference.caption = GetNameByType(type)

        LineColor = GetLayPenCode(type)

        ' curLc is used only for the labels in the bn branch: the layer pen when zhiyu is not 0,
        ' otherwise the layer pen plus one.
        curLc = 0
        If zhiyu <> 0 Then
            curLc = LineColor
        Else
            curLc = LineColor + 1
        End If
        Dim size() As Integer = Nothing
        GetMapInfoById(GetPubId(type), size)
        ' bn together with a second parameter above 1 keeps the layer pen for the edges, a value
        ' of exactly 1 uses CAD_PenCode, and any other value uses the layer pen plus one.
        If bn And size(1) > 1 Then
            AddLines(RealLCNO, reference, CadObj, ps1, LineColor, 0)
            AddLines(RealLCNO1, reference, CadObj, ps2, LineColor, LineColor)
            ' The name label is placed along ps1 at the girder width, and the description label at
            ' the width minus FontSize.
            AddLineFont(RealLFCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)), curLc)
            reference.caption = GetdescriptByType(type)
            AddLineFont(RealMSCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)) - FontSize, curLc)

        Else
            If size(1) = 1 Then
                AddLines(RealLCNO, reference, CadObj, ps1, CAD_PenCode, 0)
                AddLines(RealLCNO1, reference, CadObj, ps2, CAD_PenCode, CAD_PenCode)
                AddLineFont(RealLFCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)), CAD_PenCode)
                reference.caption = GetdescriptByType(type)
                AddLineFont(RealMSCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)) - FontSize, CAD_PenCode)

            Else
                AddLines(RealLCNO, reference, CadObj, ps1, LineColor + 1, 0)
                AddLines(RealLCNO1, reference, CadObj, ps2, LineColor + 1, LineColor + 1)
                AddLineFont(RealLFCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)), LineColor + 1)
                reference.caption = GetdescriptByType(type)
                AddLineFont(RealMSCNO, reference, CadObj, ps1(0), ps1(1), GraphySizeClass.GetGirderWidth(GetPubId(type)) - FontSize, LineColor + 1)
            End If
        End If

    End Sub

    '是否插入插入构件表中
    Private Function IsInIns_cpt(ByVal pid As Integer, ByVal paperid As Integer, ByRef id As Integer) As Boolean
        Dim sqlstr As String = ""
        Dim Desrs As DataSet = Nothing
        ' The table's pid column holds the paper, and pub_id holds the public component.
        sqlstr = "select id from ins_cpt_item where pid=? and pub_id =?"

        g_db.SqlParameters.Clear()
        ' Parameters are positional, so paperid must be added before pid to match the two
        ' placeholders.
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pid)

        If Not g_db.QueryInterfacePara(sqlstr, Desrs, "查询公共构件名称出错！") Then Return False
        '查询不出来的话
        If Desrs.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        ' When several rows match, the first id is returned through id; on failure or no rows, id
        ' is left as it was.
        id = CType(Desrs.Tables(0).Rows(0).Item(0), Integer)
        Desrs.Dispose()
        Desrs = Nothing
        Return True
    End Function


    ''' <summary>
    ''' Returns the first class id and graphic id for a class type name through the ByRef arguments;
    ''' on failure or no rows they are not changed.
    ''' </summary>
    Private Function Getcpt_id_graphytype(ByRef cpt_id As Integer, ByRef graphytype As Integer, ByVal name As String) As Boolean
        Dim Desrs As DataSet = Nothing
        Dim sqlstr As String = ""
        ' Joins each class to its graphic entries; only the first row is used when a class has
        ' several.
        sqlstr = "select a.id,b.id  from pub_cpt_class a ,pub_cpt_graphy b where a.typename=? and a.id=b.pid"
        '获取构件类别信息
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        If Not g_db.QueryInterfacePara(sqlstr, Desrs, "查询构件类型出错") Then Return False

        If Desrs Is Nothing OrElse Desrs.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        ' Column 0 is the class id and column 1 is the graphic id.
        cpt_id = CType(Desrs.Tables(0).Rows(0)(0), Integer)
        graphytype = CType(Desrs.Tables(0).Rows(0)(1), Integer)
        Desrs.Dispose()
        Desrs = Nothing
        Return True
    End Function
    'Linebase 投影到line必须在线上 重叠
    Private Function LineProjectionline(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, _
                                       ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        ' Only parallel segments can match; PU and PD are the feet of pt0 and pt1 on the line
        ' through linept0 and linept1.
        If ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim PU As PointDouble = ComponentMath.NormalLineInterSect(pt0, linept0, linept1)
            Dim PD As PointDouble = ComponentMath.NormalLineInterSect(pt1, linept0, linept1)

            ' Both projected ends fall on the other segment, so the first segment lies within it.
            If ComponentMath.IsOnSect(PU, linept0, linept1) And ComponentMath.IsOnSect(PD, linept0, linept1) Then
                Return True
            Else
                '两条线完全覆盖
                If ComponentMath.IsOnSect(linept0, PU, PD) And ComponentMath.IsOnSect(linept1, PD, PU) Then
                    ' The other segment lies within the projected span.
                    Return True
                End If
                '一个点重合的情况，

                If ComponentMath.IsOnSect(PU, linept0, linept1) AndAlso (Not ComponentMath.IsSamePoint(PU, linept0) And Not ComponentMath.IsSamePoint(PU, linept1)) Then
                    ' Partial overlap counts only when a projected end is strictly inside the
                    ' other segment, so segments that merely touch end to end are not paired.
                    Return True
                End If


                If ComponentMath.IsOnSect(PD, linept0, linept1) AndAlso (Not ComponentMath.IsSamePoint(PD, linept0) And Not ComponentMath.IsSamePoint(PD, linept1)) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    '根据公共构件id获取构件图形参数，
    Sub GetMapInfoById(ByVal pubId As Integer, ByRef size() As Integer)
        ' size stays Nothing when the query fails or returns no rows.
        size = Nothing
        Dim sqlstr As String = Nothing

        Dim rs As DataSet = Nothing
        sqlstr = "Select value from pub_cpt_item_param where pid =? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共图形参数表不成功！") Then Exit Sub
        If rs.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' One element per parameter in id order; the callers read index 0 as width and index 1 as
        ' the second parameter.
        ReDim size(rs.Tables(0).Rows.Count - 1)
        For i = 0 To rs.Tables(0).Rows.Count - 1
            size(i) = CType(rs.Tables(0).Rows(i)("value"), Integer)
        Next
        rs.Dispose()
        rs = Nothing
    End Sub
    '取两条梁线端点之间的最短距离
    Private Function GetTwoLineLength(ByVal line0 As GirderLineShape, ByVal line1 As GirderLineShape) As Double
        ' Returns the smallest of the four endpoint-to-endpoint distances, so the order in which
        ' the two lines run does not matter.
        Dim length, tmpdis As Double
        length = 0

        ' Example: (0,0)-(1000,0) and (1100,0)-(2000,0) give distances 1100, 2000, 100 and 1000,
        ' and 100 is returned.
        length = ComponentMath.CalcDistance(line0.Pt1, line1.Pt1)
        tmpdis = ComponentMath.CalcDistance(line0.Pt1, line1.pt2)
        If tmpdis < length Then
            length = tmpdis
        End If

        tmpdis = ComponentMath.CalcDistance(line0.pt2, line1.Pt1)
        If tmpdis < length Then
            length = tmpdis
        End If

        tmpdis = ComponentMath.CalcDistance(line0.pt2, line1.pt2)
        If tmpdis < length Then
            length = tmpdis
        End If

        Return length
    End Function

End Class
