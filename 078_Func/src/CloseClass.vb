' Works on chains of UserPoint nodes and on a linked point graph to decide containment and corner
' points for outlines. IsInt and IsInt2 either rebuild the two edges meeting at a corner or place
' a probe point beside it, then test that point against a GraphicsPath built from a point list or
' a union. GetsPt and GetsPt1 rebuild the first and last edges of a chain as lines or arcs, extend
' them by half the component thickness read from the database, and take their intersection as the
' chain's start or end point. GetPLCount and FindPLPt walk the AllPs/LinkPsAngle graph outward
' from a parent point and record, for each link, how many points of a given list lie beyond it.
' The graph walk assumes AllPs and LinkPsAngle are filled beforehand and share the same indices.
Imports System.Drawing.Drawing2D
Imports CadLib
Imports CadLib.GraphicsBlock

Partial Public Class CloseClass
    ''' <summary>
    ''' Index of a point here, found through AllPsIndexOf, is the key into LinkPsAngle.
    ''' </summary>
    Public AllPs As ArrayList = Nothing                                    '所有点
    Public DataPs As ArrayList = Nothing

    ''' <summary>
    ''' Each element is a Collection of Angle objects whose LinePs1 and LinePs2 are the two ends of
    ''' a link; the graph walk treats whichever end is not the current point as its neighbour.
    ''' </summary>
    Public LinkPsAngle As Collection() = Nothing                             '数据连接的连接角    LinkPsAngle(index) 为collection=点角    

    '每一个相交点在每一个角的围面，指向下一个PointLink点 （index与allps一致)
    Public BackPs As Collection() = Nothing                                             'Baseps 指向所有点中的点

    Public ReBackPs As Collection() = Nothing
    Private PZXPs As Data() = Nothing

    Private IsCheck As Boolean = False

    '判断点与多义线之间是否相交
    Public Function IsInt(ByVal CadObj As CadCore, ByVal ps As Collection) As Boolean
        ' Expects ps to hold at least three UserPoint items (1-based Collection), with ps(2) as
        ' the corner, ps(1)→ps(2) as the incoming edge and ps(2)→ps(3) as the outgoing edge;
        ' returns True when the meeting point of those edges falls inside the path built from ps.
        Dim fno As Integer
        Dim fid As Integer

        Dim PlPths As New GraphicsPath
        PsTransPath(CadObj, ps, PlPths)

        Dim Pt As PointDouble
        Dim cgobj As GraphicsBlock
        Dim cgobj1 As GraphicsBlock

        Dim exlen As Integer

        '处理第二个点与内轮廓之间的判断
        fno = CType(ps(1), UserPoint).fno
        cgobj = Nothing
        cgobj1 = Nothing
        Dim myGraphysRec As New GraphyRec


        fid = CType(ps(2), UserPoint).fid
        ' A fid of -1 marks a link with no stored object, so a plain segment is built; a polyline
        ' object is also replaced by the straight segment between the two points, since only that
        ' piece of it is needed here.
        If fid = -1 Then
            cgobj = ConstructGraphy(CType(ps(1), UserPoint).Pt, CType(ps(2), UserPoint).Pt)

        Else
            cgobj = CadObj.GetObjValue(fno, fid)
            If TypeOf (cgobj) Is PolyLineBlock Then
                cgobj = ConstructGraphy(CType(ps(1), UserPoint).Pt, CType(ps(2), UserPoint).Pt)
            Else
                ' Any other object is treated as an arc: centre and radius come from its bounding
                ' rectangle, and GetBegEndPtAngle turns the two chain points into start and end
                ' angles so the rebuilt arc covers only the stretch between them.
                Dim begpt1 As PointDouble = CType(ps(1), UserPoint).Pt
                Dim endpt1 As PointDouble = CType(ps(2), UserPoint).Pt

                Dim bps As PointDouble = GetOriginPtByMbr(cgobj.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj.DblMbr)
                Dim sta, ange As Double
                sta = 0 : ange = 0

                GetBegEndPtAngle(begpt1, endpt1, cgobj, sta, ange)
                cgobj = ConstructGraphy(bps, ropf, sta, ange)
            End If
        End If

        ' Both edges are extended by 10 units before intersecting, so edges that stop just short
        ' of each other still meet.
        exlen = 10
        fid = CType(ps(3), UserPoint).fid
        If fid = -1 Then
            cgobj1 = ConstructGraphy(CType(ps(2), UserPoint).Pt, CType(ps(3), UserPoint).Pt)
        Else
            cgobj1 = CadObj.GetObjValue(fno, fid)
            If TypeOf (cgobj1) Is PolyLineBlock Then
                cgobj1 = ConstructGraphy(CType(ps(2), UserPoint).Pt, CType(ps(3), UserPoint).Pt)
            Else
                Dim begpt1 As PointDouble = CType(ps(2), UserPoint).Pt
                Dim endpt1 As PointDouble = CType(ps(3), UserPoint).Pt

                Dim bps As PointDouble = GetOriginPtByMbr(cgobj1.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj1.DblMbr)
                Dim sta, ange As Double
                sta = GetTowLinesAngle(begpt1, endpt1, bps)
                sta = 0 : ange = 0
                GetBegEndPtAngle(begpt1, endpt1, cgobj1, sta, ange)
                cgobj1 = ConstructGraphy(bps, ropf, sta, ange)
            End If
        End If

        exlen = 10

        Dim ptarr() As PointDouble

        ' If the direct intersection comes back empty, GetPs supplies candidate points and the
        ' first one is used.
        Pt = GetTowGraphyIntOutPt(cgobj, exlen, cgobj1, exlen)
        If IsPtDblNothing(Pt) Then
            ptarr = Nothing
            GetPs(cgobj, exlen, cgobj1, exlen, ptarr)
            Pt = ptarr(0)
        End If

        ' The path is disposed on both return paths.
        If PlPths.IsVisible(PointDblToPoint(Pt)) Then
            PlPths.Dispose()
            Return True
        End If

        PlPths.Dispose()
        Return False

    End Function

    '判断点与内轮廓之间是否相交，相交则放弃不要（处理内轮廓）
    Public Function IsInt2(ByVal CadObj As CadCore, ByVal ps As Collection, ByVal Union As UnionBlock) As Boolean
        ' Here ps holds six Double values, read pairwise as the coordinates of three points with
        ' pt2 as the corner; the method probes a point just beside the corner and reports whether
        ' it lies inside the union's outline.
        Dim PlPths As New GraphicsPath
        UnionTransPath(Union, PlPths)


        Dim pt1 As New PointDouble(CType(ps(1), Double), CType(ps(2), Double))
        Dim pt2 As New PointDouble(CType(ps(3), Double), CType(ps(4), Double))
        Dim pt3 As New PointDouble(CType(ps(5), Double), CType(ps(6), Double))

        ' With the flag set to False, the second branch runs: the probe direction starts from the
        ' angle of the line pt1→pt2 and turns by half the angle GetTowLinesAngle reports for pt1
        ' and pt3 about pt2, which gives the bisector of the corner.
        Dim PlPthsFlag As Boolean = False
        Dim angle As Double = 0.0
        Dim ptBKD As New PointDouble
        If PlPthsFlag Then
            Dim afa As Double = GetLineAngle(pt3, pt2)
            angle = GetTowLinesAngle(pt3, pt1, pt2)
            afa = afa + angle / 2
            ptBKD = ComponentMath.GetExtendPt(pt2, afa, 5)
        Else
            Dim afa As Double = GetLineAngle(pt1, pt2)
            angle = GetTowLinesAngle(pt1, pt3, pt2)
            afa = afa + angle / 2
            ' The probe lies 5 units from pt2 along that bisector; for example, a line angle of 0
            ' and a corner angle of 90 make afa 45.
            ptBKD = ComponentMath.GetExtendPt(pt2, afa, 5)
        End If

        If PlPths.IsVisible(ptBKD.X, ptBKD.Y) Then
            PlPths.Dispose()
            Return True
        End If

        PlPths.Dispose()
        Return False

    End Function

    '取某点有多少个当前的点数(PlPs)
    Public Sub GetPLCount(ByVal ParentPt As PointDouble, ByVal fno As Integer, ByVal PlPs As ArrayList, ByRef PLCol As Collection)
        ' An empty PlPs leaves PLCol exactly as it was passed in; otherwise PLCol is replaced by a
        ' new collection, so any earlier entries are dropped.
        If PlPs.Count = 0 Then Exit Sub
        PLCol = New Collection

        Dim LineAngle As Angle

        '求出ParentPt下角的下一个点
        Dim fid As Integer = AllPsIndexOf(AllPs, ParentPt)
        LineAngle = CType(LinkPsAngle(fid)(1), Angle)
        Dim bPt As New PointDouble
        If IsSamePoint(LineAngle.LinePs1.Pt, ParentPt) Then
            bPt = LineAngle.LinePs2.Pt
        Else
            bPt = LineAngle.LinePs1.Pt
        End If
        ' FindPLPt adds entries for deeper links as each call returns, so the entry for
        ' ParentPt→bPt, added last, carries the total for the whole branch.
        Dim num As Integer = FindPLPt(ParentPt, bPt, PlPs, PLCol)
        Dim PltInfo As New PLInfo
        PltInfo.ParentPt = ParentPt
        PltInfo.childPt = bPt
        PltInfo.plcount = num
        PLCol.Add(PltInfo)

        ' Prints each count to the debug output only; the results themselves are left in PLCol.
        For i As Integer = 1 To PLCol.Count
            Dim pi As PLInfo = CType(PLCol.Item(i), PLInfo)
            System.Diagnostics.Debug.WriteLine(pi.plcount.ToString)
        Next
    End Sub

    '递归求各个点的点数
    Private Function FindPLPt(ByVal ParentPt As PointDouble, ByVal childPt As PointDouble, ByVal plPs As ArrayList, ByRef PLCol As Collection) As Integer
        ' Returns how many points of plPs lie in the branch entered from ParentPt through childPt,
        ' counting childPt itself, and appends one PLInfo for each link that leads to a counted
        ' point.
        Dim ChildPt1 As PointDouble

        Dim SumPlNum As Integer = 0
        Dim LinkAngle As Angle


        '找childPt在plPs中的index
        Dim findex As Integer = AllPsIndexOf(AllPs, childPt)
        Dim chilPlNum As Integer
        Dim tempPlNum As Integer  '链中的父p与子p之间是否存在构件

        chilPlNum = 0
        tempPlNum = 0

        ' A child not found in AllPs ends the branch with a count of 0.
        If findex = -1 Then Return chilPlNum
        '遍历child下的直线，有一个是父p则判断下一个，有一个是子p则调用自身循环

        LinkAngle = Nothing
        ' Each link of childPt is examined in turn. The link back to ParentPt is skipped, so the
        ' walk only moves away from where it came from; no other visited points are tracked.
        For i As Integer = 1 To LinkPsAngle(findex).Count
            LinkAngle = CType(LinkPsAngle(findex)(i), Angle)
            ChildPt1 = Nothing
            If IsSamePoint(LinkAngle.LinePs1.Pt, childPt) Then
                If IsSamePoint(LinkAngle.LinePs2.Pt, ParentPt) Then
                    '如果是父pt
                    GoTo Conti
                Else
                    ChildPt1 = LinkAngle.LinePs2.Pt
                End If
            Else
                If IsSamePoint(LinkAngle.LinePs1.Pt, ParentPt) Then
                    '如果是父pt
                    GoTo Conti
                Else
                    ChildPt1 = LinkAngle.LinePs1.Pt
                End If
            End If

            Dim findex1 As Integer = AllPsIndexOf(AllPs, ChildPt1)
            ' Membership in plPs decides whether the neighbour itself counts as 1.
            tempPlNum = AllPsIndexOf(plPs, ChildPt1)        '父pt与childpt直接是否有构件
            If tempPlNum = -1 Then chilPlNum = 0 Else chilPlNum = 1
            '确定构件中有
            If IsFindNextPt(findex1) Then
                Dim subPlsum As Integer = 0

                subPlsum = FindPLPt(childPt, ChildPt1, plPs, PLCol)
                Dim pli As New PLInfo
                pli.ParentPt = childPt
                pli.childPt = ChildPt1

                pli.plcount = subPlsum
                PLCol.Add(pli)


                SumPlNum = SumPlNum + subPlsum
            Else
                ' A leaf neighbour that is in plPs gets its own entry with a count of 1; a leaf
                ' that is not in plPs adds 0 and gets no entry.
                If chilPlNum = 1 Then
                    Dim pli As New PLInfo
                    pli.ParentPt = childPt
                    pli.childPt = ChildPt1
                    pli.plcount = 1
                    PLCol.Add(pli)
                End If
                SumPlNum = SumPlNum + chilPlNum
            End If
Conti:

        Next
        '再次判断子pt与自己是否有构建
        tempPlNum = AllPsIndexOf(plPs, childPt)
        If tempPlNum = -1 Then chilPlNum = 0 Else chilPlNum = 1
        '判断子pt是否有ply
        Return SumPlNum + chilPlNum
    End Function


    '根据构件的类型，取多义的配置长度
    Private Function GetPlyByType(ByVal Type As Integer) As Integer
        ' Returns the thickness configured for a component instance id. It returns 0 when the id
        ' is 0, when the class is one of the two excluded names, or when the query fails or
        ' returns no rows.
        If Type = 0 Then Return 0

        Dim ClassName As String = DBOperationClass.GetClassName(Type)
        If ClassName = "栏杆" Or "幕墙" = ClassName Then Return 0
        Dim ds As DataSet = Nothing
        ' The id is passed as a query parameter rather than joined into the SQL text.
        Dim sqlstr As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Type)
        If Not g_db.QueryInterfacePara(sqlstr, ds, "构件公共实例图形参数不成功！") Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then ds.Dispose() : ds = Nothing : Return 0

        Dim Ply As Integer = 0
        ' This class combines two values, the first row plus twice the second, so 300 and 100 give
        ' 500; every other class uses the first row only.
        If ClassName = "条形基础(桩承台)" Then
            Ply = Ply + CType(ds.Tables(0).Rows(0).Item("value"), Integer)
            Ply = Ply + CType(ds.Tables(0).Rows(1).Item("value"), Integer) * 2
            ds.Dispose() : ds = Nothing
            Return Ply
        End If

        Ply = CType(ds.Tables(0).Rows(0).Item("value"), Integer)
        ds.Dispose() : ds = Nothing
        Return Ply
    End Function
    '********************************************取某点后的延伸的相交点**************************************************
    '参数为Ps 原始的两个点特性集合

    '@Parm1 CadObj为依据对象
    '@Parm2 Ps需要计算的两个点，IsS代表起点，反代表终点
    '@IsS=true则Ps代表第一个点，与RePs第一个相交为起点相交点,反则第二个点与RePs最后一个相交点为终点相交点.
    '@Parm2 RePs的前面两个点衔接原Ps的第二个点。RePs最后两个点为衔接id=-1的点
    '@Parm3 与IsS搭配判断求起点(当IsS=True求起点)
    Private Function GetsPt(ByVal CadObj As CadCore, ByVal Ps As Collection, ByVal RePs As Collection, ByVal IsS As Boolean) As PointDouble
        ' Finds the start point (IsS True) or end point of a chain by intersecting two edges: one
        ' made of the last two points of RePs and one made of its first two points. Each edge is
        ' extended by half its component thickness, and edges with fid -1 are not extended.
        Dim pt As PointDouble
        Dim fpt As PointDouble
        Dim fno As Integer
        Dim chainid As Integer
        Dim cgobj As GraphicsBlock
        Dim cgobj1 As GraphicsBlock
        Dim cgobj2 As GraphicsBlock
        Dim exlen As Integer
        Dim exlen1 As Integer
        Dim myGraphysRec As GraphyRec

        pt = New PointDouble
        '第一步处理第一个Pt为ID=-1的情况
        fno = CType(RePs(1), UserPoint).fno
        fpt = CType(RePs(1), UserPoint).Pt

        myGraphysRec = New GraphyRec
        exlen = 0 : exlen1 = 0

        ' The fno read from RePs(1) is used for both object lookups.
        chainid = CType(RePs(RePs.Count), UserPoint).fid
        If chainid = -1 Then
            cgobj1 = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
            exlen = 0
        Else
            cgobj1 = CadObj.GetObjValue(fno, chainid, myGraphysRec)
            ' Half the thickness is stored in an Integer, so 240 gives 120 while 5 gives 2.5,
            ' which VB's conversion rounds half to even, to 2.
            exlen = GetPlyByType(myGraphysRec.type) / 2

            If TypeOf (cgobj1) Is PolyLineBlock Then
                cgobj1 = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
            Else
                Dim begpt As PointDouble = CType(RePs(RePs.Count - 1), UserPoint).Pt
                Dim endpt As PointDouble = CType(RePs(RePs.Count), UserPoint).Pt

                Dim bp As PointDouble = GetOriginPtByMbr(cgobj1.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj1.DblMbr)
                Dim sta, ange As Double
                sta = 0
                ange = 0
                GetBegEndPtAngle(begpt, endpt, cgobj1, sta, ange)
                cgobj1 = ConstructGraphy(bp, ropf, sta, ange)
            End If
        End If

        '第二步处理第二个圆弧上的点与多义上的Arc是否相交,相交则只取它与多边形的圆弧最后相交点.
        chainid = CType(RePs(1), UserPoint).fid
        If chainid = -1 Then
            cgobj2 = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
            exlen1 = 0


        Else
            cgobj2 = CadObj.GetObjValue(fno, chainid, myGraphysRec)
            exlen1 = GetPlyByType(myGraphysRec.type) / 2

            If TypeOf (cgobj2) Is PolyLineBlock Then
                cgobj2 = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
            Else
                Dim begpt As PointDouble = CType(RePs(1), UserPoint).Pt
                Dim endpt As PointDouble = CType(RePs(2), UserPoint).Pt

                Dim bp As PointDouble = GetOriginPtByMbr(cgobj2.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj2.DblMbr)
                Dim sta, ange As Double
                sta = 0
                ange = 0
                GetBegEndPtAngle(begpt, endpt, cgobj2, sta, ange)
                cgobj2 = ConstructGraphy(bp, ropf, sta, ange)
            End If
        End If

        cgobj = Nothing

        Dim ptarr() As PointDouble
        ' Argument order depends on IsS: the last edge comes first when finding a start point, and
        ' the first edge comes first otherwise. Both fallbacks through GetPs take the second
        ' candidate, and the end-point case also passes fpt, the first point of RePs.
        If IsS Then
            '第三步,圆弧与多边形相交，如求起点则只求二个图形的起点相交点
            pt = GetTowGraphyIntOutPt(cgobj1, exlen, cgobj2, exlen1)
            If IsPtDblNothing(pt) = True Then
                ptarr = Nothing
                GetPs(cgobj1, exlen, cgobj2, exlen1, ptarr)
                pt = ptarr(1)
            End If
        Else
            pt = GetTowGraphyIntOutPt(cgobj2, exlen1, cgobj1, exlen)
            If IsPtDblNothing(pt) = True Then
                ptarr = Nothing
                GetPs(cgobj2, exlen1, cgobj1, exlen, fpt, ptarr)
                pt = ptarr(1)
            End If
        End If
        Return pt
    End Function



    ''' <summary>
    ''' Builds the same two edges as GetsPt, with three differences. fno comes from the last item of
    ''' Ps. Both extensions are Doubles with extenLen added to half the thickness, so 240 with
    ''' extenLen 10 gives 130 and a fid -1 edge gets just extenLen. The end-point fallback calls
    ''' GetPs without a reference point.
    ''' </summary>
    Private Function GetsPt1(ByVal CadObj As CadCore, ByVal Ps As Collection, ByVal RePs As Collection, ByVal IsS As Boolean, extenLen As Double) As PointDouble
        Dim pt As PointDouble
        Dim fno As Integer
        Dim chainid As Integer
        Dim cgobj As GraphicsBlock
        Dim cgobj1 As GraphicsBlock
        Dim cgobj2 As GraphicsBlock

        Dim exlen As Double
        Dim exlen1 As Double
        Dim myGraphysRec As GraphyRec

        pt = New PointDouble

        fno = CType(Ps(Ps.Count), UserPoint).fno

        myGraphysRec = New GraphyRec
        exlen = 0 : exlen1 = 0

        chainid = CType(RePs(RePs.Count), UserPoint).fid
        If chainid = -1 Then
            cgobj1 = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
            exlen = 0
            exlen = exlen + extenLen
        Else
            cgobj1 = CadObj.GetObjValue(fno, chainid, myGraphysRec)
            exlen = GetPlyByType(myGraphysRec.type) / 2
            exlen = exlen + extenLen
            If TypeOf (cgobj1) Is PolyLineBlock Then
                cgobj1 = ConstructGraphy(CType(RePs(RePs.Count - 1), UserPoint).Pt, CType(RePs(RePs.Count), UserPoint).Pt)
            Else
                Dim begpt As PointDouble = CType(RePs(RePs.Count - 1), UserPoint).Pt
                Dim endpt As PointDouble = CType(RePs(RePs.Count), UserPoint).Pt

                Dim bp As PointDouble = GetOriginPtByMbr(cgobj1.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj1.DblMbr)
                Dim sta, ange As Double
                sta = 0
                ange = 0
                GetBegEndPtAngle(begpt, endpt, cgobj1, sta, ange)
                cgobj1 = ConstructGraphy(bp, ropf, sta, ange)
            End If
        End If

        ' The first edge is built from RePs(1) and RePs(2), using the fid of RePs(1).
        chainid = CType(RePs(1), UserPoint).fid
        If chainid = -1 Then
            cgobj2 = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
            exlen1 = 0
            exlen1 = exlen1 + extenLen
        Else
            cgobj2 = CadObj.GetObjValue(fno, chainid, myGraphysRec)
            exlen1 = GetPlyByType(myGraphysRec.type) / 2
            exlen1 = exlen1 + extenLen
            If TypeOf (cgobj2) Is PolyLineBlock Then
                cgobj2 = ConstructGraphy(CType(RePs(1), UserPoint).Pt, CType(RePs(2), UserPoint).Pt)
            Else
                Dim begpt As PointDouble = CType(RePs(1), UserPoint).Pt
                Dim endpt As PointDouble = CType(RePs(2), UserPoint).Pt

                Dim bp As PointDouble = GetOriginPtByMbr(cgobj2.DblMbr)
                Dim ropf As Double = GetRadiusByMbr(cgobj2.DblMbr)
                Dim sta, ange As Double
                sta = 0
                ange = 0
                GetBegEndPtAngle(begpt, endpt, cgobj2, sta, ange)
                cgobj2 = ConstructGraphy(bp, ropf, sta, ange)
            End If
        End If

        cgobj = Nothing

        Dim ptarr() As PointDouble
        ' An empty intersection falls back to GetPs; the start case takes the second candidate,
        ' and the end case takes the first.
        If IsS Then
            pt = GetTowGraphyIntOutPt(cgobj1, exlen, cgobj2, exlen1)
            If IsPtDblNothing(pt) = True Then
                ptarr = Nothing
                GetPs(cgobj1, exlen, cgobj2, exlen1, ptarr)
                pt = ptarr(1)
            End If
        Else
            pt = GetTowGraphyIntOutPt(cgobj2, exlen1, cgobj1, exlen)
            If IsPtDblNothing(pt) = True Then
                ptarr = Nothing
                GetPs(cgobj2, exlen1, cgobj1, exlen, ptarr)
                pt = ptarr(0)
            End If
        End If
        Return pt
    End Function
End Class
