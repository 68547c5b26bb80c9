' Reads the axis grids of one drawing sheet from the prj_axes table and the CAD object store,
' sorts each grid's axis lines (or radial lines and concentric arcs) into ordered arrays, and
' builds a GraphicsPath outline, returning one AxesArea per grid. InitAexs or InitAxesObj must run
' first: they set the shared cadObj, fno and the per-grid txtAngle, txtEddy and AxesType fields
' that GetUDNum, GetLRNum, GetAL and GetOrderLine read. The public naming methods take those
' ordered arrays plus a shape's outline points. They ask GetDirection on which side of each sorted
' axis the points fall, then join the first and last axis numbers with "~" or add "外" when the
' shape lies beyond an end. orderstr carries the matching 1-based positions, such as "2-3".
Imports CadLib

Public Class AxesTableClass
    ''' <summary>
    ''' txtAngle and txtEddy hold the angle and eddy columns of the grid being read; InitAxesInfo
    ''' zeroes them before each grid, and a zero txtAngle sends InitAexs down its
    ''' horizontal/vertical branch.
    ''' </summary>
    Private txtAngle As Single = 0
    Private txtEddy As Single = 0
    ''' <summary>
    ''' Set by InitAexs or InitAxesObj; every CAD lookup in the class goes through it, so one of
    ''' those must have run before GetOrderLine or the other lookups are used.
    ''' </summary>
    Private cadObj As CadLib.cadCore = Nothing
    Private fno As Integer = 0 '图纸对象的Fno
    ''' <summary>
    ''' Holds the current grid's axestype column (1 means straight lines, anything else is read as
    ''' arcs), is overwritten with 3 by InitAexs for zero-angle grids, and is copied into each
    ''' AxesArea.
    ''' </summary>
    Private AxesType As Integer = 0

    ''' <summary>
    ''' Walks the sheet's grid ids in ascending order, skips grids with no CAD objects, loads each
    ''' grid's parameters and collects the objects whose field 2 holds the negated grid id. AxesArea
    ''' is reset to Nothing and grows by one element per grid that yields data, so it stays Nothing
    ''' when the sheet has no grid rows.
    ''' </summary>
    Public Sub InitAexs(ByVal theCadobj As CadLib.cadCore, ByVal PaperId As Integer, ByRef AxesArea() As AxesArea)
        cadObj = theCadobj

        ' The record number comes from GetRealFno here, while IsExistAxes builds its own number
        ' from PaperId; both are used to find objects of the same grid.
        fno = cadObj.GetRealFno(PaperId, 1)
        AxesArea = Nothing

        '得出表格的前ID
        Dim AxesTableId() As Integer = Nothing
        GetTableID(AxesTableId, PaperId)
        If AxesTableId Is Nothing Then
            Return
        End If
        For i As Integer = 0 To AxesTableId.Length - 1

            ' The existence check comes first so a grid with no drawn objects adds no AxesArea.
            If IsExistAxes(cadObj, PaperId, AxesTableId(i)) = False Then
                Continue For
            End If
            ' Reset before GetAxesInfoByID so that a failed query leaves angle and eddy at 0
            ' rather than the previous grid's values; AxesType is not reset here and then keeps
            ' the previous grid's value.
            InitAxesInfo()
            GetAxesInfoByID(AxesTableId(i))

            Dim fids() As Integer = Nothing
            cadObj.GetFidsByField(fno, fids, 2, -AxesTableId(i))

            If fids Is Nothing Then
                Continue For
            End If


            '如果角度为0，则说明是坐标，不是旋转轴网
            If txtAngle = 0 Then
                '水平，垂直
                Me.AxesType = 3
                ' In this branch the type read from the table is replaced by 3, and lines are
                ' grouped by their own drawn direction instead of by txtAngle and txtEddy.
                Dim num As Integer = 0
                Dim obj As CadLib.graphicsBlock = Nothing
                Dim tmpFid As Integer = 0
                Dim nGraphyRec As New cadLib.graphyRec
                Dim tmpco As New Collection
                Dim tmptmpcol As Collection = Nothing
                Dim ComponentInfo As New AxesLineType
                Dim pt1 As New cadLib.pointDouble
                Dim pt2 As New cadLib.pointDouble
                Dim angle As Integer = 0
                ' Only polyLineBlock objects with a non-empty caption are grouped; the caption
                ' becomes the axis number.
                For Each tmpFid In fids
                    num = tmpFid
                    obj = cadObj.GetObjValue(fno, num, nGraphyRec)

                    If obj Is Nothing Then
                        Continue For
                    End If
                    If nGraphyRec.caption = "" Then Continue For

                    If TypeOf (obj) Is polyLineBlock Then
                        obj.GetBegEndPoint(pt1, pt2)
                        angle = GetLineAngle(pt1, pt2)

                        ' Folding angles above 180 down by 180 puts a line and its reverse in the
                        ' same group, e.g. 200 becomes 20 and 290 becomes 110.
                        If angle > 180 Then
                            angle = angle - 180
                        End If

                        ' Lines within 45 degrees of horizontal (0–45 or 135–180) go into the "X"
                        ' sub-collection and the rest into "Y"; e.g. 20 goes to "X" and 110 to
                        ' "Y". Each keyed sub-collection is created on first use.
                        If angle <= 45 Or angle >= 135 Then
                            If tmpco.Contains("X") Then
                                tmptmpcol = tmpco("X")
                            Else
                                tmptmpcol = New Collection()
                                tmpco.Add(tmptmpcol, "X")

                            End If
                        Else
                            If tmpco.Contains("Y") Then
                                tmptmpcol = tmpco("Y")
                            Else
                                tmptmpcol = New Collection()
                                tmpco.Add(tmptmpcol, "Y")

                            End If
                        End If
                        ' ComponentInfo is one variable reused across iterations; all three
                        ' members are overwritten before each Add.
                        ComponentInfo.AxesNum = nGraphyRec.caption
                        ComponentInfo.pt1 = pt1
                        ComponentInfo.pt2 = pt2

                        tmptmpcol.Add(ComponentInfo)
                        Continue For
                    End If

                Next

                ' A grid whose objects gave no captioned polylines is skipped here, which also
                ' keeps GetDblMbrPath from working on an empty collection.
                If tmpco.Count = 0 Then
                    Continue For
                End If

                ' The new path is replaced by the rectangle GetDblMbrPath returns, and the mbr it
                ' fills is needed by OrderAxesLineNum to place its reference lines through the
                ' centre.
                Dim tmppath As New System.Drawing.Drawing2D.GraphicsPath()
                Dim mbr As New cadLib.mbrDoubleVar
                tmppath = GetDblMbrPath(tmpco, mbr)

                ' Sorting happens before the X/Y checks; a grid lacking either direction is then
                ' skipped and adds no AxesArea.
                OrderAxesLineNum(tmpco, mbr)
                If tmpco.Contains("X") = False Then
                    Continue For
                End If
                If tmpco.Contains("Y") = False Then
                    Continue For
                End If

                ' The output array grows by one with ReDim Preserve, so earlier grids' entries are
                ' kept and the new grid goes at the last index.
                If AxesArea Is Nothing Then
                    ReDim AxesArea(0)
                Else
                    ReDim Preserve AxesArea(AxesArea.Length)
                End If
                Dim tempud() As AxesLineType = Nothing
                Dim templr() As AxesLineType = Nothing
                ' The near-horizontal "X" group becomes UD and the near-vertical "Y" group becomes
                ' LR; both arrays keep the order OrderAxesLineNum gave the collections.
                Call GetLRUDNum(tmpco("X"), tempud)
                Call GetLRUDNum(tmpco("Y"), templr)

                ' Zero-angle grids have no radial lines or arcs, so Angle and Length stay Nothing.
                AxesArea(AxesArea.Length - 1).Angle = Nothing
                AxesArea(AxesArea.Length - 1).AxesType = Me.AxesType
                AxesArea(AxesArea.Length - 1).Length = Nothing
                AxesArea(AxesArea.Length - 1).LR = templr
                AxesArea(AxesArea.Length - 1).UD = tempud
                AxesArea(AxesArea.Length - 1).path = tmppath
            Else
                Dim UD() As AxesLineType = Nothing
                Dim LR() As AxesLineType = Nothing
                Dim AngleCase() As AxesLineType = Nothing
                Dim LengthCase() As AxesArcType = Nothing
                ' For a rotated grid, type 1 splits lines by matching txtAngle+txtEddy (UD) and
                ' txtEddy (LR); any other type is read as radial lines plus concentric arcs.
                If AxesType = 1 Then
                    '线
                    GetUDNum(fids, UD)
                    GetLRNum(fids, LR)

                Else
                    '弧
                    Call GetAL(fids, AngleCase, LengthCase)
                End If

                '获得轴网的路径
                Dim tmppath As New System.Drawing.Drawing2D.GraphicsPath()
                ' The outline shape is chosen by reading axestype from the table again, not from
                ' AxesType; a value other than 1 or 2 leaves the path empty while the entry is
                ' still appended.
                Call GetAxesPathById(AxesTableId(i), UD, LR, AngleCase, LengthCase, tmppath)
                If AxesArea Is Nothing Then
                    ReDim AxesArea(0)
                Else
                    ReDim Preserve AxesArea(AxesArea.Length)
                End If
                AxesArea(AxesArea.Length - 1).Angle = AngleCase
                AxesArea(AxesArea.Length - 1).AxesType = Me.AxesType
                AxesArea(AxesArea.Length - 1).Length = LengthCase
                AxesArea(AxesArea.Length - 1).LR = LR
                AxesArea(AxesArea.Length - 1).UD = UD
                AxesArea(AxesArea.Length - 1).path = tmppath

            End If
        Next
    End Sub
    '初始话轴网的信息，常用变量的值
    Private Sub InitAxesInfo()
        ' Only angle and eddy are cleared; AxesType is left as it was.
        txtAngle = 0
        txtEddy = 0
    End Sub
    '由轴网的ID号得到轴网的路径
    Private Sub GetAxesPathById(ByVal id As Integer, ByVal UD() As AxesLineType, ByVal LR() As AxesLineType, ByVal AngleCase() As AxesLineType, ByVal LengthCase() As AxesArcType, ByRef Path As System.Drawing.Drawing2D.GraphicsPath)
        ' 1 gives the line outline and 2 the arc outline; the 0 returned for a failed query adds
        ' nothing to the path.
        If GetAxesType(id) = 1 Then
            Call GetLinePath(UD, LR, Path)
        ElseIf GetAxesType(id) = 2 Then
            Call GetArcPath(AngleCase, LengthCase, Path)
        End If
    End Sub

    '为线的轴网求出路径
    Private Sub GetLinePath(ByVal UD() As AxesLineType, ByVal LR() As AxesLineType, ByRef path As System.Drawing.Drawing2D.GraphicsPath)
        ' Only UD is used: the outline is the quadrilateral through the endpoints of the first and
        ' last UD lines, so it relies on UD already being sorted.
        If UD Is Nothing Then
            Exit Sub
        End If
        Dim CadPs(4) As cadLib.pointDouble
        Dim Ps() As System.Drawing.Point
        ' The order first.pt2, last.pt2, last.pt1, first.pt1, then back to the start, walks round
        ' the quadrilateral when both lines run the same way from pt1 to pt2.
        CadPs(0) = UD(0).pt2
        CadPs(1) = UD(UD.Length - 1).pt2
        CadPs(2) = UD(UD.Length - 1).pt1
        CadPs(3) = UD(0).pt1
        CadPs(4) = CadPs(0)
        Ps = Nothing
        ' PsDblToPs turns the CAD double points into the System.Drawing.Point array that
        ' AddPolygon takes.
        Call PsDblToPs(CadPs, Ps)
        path.AddPolygon(Ps)
    End Sub
    '为弧的轴网求出路径
    Private Sub GetArcPath(ByVal AngleCase() As AxesLineType, ByVal LengthCase() As AxesArcType, ByRef path As System.Drawing.Drawing2D.GraphicsPath)
        ' Both the radial lines and the arcs are needed; if either is missing the path is left
        ' unchanged.
        If AngleCase Is Nothing Then
            Exit Sub
        End If
        If LengthCase Is Nothing Then
            Exit Sub
        End If
        ' Both arcs use the centre and angular span of the innermost arc; only the radius differs
        ' between the two AddArc calls.
        Dim Center As cadLib.pointDouble = LengthCase(0).Ori
        ''画弧，求出最内侧一圈和最外侧一圈的圆形，
        Dim r As Double
        Dim StartAng As Double = LengthCase(0).StartAng
        Dim EndAng As Double = LengthCase(0).EndAng
        r = LengthCase(0).Radius
        ' AddArc takes the bounding square of the circle: centre (100,100) with r 50 gives x 50, y
        ' 50 and a width and height of 100. The sweep is EndAng − StartAng.
        path.AddArc(CInt(Center.X - r), CInt(Center.Y - r), CSng(r * 2), CSng(r * 2), CSng(StartAng), CSng(EndAng - StartAng))
        ' GetAL sorts LengthCase by ascending radius, so index 0 is the innermost arc and the last
        ' index the outermost.
        r = LengthCase(LengthCase.Length - 1).Radius
        path.AddArc(CInt(Center.X - r), CInt(Center.Y - r), CSng(r * 2), CSng(r * 2), CSng(StartAng), CSng(EndAng - StartAng))
        '求出旋转的最小角度和最大角度线
        '第一个:用第一个数组的第一个和第二个比较，
        Call path.AddLine(PointDblToPoint(AngleCase(0).pt1), PointDblToPoint(AngleCase(0).pt2))
        '另一个用最后一个数组比较
        Call path.AddLine(PointDblToPoint(AngleCase(AngleCase.Length - 1).pt1), PointDblToPoint(AngleCase(AngleCase.Length - 1).pt2))
    End Sub

    '由轴网的ID查类型
    Private Function GetAxesType(ByVal id As Integer) As Integer
        ' Returns 0 when the query fails or finds no row for the id.
        Dim strsql As String = Nothing
        Dim ds As DataSet = Nothing
        strsql = "select axestype from prj_axes where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(strsql, ds, "查询错误！") = False Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        ' The raw column value is returned and converted implicitly to Integer.
        Return ds.Tables(0).Rows(0).Item(0)
    End Function

    '得出表格的ID值        
    Private Sub GetTableID(ByRef ids() As Integer, ByVal PaperId As Integer)
        ' ids is reset to Nothing and stays Nothing when the query fails or the sheet has no grid
        ' rows.
        Dim strsql As String = Nothing
        Dim i As Integer = 0
        Dim ds As DataSet = Nothing

        ids = Nothing
        ' Rows come back in ascending id order, which sets the order in which grids are processed
        ' and appended.
        strsql = "Select Id from prj_axes where pid=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(PaperId)
        If g_db.QueryInterfacePara(strsql, ds, "查询轴网表不成功！") = False Then
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        ' The array is sized to the row count, so ids(i) matches row i.
        ReDim ids(ds.Tables(0).Rows.Count - 1)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            ids(i) = ds.Tables(0).Rows(i).Item("id")
        Next
    End Sub


    '判断轴网存不存在
    Private Function IsExistAxes(ByVal cadobj As CadLib.cadCore, ByVal PaperId As Integer, ByVal AxesID As Integer) As Boolean
        ' The record number is built as PaperId × 100000 + 1, e.g. PaperId 7 gives 700001.
        Dim fno As Integer = PaperId * 100000 + 1
        Dim fids() As Integer = Nothing
        ' Grid objects are those whose field 2 holds the negated grid id, e.g. grid 12 matches
        ' −12.
        cadobj.GetFidsByField(fno, fids, 2, -AxesID)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        Return True
    End Function
    '由ID号得出轴网信息
    Private Sub GetAxesInfoByID(ByVal id As Integer)
        ' Fills txtAngle, txtEddy and AxesType from the grid's row; when the query fails all three
        ' keep their earlier values.
        Dim ds As DataSet = Nothing

        Dim strSql As String = "select axestype, angle,eddy,radius from prj_axes where id=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If g_db.QueryInterfacePara(strSql, ds, "得轴网信息出错！") = False Then
            Return
        End If

        txtAngle = ds.Tables(0).Rows(0).Item("angle")
        txtEddy = ds.Tables(0).Rows(0).Item("eddy")
        AxesType = ds.Tables(0).Rows(0).Item("axestype")
    End Sub
    '得出房间左上中的轴网编号,把共线的数据合到一个数组中
    Private Sub GetLRUDNum(ByVal col As Microsoft.VisualBasic.Collection, ByRef LRUD() As AxesLineType)
        ' Copies the sorted collection into an array in the same order; a Nothing or empty
        ' collection leaves LRUD as Nothing.
        LRUD = Nothing
        If col Is Nothing Then Exit Sub
        Dim tempComponentInfo As New AxesLineType
        Dim pt1 As New cadLib.pointDouble
        Dim pt2 As New cadLib.pointDouble
        Dim tempObj As cadLib.graphicsBlock = Nothing
        For Each tempComponentInfo In col

            If LRUD Is Nothing Then
                ReDim LRUD(0)
            Else
                ReDim Preserve LRUD(LRUD.Length)
            End If
            LRUD(LRUD.Length - 1) = tempComponentInfo
        Next
    End Sub

    ''' <summary>
    ''' Collects the objects whose direction matches txtAngle + txtEddy into UD and then sorts them;
    ''' UD is Nothing when nothing matches.
    ''' </summary>
    Private Sub GetUDNum(ByVal fids() As Integer, ByRef UD() As AxesLineType)
        UD = Nothing
        If fids Is Nothing Then
            Exit Sub
        End If
        Dim angle As Double
        Dim ComponentInfo As New AxesLineType
        ' Worked example: angle 90 and eddy 30 give 120, so UD takes lines at 120 degrees while
        ' GetLRNum takes lines at 30.
        angle = txtAngle + txtEddy
        Dim pt1 As New cadLib.pointDouble
        Dim pt2 As New cadLib.pointDouble
        Dim tempObj As cadLib.graphicsBlock = Nothing
        Dim nGraphyRec As New cadLib.graphyRec
        For i As Integer = 0 To fids.Length - 1
            tempObj = cadObj.GetObjValue(fno, fids(i), nGraphyRec)

            If tempObj Is Nothing Then
                Continue For
            End If
            tempObj.GetBegEndPoint(pt1, pt2)

            ' The match is decided by ComponentMath.IsSameAngle; objects whose direction does not
            ' match are left for GetLRNum or dropped.
            If ComponentMath.IsSameAngle(angle, GetLineAngle(pt1, pt2)) Then
                ComponentInfo.AxesNum = nGraphyRec.caption
                ComponentInfo.pt1 = pt1
                ComponentInfo.pt2 = pt2
                If UD Is Nothing Then
                    ReDim UD(0)
                Else
                    ReDim Preserve UD(UD.Length)
                End If
                UD(UD.Length - 1) = ComponentInfo
            End If
        Next
        '获得的轴网数组排列
        OrderAxesLineNum(UD)
    End Sub

    ''' <summary>
    ''' Same scan as GetUDNum, but the target direction is txtEddy alone.
    ''' </summary>
    Private Sub GetLRNum(ByVal fids() As Integer, ByRef LR() As AxesLineType)
        LR = Nothing
        If fids Is Nothing Then
            Exit Sub
        End If
        Dim angle As Double
        Dim ComponentInfo As New AxesLineType
        angle = txtEddy
        Dim pt1 As New cadLib.pointDouble
        Dim pt2 As New cadLib.pointDouble
        Dim tempObj As cadLib.graphicsBlock = Nothing
        Dim nGraphyRec As New cadLib.graphyRec
        For i As Integer = 0 To fids.Length - 1
            tempObj = cadObj.GetObjValue(fno, fids(i), nGraphyRec)

            If tempObj Is Nothing Then
                Continue For
            End If
            tempObj.GetBegEndPoint(pt1, pt2)

            If ComponentMath.IsSameAngle(angle, GetLineAngle(pt1, pt2)) Then
                ComponentInfo.AxesNum = nGraphyRec.caption
                ComponentInfo.pt1 = pt1
                ComponentInfo.pt2 = pt2
                If LR Is Nothing Then
                    ReDim LR(0)
                Else
                    ReDim Preserve LR(LR.Length)
                End If
                LR(LR.Length - 1) = ComponentInfo
            End If
        Next
        '获得的轴网数组排列
        OrderAxesLineNum(LR)
    End Sub

    '得出圆弧的轴网编号，目前只针对饱和仓
    Private Sub GetAL(ByVal fids() As Integer, ByRef AngleCase() As AxesLineType, ByRef LengthCase() As AxesArcType)
        ' Both outputs are reset first, so callers get Nothing arrays when fids is Nothing or
        ' holds no matching objects.
        AngleCase = Nothing
        LengthCase = Nothing

        If fids Is Nothing Then
            Exit Sub
        End If
        Dim ComponentInfo As New AxesLineType
        Dim ArcInfo As New AxesArcType

        Dim tempObj As cadLib.graphicsBlock = Nothing
        Dim nGraphyRec As New cadLib.graphyRec
        For i As Integer = 0 To fids.Length - 1
            tempObj = cadObj.GetObjValue(fno, fids(i), nGraphyRec)

            If tempObj Is Nothing Then
                Continue For
            End If
            ' Polylines become radial lines in AngleCase, arcs become rings in LengthCase, and
            ' every other object type is ignored.
            If TypeOf (tempObj) Is polyLineBlock Then

                tempObj.GetBegEndPoint(ComponentInfo.pt1, ComponentInfo.pt2)
                ComponentInfo.AxesNum = nGraphyRec.caption

                If AngleCase Is Nothing Then
                    ReDim AngleCase(0)
                Else
                    ReDim Preserve AngleCase(AngleCase.Length)
                End If
                AngleCase(AngleCase.Length - 1) = ComponentInfo
            ElseIf TypeOf (tempObj) Is arcBlock Then
                ArcInfo.AxesNum = nGraphyRec.caption
                ' Centre and radius are derived from the arc's bounding rectangle through
                ' GetOriginPtByMbr and GetRadiusByMbr.
                ArcInfo.Ori = GetOriginPtByMbr(tempObj.dblMbr)
                ArcInfo.Radius = GetRadiusByMbr(tempObj.dblMbr)
                ' The angles are mirrored and swapped: an arc from 30 to 60 is stored as 300 to
                ' 330, so the sweep of 30 is kept.
                ArcInfo.StartAng = 360 - CType(tempObj, arcBlock).EndAng
                ArcInfo.EndAng = 360 - CType(tempObj, arcBlock).StartAng
                If LengthCase Is Nothing Then
                    ReDim LengthCase(0)
                Else
                    ReDim Preserve LengthCase(LengthCase.Length)
                End If
                LengthCase(LengthCase.Length - 1) = ArcInfo
            End If
        Next
        ' Radial lines are sorted by OrderAxesLineNum and arcs by ascending radius; GetArcPath
        ' reads the first and last of each.
        OrderAxesLineNum(AngleCase)
        OrderAxesArcNum(LengthCase)
    End Sub
    '左上右中，保存到collection里的轴网数据排序
    Private Function GetDblMbrPath(ByVal Objcol As Microsoft.VisualBasic.Collection, ByRef mbr As CadLib.MBRDoubleVar) As System.Drawing.Drawing2D.GraphicsPath
        '对于矩形，定出左上右中的轴网数据
        Dim tmplengp As System.Drawing.Drawing2D.GraphicsPath
        ' The bounds start at the opposite extremes so that the first point sets all four values.
        mbr = New cadLib.mbrDoubleVar
        mbr.XMin = Double.MaxValue
        mbr.YMin = Double.MaxValue
        mbr.XMax = Double.MinValue
        mbr.YMax = Double.MinValue

        Dim tmpcol As Collection
        Dim ComponentInfo As AxesLineType

        ' Every point of every sub-collection ("X" and "Y") widens the bounds, so the rectangle
        ' covers the whole grid.
        For Each tmpcol In Objcol
            For Each ComponentInfo In tmpcol
                If mbr.XMin > ComponentInfo.pt1.X Then
                    mbr.XMin = ComponentInfo.pt1.X
                End If
                If mbr.XMin > ComponentInfo.pt2.X Then
                    mbr.XMin = ComponentInfo.pt2.X
                End If

                If mbr.XMax < ComponentInfo.pt1.X Then
                    mbr.XMax = ComponentInfo.pt1.X
                End If
                If mbr.XMax < ComponentInfo.pt2.X Then
                    mbr.XMax = ComponentInfo.pt2.X
                End If

                If mbr.YMin > ComponentInfo.pt1.Y Then
                    mbr.YMin = ComponentInfo.pt1.Y
                End If
                If mbr.YMin > ComponentInfo.pt2.Y Then
                    mbr.YMin = ComponentInfo.pt2.Y
                End If

                If mbr.YMax < ComponentInfo.pt1.Y Then
                    mbr.YMax = ComponentInfo.pt1.Y
                End If
                If mbr.YMax < ComponentInfo.pt2.Y Then
                    mbr.YMax = ComponentInfo.pt2.Y
                End If
            Next
        Next

        ' The rectangle is drawn as four joined lines: the top edge left to right, the right edge
        ' down, the bottom edge right to left, then the left edge up.
        tmplengp = New System.Drawing.Drawing2D.GraphicsPath()
        tmplengp.AddLine(mbr.XMin, mbr.YMax, mbr.XMax, mbr.YMax)

        tmplengp.AddLine(mbr.XMax, mbr.YMax, mbr.XMax, mbr.YMin)
        tmplengp.AddLine(mbr.XMax, mbr.YMin, mbr.XMin, mbr.YMin)
        tmplengp.AddLine(mbr.XMin, mbr.YMin, mbr.XMin, mbr.YMax)

        Return tmplengp
    End Function

    '共线的合并在一起，目前保存到collection不一样
    Public Sub InitAxesObj(ByVal theCadobj As CadLib.cadCore, ByVal PaperId As Integer, ByRef AxesArea() As AxesArea)
        ' Same work as the rotated-grid branch of InitAexs, applied to every grid whatever its
        ' angle, with no zero-angle special case.
        cadObj = theCadobj

        fno = cadObj.GetRealFno(PaperId, 1)
        AxesArea = Nothing

        '得出表格的前ID
        Dim AxesTableId() As Integer = Nothing
        GetTableID(AxesTableId, PaperId)
        If AxesTableId Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To AxesTableId.Length - 1

            If IsExistAxes(cadObj, PaperId, AxesTableId(i)) = False Then
                Continue For
            End If
            InitAxesInfo()
            GetAxesInfoByID(AxesTableId(i))

            Dim fids() As Integer = Nothing
            ' fids may come back Nothing; GetUDNum, GetLRNum and GetAL then return Nothing arrays,
            ' and an entry with an empty path is still appended.
            cadObj.GetFidsByField(fno, fids, 2, -AxesTableId(i))

            Dim UD() As AxesLineType = Nothing
            Dim LR() As AxesLineType = Nothing
            Dim AngleCase() As AxesLineType = Nothing
            Dim LengthCase() As AxesArcType = Nothing
            If AxesType = 1 Then
                '线
                GetUDNum(fids, UD)
                GetLRNum(fids, LR)
            Else
                '弧
                Call GetAL(fids, AngleCase, LengthCase)
            End If

            '获得轴网的路径
            Dim tmppath As New System.Drawing.Drawing2D.GraphicsPath()
            Call GetAxesPathById(AxesTableId(i), UD, LR, AngleCase, LengthCase, tmppath)
            If AxesArea Is Nothing Then
                ReDim AxesArea(0)
            Else
                ReDim Preserve AxesArea(AxesArea.Length)
            End If
            AxesArea(AxesArea.Length - 1).Angle = AngleCase
            AxesArea(AxesArea.Length - 1).AxesType = Me.AxesType
            AxesArea(AxesArea.Length - 1).Length = LengthCase
            AxesArea(AxesArea.Length - 1).LR = LR
            AxesArea(AxesArea.Length - 1).UD = UD
            AxesArea(AxesArea.Length - 1).path = tmppath
        Next
    End Sub

    ''' <summary>
    ''' Same scheme as the four-argument GetAxesNum, but the sides come from GetBoardDirection,
    ''' which treats points within 100 of an axis as lying on it.
    ''' </summary>
    Public Sub GetAxesBoardNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing

        Dim i As Integer = 0
        Dim temp As Integer
        ' The first axis decides the start. If the shape lies wholly on its −1 side, the answer is
        ' that axis plus "外". If the shape straddles it, the start is that axis plus "外" and the
        ' side is treated as 1. Otherwise the start is the axis itself.
        Dim direction As Integer = GetBoardDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If direction = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            Exit Sub
        ElseIf direction = 0 Then
            sAxesNumbegin = AxesLines(0).AxesNum & "外"
            orderstr = 0
            direction = 1
        Else
            sAxesNumbegin = AxesLines(0).AxesNum
            orderstr = 1
        End If
        ' Reached with 1 or 2 only; 2 means the shape lies on the first axis, so that number alone
        ' is returned.
        If direction = 2 Then
            AxesNum = sAxesNumbegin
            Exit Sub
        End If
        '从第二个开始比较
        For i = 1 To AxesLines.Length - 1
            temp = GetBoardDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)

            ' A later axis the shape lies on wins outright, with its 1-based position in orderstr.
            If temp = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If

            ' A product of −1 means the shape lies on the opposite side of this axis, so the range
            ' closes here. A product of 1 means the same side, so the start moves up. A 0
            ' (straddling) changes nothing.
            If direction * temp = -1 Then
                sAxesNumend = AxesLines(i).AxesNum
                AxesNum = sAxesNumbegin & "~" & sAxesNumend
                ' & binds looser than +, so i + 1 is added first: orderstr "2" with i = 2 becomes
                ' "2-3".
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
            If direction * temp = 1 Then
                sAxesNumbegin = AxesLines(i).AxesNum
                orderstr = i + 1
            End If
        Next
        ' No axis closed the range, so the shape runs past the last axis. If the start moved onto
        ' the last axis only that number plus "外" is returned, otherwise start~last plus "外", with
        ' Length + 1 as the end position (e.g. "2-4" for three axes).
        If sAxesNumbegin Is Nothing = False Then
            If sAxesNumbegin = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
            Else
                AxesNum = sAxesNumbegin & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If
            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub

    '根据通过的两点pt1，pt2 判断多值线在边的方位，返回0指两点所在直线横跨看整个多值线，返回-1说明在左或下，返回1说明在右或上，返回2 指多值线在边上
    Private Function GetBoardDirection(ByVal pt1 As cadLib.pointDouble, ByVal pt2 As cadLib.pointDouble, ByVal Ps() As cadLib.pointDouble) As Integer

        Dim i As Integer = 0
        ' Points within 100 of the axis count as on it in the first pass; the side tests below use
        ' the finer margins of 1 and 3.
        Dim DeadValue As Integer = 100
        ' A nearly equal X marks a vertical axis; the same test order is used in both passes, so
        ' the branches line up.
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            '水平的多义线
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).X - pt1.X) >= DeadValue Then
                    Exit For
                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            '垂直的多义线
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y) >= DeadValue Then
                    Exit For
                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > DeadValue Then
                    Exit For
                End If
            Next
        End If

        ' The loop counter ends at Ps.Length only when no point left the band, so 2 means every
        ' point is on the axis; an empty Ps also gives 2.
        If i >= Ps.Length Then
            Return 2
        End If

        Dim direction As Integer = 0
        ' For a vertical axis, points at least 1 to the left give −1 and points at least 1 to the
        ' right give 1; a point on each side returns 0 at once.
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.X - 1 >= Ps(i).X Then
                    If direction = 1 Then
                        Return 0
                    End If
                    direction = -1
                ElseIf pt1.X + 1 <= Ps(i).X Then
                    If direction = -1 Then
                        Return 0
                    End If
                    direction = 1
                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then

            For i = 0 To Ps.Length - 1
                If pt1.Y - 1 >= Ps(i).Y Then
                    If direction = 1 Then
                        Return 0
                    End If
                    direction = -1
                ElseIf pt1.Y + 1 <= Ps(i).Y Then
                    If direction = -1 Then
                        Return 0
                    End If
                    direction = 1
                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                ' For an oblique axis the residual is the point's Y minus the axis Y at that X;
                ' above 3 it counts as side 1, below −3 as side −1, and points within 3 are
                ' ignored.
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > 3 Then
                    If Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X) > 0 Then
                        If direction = -1 Then
                            Return 0
                        End If
                        direction = 1
                    Else
                        If direction = 1 Then
                            Return 0
                        End If
                        direction = -1
                    End If
                End If
            Next
        End If
        ' Can also be 0 when every point left the first-pass band yet fell inside the margins of
        ' this pass.
        Return direction
    End Function

    '根据房间的某一个点，得出点到的最接近的要求线的几何数据及其长度,如果房间没有找到的话，返回长度为最大值
    Public Sub GetOrderLine(ByVal pt As cadLib.pointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByRef minLength As Double, ByRef refid As Integer)

        ' Casts a horizontal probe through pt and finds the nearest polyline or arc crossing to
        ' its left whose distance is at least the incoming minLength. refid receives the object;
        ' minLength is left unchanged when nothing is found.
        Dim obj As cadLib.graphicsBlock = Nothing
        Dim id As Integer = 0

        Dim AxesPt1 As New cadLib.pointDouble
        Dim AxesPt2 As New cadLib.pointDouble
        Dim nMinLength As Double = Double.MaxValue
        AxesPt1 = pt
        AxesPt2 = pt
        ' The probe's second point only sets a horizontal direction; the distances below are
        ' measured purely along X.
        AxesPt2.X = AxesPt2.X + 5000
        Dim nGraphyRec As New cadLib.graphyRec
        ' fids must be non-empty (its Length is read directly), and the fno parameter, not the
        ' field, selects the record.
        For i As Integer = 0 To fids.Length - 1
            id = fids(i)
            obj = cadObj.GetObjValue(fno, id)

            If obj Is Nothing Then
                Continue For
            End If

            Dim tempPt As New cadLib.pointDouble
            Dim leni As Double
            If TypeOf (obj) Is polyLineBlock Then
                ' Only the polyline's first two points define the crossed line; the crossing
                ' counts only if IsBreakLine accepts it.
                tempPt = GetTowLineIntersecPt(CType(obj, cadLib.polyLineBlock).ps(0), CType(obj, cadLib.polyLineBlock).ps(1), AxesPt1, AxesPt2)
                If IsBreakLine(CType(obj, cadLib.polyLineBlock).ps(0), CType(obj, cadLib.polyLineBlock).ps(1), tempPt) = False Then
                    Continue For
                End If


                ' The distance is pt.X − crossing X, so crossings left of pt are positive.
                ' Example: pt.X 1000, crossings at 800 and 300, incoming minLength 0 give 200, and
                ' refid becomes the object crossed at 800.
                If (pt.X - tempPt.X) >= minLength Then
                    If pt.X - tempPt.X < nMinLength Then
                        nMinLength = pt.X - tempPt.X
                        refid = id
                    End If
                End If
            ElseIf TypeOf (obj) Is arcBlock Then
                Dim ps() As cadLib.pointDouble = Nothing
                Dim ori As cadLib.pointDouble = GetOriginPtByMbr(obj.dblMbr)
                Dim radius As Double = GetRadiusByMbr(obj.dblMbr)
                ' The arc angles are mirrored the same way as in GetAL before intersecting.
                Dim StartAng As Double = 360 - CType(obj, cadLib.arcBlock).EndAng
                Dim EndAng As Double = 360 - CType(obj, cadLib.arcBlock).StartAng
                GetArcLineIntersectPt(AxesPt1, AxesPt2, ori, radius, StartAng, EndAng, ps)
                If ps Is Nothing Then
                    Continue For
                End If

                ' Each arc crossing is checked with IsBreakArc and compared just like a polyline
                ' crossing.
                For Each tempPt In ps
                    If IsBreakArc(GetOriginPtByMbr(obj.dblMbr), GetRadiusByMbr(obj.dblMbr), 360 - CType(obj, cadLib.arcBlock).EndAng, 360 - CType(obj, cadLib.arcBlock).StartAng, tempPt) = False Then
                        Continue For
                    End If

                    If pt.X - tempPt.X >= minLength Then
                        If pt.X - tempPt.X < nMinLength Then
                            nMinLength = pt.X - tempPt.X
                            refid = id
                        End If
                    End If
                Next
            End If
        Next

        ' This test only means "not found" if the caller passed refid as 0; the method never
        ' resets refid itself.
        If refid = 0 Then
            Exit Sub
        End If

        nGraphyRec = New cadLib.graphyRec
        Call cadObj.GetRecByfid(fno, refid, nGraphyRec)
        ' For records whose type is not 0, the nearest distance is returned straight away.
        If nGraphyRec.type <> 0 Then
            minLength = nMinLength
            Exit Sub
        End If
        Dim objLine As cadLib.graphicsBlock = cadObj.GetObjValue(fno, refid)
        Dim pt1 As New cadLib.pointDouble
        Dim pt2 As New cadLib.pointDouble
        If objLine Is Nothing Then
            Exit Sub
        End If
        objLine.GetBegEndPoint(pt1, pt2)
        Dim refpt As New cadLib.pointDouble
        ' refpt is the endpoint with the larger Y; on a tie the one with the smaller X, e.g. (0,5)
        ' and (9,5) pick (0,5).
        If pt1.Y > pt2.Y Then
            refpt = pt1
        ElseIf pt1.Y < pt2.Y Then
            refpt = pt2
        Else
            If pt1.X < pt2.X Then
                refpt = pt1
            Else
                refpt = pt2
            End If
        End If
        Dim retpt As cadLib.pointDouble = LayerObjectClass.GetNeedLQPt(cadObj, objLine, fno, refpt, True)

        objLine = cadObj.GetObjValue(fno, refid)
        objLine.GetBegEndPoint(pt1, pt2)
        ' Both outcomes leave refid as found and set minLength to the nearest distance.
        If IsSamePoint(pt1, retpt) Or IsSamePoint(pt2, retpt) Then
            refid = refid
            minLength = nMinLength
            Exit Sub
        Else
            refid = refid
            minLength = nMinLength
            Exit Sub
        End If

    End Sub
    '对查找到的多余下的轴网数据排序
    Private Sub OrderAxesLineNum(ByRef Axeslines() As AxesLineType)
        ' Exchange sort: for each pair i < j the lines swap when ComponentMath.GetDirection
        ' reports line i's start point on side 1 of line j.
        If Axeslines Is Nothing Then Exit Sub
        Dim reflag As Boolean = True
        Dim temp As New AxesLineType
        If Axeslines.Length > 1 Then
            If Math.Abs((Axeslines(0).pt1.X + Axeslines(0).pt2.X) - (Axeslines(1).pt1.X + Axeslines(1).pt2.X)) < 0.1 Then
                reflag = False
            Else
                reflag = True
            End If
            For i As Integer = 0 To Axeslines.Length - 2
                For j As Integer = i + 1 To Axeslines.Length - 1
                    If ComponentMath.GetDirection(Axeslines(j).pt1, Axeslines(j).pt2, Axeslines(i).pt1) = 1 Then
                        temp = Axeslines(i)
                        Axeslines(i) = Axeslines(j)
                        Axeslines(j) = temp
                    End If
                Next
            Next
        End If
    End Sub

    '按照长度排序，长度越小，排序越靠前
    Private Sub OrderAxesArcNum(ByRef AxesArcs() As AxesArcType)
        ' Exchange sort by ascending radius: radii 30, 10, 20 end as 10, 20, 30, so index 0 is the
        ' innermost ring.
        If AxesArcs Is Nothing Then Exit Sub
        Dim temp As New AxesArcType
        For i As Integer = 0 To AxesArcs.Length - 2
            For j As Integer = i + 1 To AxesArcs.Length - 1
                If AxesArcs(i).Radius > AxesArcs(j).Radius Then
                    temp = AxesArcs(i)
                    AxesArcs(i) = AxesArcs(j)
                    AxesArcs(j) = temp
                End If
            Next
        Next
    End Sub
    '对查找到的多余下的轴网数据排序
    Private Sub OrderAxesLineNum(ByRef ObjCol As Microsoft.VisualBasic.Collection, ByVal mbr As CadLib.MBRDoubleVar)
        ' Sorts both sub-collections in place; if either "X" or "Y" is missing nothing is
        ' reordered.
        If ObjCol Is Nothing Or ObjCol.Count = 0 Then Exit Sub
        Dim temp As New AxesLineType

        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble

        Dim tmplineCol As Microsoft.VisualBasic.Collection
        Dim tempArr() As AxesLineType
        If ObjCol.Contains("X") Then
            '排x的坐标
            If ObjCol.Contains("Y") = False Then
                Exit Sub
            End If
            tmplineCol = ObjCol("X")

            ' The reference is a vertical line through the middle of the grid's bounds, long
            ' enough to cross every near-horizontal "X" line.
            pt1.Y = mbr.YMin
            pt2.Y = mbr.YMax
            pt1.X = (mbr.XMax + mbr.XMin) / 2
            pt2.X = (mbr.XMax + mbr.XMin) / 2
            If tmplineCol.Count > 1 Then

                ReDim tempArr(tmplineCol.Count - 1)
                For i As Integer = 1 To tmplineCol.Count
                    tempArr(i - 1) = tmplineCol(i)
                Next

                For i As Integer = 0 To tempArr.Length - 2
                    For j As Integer = i + 1 To tempArr.Length - 1
                        ' With a vertical reference, GetDirection returns 1 when line i crosses
                        ' above line j, so the swap orders lines by ascending crossing Y:
                        ' crossings 300, 100, 200 become 100, 200, 300.
                        If GetDirection(pt1, pt2, tempArr(i).pt1, tempArr(i).pt2, tempArr(j).pt1, tempArr(j).pt2) = 1 Then
                            temp = tempArr(i)
                            tempArr(i) = tempArr(j)
                            tempArr(j) = temp
                        End If
                    Next
                Next

                tmplineCol.Clear()
                For Each temp In tempArr
                    tmplineCol.Add(temp)
                Next
            End If
            ' Keys must be unique in a Collection, so the old entry is removed before the sorted
            ' one is stored under "X" again.
            ObjCol.Remove("X")
            ObjCol.Add(tmplineCol, "X")

            '排y的坐标
            Dim tmpYcol As New Collection
            tmpYcol.Clear()
            tmpYcol = ObjCol("Y")

            ' The reference is now a horizontal line through the middle, so the "Y" lines are
            ' ordered by ascending crossing X, left to right.
            pt1.X = mbr.XMin
            pt2.X = mbr.XMax
            pt1.Y = (mbr.YMax + mbr.YMin) / 2
            pt2.Y = (mbr.YMax + mbr.YMin) / 2
            If tmpYcol.Count > 1 Then

                ReDim tempArr(tmpYcol.Count - 1)
                For i As Integer = 1 To tmpYcol.Count
                    tempArr(i - 1) = tmpYcol(i)
                Next
                For i As Integer = 0 To tempArr.Length - 2
                    For j As Integer = i + 1 To tempArr.Length - 1
                        If GetDirection(pt1, pt2, tempArr(i).pt1, tempArr(i).pt2, tempArr(j).pt1, tempArr(j).pt2) = 1 Then
                            temp = tempArr(i)
                            tempArr(i) = tempArr(j)
                            tempArr(j) = temp
                        End If
                    Next
                Next
                tmpYcol.Clear()
                For Each temp In tempArr
                    tmpYcol.Add(temp)
                Next
            End If
            ObjCol.Remove("Y")
            ObjCol.Add(tmpYcol, "Y")

        End If
    End Sub

    '根据短线段的LineObj，得出两端所在线段的轴网编号，每个长度内包括的轴网连续，则返回包含的轴网号码
    Public Sub GetAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String, ByRef axesLine As AxesLineType)
        ' Same result as the four-argument GetAxesNum, but it also hands back the axis line in the
        ' two cases that end with "外" after a single axis; in other cases axesLine is left as
        ' passed.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing

        Dim i As Integer = 0
        Dim temp As Integer
        ' The first axis sets the start exactly as in GetAxesBoardNum, but the sides come from the
        ' finer three-argument GetDirection.
        Dim direction As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If direction = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            axesLine = AxesLines(0)
            Exit Sub
        ElseIf direction = 0 Then
            sAxesNumbegin = AxesLines(0).AxesNum & "外"
            orderstr = 0
            direction = 1
        Else
            sAxesNumbegin = AxesLines(0).AxesNum
            orderstr = 1
        End If
        If direction = 2 Then
            AxesNum = sAxesNumbegin
            Exit Sub
        End If
        '从第二个开始比较
        For i = 1 To AxesLines.Length - 1
            temp = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)

            If temp = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If

            ' A product of −1 closes the range at this axis; a product of 1 moves the start up; a
            ' straddle (0) is skipped.
            If direction * temp = -1 Then
                sAxesNumend = AxesLines(i).AxesNum
                AxesNum = sAxesNumbegin & "~" & sAxesNumend
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
            If direction * temp = 1 Then
                sAxesNumbegin = AxesLines(i).AxesNum
                orderstr = i + 1
            End If
        Next
        ' The shape runs past the last axis; only when the start landed on that axis is it
        ' returned in axesLine.
        If sAxesNumbegin Is Nothing = False Then
            If sAxesNumbegin = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
                axesLine = AxesLines(AxesLines.Length - 1)
            Else
                AxesNum = sAxesNumbegin & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If
            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub
    '根据短线段的LineObj，得出两端所在线段的轴网编号，每个长度内包括的轴网连续，则返回包含的轴网号码
    Public Sub GetAxesNum1(ByVal AxesLines() As AxesLineType, ByVal Ps() As cadLib.pointDouble, ByVal CenPt As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        ' Variant of GetAxesNum that labels with offsets: GetPtToLine from CenPt to an axis is
        ' truncated to Integer and appended after the axis number.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing

        Dim i As Integer = 0
        Dim temp As Integer
        Dim direction As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If direction = -1 Then
            ' Shape wholly on side −1 of the first axis: the result is that number followed by the
            ' negated distance, e.g. axis "A" at distance 250 gives "A-250".
            Dim sitedistance As Integer = -GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt)
            AxesNum = AxesLines(0).AxesNum & sitedistance
            orderstr = 0
            Exit Sub
        ElseIf direction = 0 Then
            Dim sitedistance As Integer = GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt)
            sAxesNumbegin = AxesLines(0).AxesNum & "-" & sitedistance
            orderstr = 0
            direction = 1
        ElseIf direction = 1 Then
            Dim sitedistance As Integer = GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt)
            AxesNum = AxesLines(0).AxesNum & "+" & sitedistance
            orderstr = 0
        Else
            AxesNum = AxesLines(0).AxesNum
            orderstr = 1
            Exit Sub
        End If

        '从第二个开始比较
        For i = 1 To AxesLines.Length - 1
            temp = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)

            If temp = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If

            If direction * temp = -1 Then
                ' When the range closes, only the last start label (with its "+" offset) is kept;
                ' the closing axis's number is not added.
                If sAxesNumbegin IsNot Nothing Then AxesNum = sAxesNumbegin
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
            If direction * temp = 1 Then
                Dim sitedistance As Integer = GetPtToLine(AxesLines(i).pt1, AxesLines(i).pt2, CenPt)
                sAxesNumbegin = AxesLines(i).AxesNum & "+" & sitedistance
                orderstr = i + 1
            End If
        Next

        ' The start labels here carry a "+" offset, so the equality test against the bare last
        ' axis number decides which of the two labels is built.
        If sAxesNumbegin Is Nothing = False Then
            If sAxesNumbegin = AxesLines(AxesLines.Length - 1).AxesNum Then
                Dim sitedistance As Integer = GetPtToLine(AxesLines(AxesLines.Length - 1).pt1, AxesLines(AxesLines.Length - 1).pt2, CenPt)
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "+" & sitedistance
            Else
                Dim sitedistance As Integer = GetPtToLine(AxesLines(AxesLines.Length - 1).pt1, AxesLines(AxesLines.Length - 1).pt2, CenPt)

                AxesNum = sAxesNumbegin & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "+" & sitedistance
            End If
            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub

    '根据短线段的LineObj，得出两端所在线段的轴网编号，每个长度内包括的轴网连续，则返回包含的轴网号码
    Public Sub GetAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        ' Names the axes a shape's points fall between. Example: sorted axes A, B, C and a shape
        ' right of A and B but left of C give directions 1, 1, −1, so the start moves from "A" to
        ' "B" and the result is "B~C" with orderstr "2-3".
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing

        Dim i As Integer = 0
        Dim temp As Integer
        ' Side −1 of the first axis gives "A外". A straddle gives start "A外" and side 1. Otherwise
        ' the start is "A", at position 1.
        Dim direction As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If direction = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            Exit Sub
        ElseIf direction = 0 Then
            sAxesNumbegin = AxesLines(0).AxesNum & "外"
            orderstr = 0
            direction = 1
        Else
            sAxesNumbegin = AxesLines(0).AxesNum
            orderstr = 1
        End If
        If direction = 2 Then
            AxesNum = sAxesNumbegin
            Exit Sub
        End If
        '从第二个开始比较
        For i = 1 To AxesLines.Length - 1
            temp = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)

            If temp = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If

            If direction * temp = -1 Then
                sAxesNumend = AxesLines(i).AxesNum
                AxesNum = sAxesNumbegin & "~" & sAxesNumend
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
            If direction * temp = 1 Then
                sAxesNumbegin = AxesLines(i).AxesNum
                orderstr = i + 1
            End If
        Next
        ' No axis closed the range: the shape runs past the last axis, so "外" is added after the
        ' last axis number.
        If sAxesNumbegin Is Nothing = False Then
            If sAxesNumbegin = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
            Else
                AxesNum = sAxesNumbegin & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If
            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub

    '得出曲线的房间的轴网编号，根据是否在一个直线上，判断，如果都不在一个直线上，则按角度判断
    Public Sub GetArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal Ps() As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        ' For rings, side −1 means every point is inside the radius and 1 means every point is
        ' outside; the range closes at the first ring whose side is opposite the first ring's.
        AxesNum = Nothing
        If AxesArcs Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing

        Dim i As Integer = 0
        Dim temp As Integer
        ' A first ring that any point lies on (within 1) or that the points straddle gives 0, and
        ' AxesNum stays Nothing.
        Dim direction As Integer = GetDirection(AxesArcs(0).Ori, AxesArcs(0).Radius, Ps)
        If direction = 0 Then
            Exit Sub
        End If
        sAxesNumbegin = AxesArcs(0).AxesNum
        '从第二个开始比较
        For i = 1 To AxesArcs.Length - 1
            temp = GetDirection(AxesArcs(i).Ori, AxesArcs(i).Radius, Ps)

            ' orderstr is built on the caller's value; if no ring lies on the opposite side,
            ' AxesNum stays Nothing, because there is no fallback after the loop.
            If direction * temp = -1 Then
                sAxesNumend = AxesArcs(i).AxesNum
                AxesNum = sAxesNumbegin & "~" & sAxesNumend
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
            If direction * temp = 1 Then
                sAxesNumbegin = AxesArcs(i).AxesNum
                orderstr = i + 1
            End If
        Next
    End Sub

    '得出曲线的房间的轴网编号，根据是否在一个直线上，判断，如果都不在一个直线上，则按角度判断
    Public Sub GetArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As cadLib.pointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If Ps Is Nothing Then Exit Sub
        Dim AngleMin As Double
        Dim AngleMax As Double
        Dim CenPt As New cadLib.pointDouble
        If Math.Abs(GetLineAngle(AxesLines(0).pt1, AxesLines(0).pt2) - GetLineAngle(AxesLines(1).pt2, AxesLines(1).pt1)) < 1 Then
            CenPt.X = CInt((AxesLines(0).pt1.X + AxesLines(1).pt1.X) / 2)
            CenPt.Y = CInt((AxesLines(0).pt1.Y + AxesLines(1).pt1.Y) / 2)
        Else
            CenPt = GetTowLineIntersecPt(AxesLines(0).pt1, AxesLines(0).pt2, AxesLines(1).pt1, AxesLines(1).pt2)
        End If
        ' The shape's span is the smallest and largest angle from its points towards the centre,
        ' compared numerically with no wrap-around at 360.
        AngleMin = GetLineAngle(Ps(0), CenPt)
        AngleMax = AngleMin
        Dim temp As Double = 0
        For i As Integer = 1 To Ps.Length - 1
            temp = GetLineAngle(Ps(i), CenPt)
            If temp < AngleMin Then
                AngleMin = temp
            End If
            If temp > AngleMax Then
                AngleMax = temp
            End If
        Next

        Dim sAxesNumbegin As String = Nothing
        Dim sAxesNumend As String = Nothing
        ' Lines at an angle below the span move the start; the first line above the span closes
        ' the range. If no line lies below the span the result begins with "~".
        For i As Integer = 0 To AxesLines.Length - 1
            temp = GetLineAngle(AxesLines(i).pt2, AxesLines(i).pt1)
            If temp < AngleMin Then
                sAxesNumbegin = AxesLines(i).AxesNum
                orderstr = i + 1
            ElseIf temp > AngleMax Then
                sAxesNumend = AxesLines(i).AxesNum
                AxesNum = sAxesNumbegin & "~" & sAxesNumend
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
        Next

    End Sub

    '根据线判断属于多义线或弧的轴网，如果跨多段，则显示第一段和最后一段，用~
    Public Sub GetLineAreaAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' First tries a direct hit: an axis whose segment intersects the shape and runs the same
        ' way (IsSameDirect) is returned alone. Otherwise it falls back to the side test on the
        ' shape's points.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesLines.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then
                If IsSameDirect(graphy, tmpGraphy) Then
                    AxesNum = AxesLines(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next
        ' GetObjPs turns the shape into sample points for the side test in GetAxesNum.
        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    '根据圆弧判断弧的轴网，如果跨多段，则显示第一段和最后一段，用~
    Public Sub GetLineAreaArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' Arc counterpart: each ring is rebuilt as a CAD arc from its centre, radius and angles,
        ' then tested for intersection and direction before the ring side test is used.
        AxesNum = Nothing
        If AxesArcs Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesArcs.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesArcs(i).Ori, AxesArcs(i).Radius, AxesArcs(i).StartAng, AxesArcs(i).EndAng)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then
                If IsSameDirect(graphy, tmpGraphy) Then
                    AxesNum = AxesArcs(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next
        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesArcs, Ps, AxesNum, orderstr)
    End Sub
    '根据线判断属于多义线或弧的轴网，如果跨多段，则显示第一段和最后一段，用~
    Public Sub GetLineAreaArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' Radial-line counterpart: a direct hit needs intersection and the same direction, and the
        ' fallback compares angles around the grid centre.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesLines.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then
                If IsSameDirect(graphy, tmpGraphy) Then
                    AxesNum = AxesLines(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next

        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub
    '根据线判断属于多义线或弧的轴网，如果跨多段，则显示第一段，用~
    Public Sub GetSamllAreaAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' For small shapes, any intersection with an axis is enough for a direct hit; no direction
        ' match is required.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesLines.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next

        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    '根据圆弧判断弧的轴网，如果跨多段，则显示第一段，用~
    Public Sub GetSmallAreaArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' Small-shape ring version: the first ring the shape intersects is returned without a
        ' direction check.
        AxesNum = Nothing
        If AxesArcs Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesArcs.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesArcs(i).Ori, AxesArcs(i).Radius, AxesArcs(i).StartAng, AxesArcs(i).EndAng)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then
                AxesNum = AxesArcs(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next

        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesArcs, Ps, AxesNum, orderstr)
    End Sub
    '根据圆弧判断弧的轴网，如果跨多段，则显示第一段，用~
    Public Sub GetSmallAreaArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.graphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        ' Small-shape radial-line version: the first intersecting line wins, otherwise the angular
        ' span test decides.
        AxesNum = Nothing
        If AxesLines Is Nothing Then Exit Sub
        If graphy Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To AxesLines.Length - 1
            Dim tmpGraphy As CadLib.graphicsBlock = LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If LayerObjectClass.IsIntersection(tmpGraphy, graphy) Then

                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next

        Dim Ps() As cadLib.pointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    '获得要判断的线在通过的两条线的dirflag方向
    Private Function GetDirection(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal linept3 As CadLib.PointDouble, ByVal linept4 As CadLib.PointDouble) As Integer
        ' Intersects both candidate lines with the reference line and compares the crossings: Y
        ' when the reference is vertical (X difference under 0.1), X otherwise. Returns 1 when the
        ' first crossing is greater and −1 otherwise, equal crossings included.
        Dim refPt1 As CadLib.PointDouble
        Dim refPt2 As CadLib.PointDouble

        refPt1 = GetTowLineIntersecPt(pt1, pt2, linept1, linept2)
        refPt2 = GetTowLineIntersecPt(pt1, pt2, linept3, linept4)

        '判断是横线还是竖线，如果是横线，画一条垂直线，或删除线，如果为竖线，画一条水平线
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            If refPt1.Y > refPt2.Y Then
                Return 1
            Else
                Return -1
            End If
        Else
            If refPt1.X > refPt2.X Then
                Return 1
            Else
                Return -1
            End If
        End If
    End Function


    '根据通过的两点pt1，pt2 判断多值线在边的方位，返回0指两点所在直线横跨看整个多值线，返回-1说明在左或下，返回1说明在右或上，返回2 指多值线在边上
    Private Function GetDirection(ByVal pt1 As cadLib.pointDouble, ByVal pt2 As cadLib.pointDouble, ByVal Ps() As cadLib.pointDouble) As Integer
        ' Same two-pass test as GetBoardDirection, but a point counts as on the axis only within
        ' 1, so shapes near an axis are judged by their true side.
        Dim i As Integer = 0
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            '水平的多义线
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).X - pt1.X) >= 1 Then
                    Exit For
                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            '垂直的多义线
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y) >= 1 Then
                    Exit For
                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > 1 Then
                    Exit For
                End If
            Next
        End If

        If i >= Ps.Length Then
            Return 2
        End If

        Dim direction As Integer = 0
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.X - 1 >= Ps(i).X Then
                    If direction = 1 Then
                        Return 0
                    End If
                    direction = -1
                ElseIf pt1.X + 1 <= Ps(i).X Then
                    If direction = -1 Then
                        Return 0
                    End If
                    direction = 1
                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then

            For i = 0 To Ps.Length - 1
                If pt1.Y - 1 >= Ps(i).Y Then
                    If direction = 1 Then
                        Return 0
                    End If
                    direction = -1
                ElseIf pt1.Y + 1 <= Ps(i).Y Then
                    If direction = -1 Then
                        Return 0
                    End If
                    direction = 1
                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > 3 Then
                    If Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X) > 0 Then
                        If direction = -1 Then
                            Return 0
                        End If
                        direction = 1
                    Else
                        If direction = 1 Then
                            Return 0
                        End If
                        direction = -1
                    End If
                End If
            Next
        End If
        Return direction
    End Function

    '判断圆弧的线的标尺方向 1为上或右，0为相同，-1为下或左
    Private Function GetDirection(ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal ps() As cadLib.PointDouble) As Integer
        ' Any point within 1 of the ring returns 0 at once; points split inside and outside also
        ' return 0; an empty ps returns 0.
        Dim dir As Integer = 0
        For i As Integer = 0 To ps.Length - 1
            If Math.Abs(Radius - CalcDistance(ps(i), Ori)) < 1 Then
                Return 0
            End If
            If Radius > CalcDistance(ps(i), Ori) Then
                If dir = 1 Then
                    Return 0
                End If
                dir = -1
            ElseIf Radius < CalcDistance(ps(i), Ori) Then
                If dir = -1 Then
                    Return 0
                End If
                dir = 1
            End If
        Next

        If dir = 1 Then
            Return 1
        ElseIf dir = -1 Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Produces sample points for the side tests: polyline vertices as they are, and for arcs the
    ''' chord ends plus those ends shifted by the arc's height.
    ''' </summary>
    Private Sub GetObjPs(ByVal obj As cadLib.graphicsBlock, ByRef ps() As cadLib.pointDouble)
        ps = Nothing
        ' ps ends up holding the polyline's own point array; the ReDim before it is replaced.
        If TypeOf (obj) Is polyLineBlock Then
            ReDim ps(CType(obj, polyLineBlock).ps.Length - 1)
            ps = CType(obj, polyLineBlock).ps
        ElseIf TypeOf (obj) Is arcBlock Then
            Dim Angle As Double
            Dim Height As Double
            Dim pt(1) As cadLib.pointDouble
            obj.GetBegEndPoint(pt(0), pt(1))
            ReDim ps(3)
            ps(0) = pt(0)
            ps(1) = pt(1)
            ' The height is the sagitta r − √(r² − (chord/2)²): r 10 and a chord of 12 give 10 − 8
            ' = 2, and both ends are shifted 2 units at the chord angle + 90.
            Height = CalcDistance(ps(0), ps(1)) / 2
            Height = Math.Sqrt(GetRadiusByMbr(obj.dblMbr) * GetRadiusByMbr(obj.dblMbr) - Height * Height)
            Height = GetRadiusByMbr(obj.dblMbr) - Height
            Angle = GetLineAngle(ps(0), ps(1)) + 90
            ps(2) = GetExtendPt(ps(0), Angle, Height)
            ps(3) = GetExtendPt(ps(1), Angle, Height)
        ElseIf TypeOf (obj) Is ellipseBlock Then
            ReDim ps(3)
            Dim tmpPt As cadLib.pointDouble
            tmpPt = GetOriginPtByMbr(obj.dblMbr)
            ' For an ellipse the points are the corners of a square of half-side R around the
            ' bounding-box centre; R is held as an Integer.
            Dim R As Integer = GetRadiusByMbr(obj.dblMbr)
            ps(0).X = tmpPt.X - R
            ps(0).Y = tmpPt.Y + R

            ps(1).X = tmpPt.X - R
            ps(1).Y = tmpPt.Y - R

            ps(2).X = tmpPt.X + R
            ps(2).Y = tmpPt.Y - R

            ps(3).X = tmpPt.X + R
            ps(3).Y = tmpPt.Y + R
        Else
            Dim tmpps() As cadLib.pointDouble
            ' Any other object is handled as a unionBlock: polyline members add their first two
            ' points, and other members add their end points plus the two shifted points; an empty
            ' union leaves ps as Nothing.
            If CType(obj, unionBlock).data.Count = 0 Then
                Exit Sub
            Else

                Dim i As Integer = 0
                Dim Angle As Double
                Dim Height As Double
                For i = 1 To CType(obj, unionBlock).data.Count
                    If TypeOf (CType(obj, unionBlock).data(i)) Is CadLib.polyLineBlock Then
                        If ps Is Nothing Then
                            ReDim ps(1)
                            ps(0) = CType(CType(obj, unionBlock).data(i), CadLib.polyLineBlock).ps(0)
                            ps(1) = CType(CType(obj, unionBlock).data(i), CadLib.polyLineBlock).ps(1)
                        Else
                            ReDim Preserve ps(ps.Length + 1)
                            ps(ps.Length - 2) = CType(CType(obj, unionBlock).data(i), CadLib.polyLineBlock).ps(0)
                            ps(ps.Length - 1) = CType(CType(obj, unionBlock).data(i), CadLib.polyLineBlock).ps(1)
                        End If
                    Else
                        ReDim tmpps(1)
                        Call GetBegEndPt(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock), tmpps(0), tmpps(1))
                        If ps Is Nothing Then
                            ReDim ps(3)
                            ps(0) = tmpps(0)
                            ps(1) = tmpps(1)
                            Height = CalcDistance(ps(0), ps(1)) / 2
                            Height = Math.Sqrt(GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) * GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) - Height * Height)
                            Height = GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) - Height
                            Angle = GetLineAngle(ps(0), ps(1)) + 90
                            ps(2) = GetExtendPt(ps(0), Angle, Height)
                            ps(3) = GetExtendPt(ps(1), Angle, Height)
                        Else
                            ReDim Preserve ps(ps.Length + 3)
                            ps(ps.Length - 4) = tmpps(0)
                            ps(ps.Length - 3) = tmpps(1)

                            Height = CalcDistance(ps(ps.Length - 4), ps(ps.Length - 3)) / 2
                            Height = Math.Sqrt(GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) * GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) - Height * Height)
                            Height = GetRadiusByMbr(CType(CType(obj, unionBlock).data(i), CadLib.graphicsBlock).dblMbr) - Height
                            Angle = GetLineAngle(ps(ps.Length - 4), ps(ps.Length - 3)) + 90
                            ps(ps.Length - 2) = GetExtendPt(ps(ps.Length - 4), Angle, Height)
                            ps(ps.Length - 1) = GetExtendPt(ps(ps.Length - 3), Angle, Height)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
End Class
