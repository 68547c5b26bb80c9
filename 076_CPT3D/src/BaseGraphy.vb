' Builds three-dimensional display geometry and supporting data for drawing objects fetched
' through PubModule.CadObj. Bounding rectangles of polylines, arcs, ellipses and unions are merged
' into the shared CPT3DClass.AllMbr. Pen and brush colours, parameter sizes and wall or board
' elevations are read from database tables and parameter helpers. Helper routines break polylines
' into two-point segments, which Cad3D.AddCustomOnY extrudes between a bottom and a top height,
' sample arcs into points, and manage flat coordinate arrays. The floorNum and curfloorHeight
' fields must be set before SetCptColor and GetBordInfo, because they feed the cache key and the
' board elevation lookup.
Imports CadLib
Partial Public Class BaseGraphy
    Public Const div As Double = 1000 '量纲为1000

    Public Const digits As Integer = 5 '精度为5

    ''' <summary>
    ''' Combined with fid in SetCptColor to form the Cad3D cache key fid * 1000 + floorNum.
    ''' </summary>
    Public floorNum As Integer '当前楼层编号
    Public floorHeight As Integer '当前楼层高度
    ''' <summary>
    ''' Passed to GetBoardUDheight by GetBordInfo.
    ''' </summary>
    Public curfloorHeight As Integer '当前楼层高度
    ''' <summary>
    ''' Set by SetCptColor with full opacity and handed to Cad3D.SetColor.
    ''' </summary>
    Public curColor As System.Drawing.Color '颜色

    ''' <summary>
    ''' Looks up the object, computes its bounding rectangle according to its type, and folds it
    ''' into the shared CPT3DClass.AllMbr. An object of any other type leaves mbr as a fresh
    ''' all-zero MBRVar, which HebinMbr ignores once AllMbr is non-empty.
    ''' </summary>
    Public Overridable Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        Dim mbr As MBRVar
        Dim obj As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        mbr = New MBRVar
        If TypeOf (obj) Is PolyLineBlock Then
            Func.LayerObjectClass.GetMbrValue(obj, mbr)
        ElseIf TypeOf (obj) Is ArcBlock Then
            GetArcMbr(CType(obj, ArcBlock), mbr)
        ElseIf TypeOf (obj) Is UnionBlock Then
            GetUnionBlockMbr(CType(obj, UnionBlock), mbr)
        ElseIf TypeOf (obj) Is EllipseBlock Then
            Func.LayerObjectClass.GetMbrValue(obj, mbr)
        End If
        HebinMbr(CPT3DClass.AllMbr, mbr)
    End Sub

    '函数说明：清除所有坐标轴数据
    Public Sub CPTClearAxisGraphicsData()
        Cad3D.ClearAxisGraphicsData()
    End Sub

    '函数说明：获取弧形最小外接矩形
    Public Sub GetArcMbr(ByVal obj As ArcBlock, ByRef mbr As MBRVar)
        Dim p1, TempPoint As PointDouble


        '圆弧中点
        Dim angle As Double
        Dim TempPSArray(1) As PointDouble
        Dim originPt As PointDouble
        originPt = Func.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(obj.DblMbr)
        ' The stored angles are mirrored through 360 and swapped, which is the inverse of the
        ' conversion in ArcObj. The two endpoints of the arc are written into TempPSArray(0) and
        ' TempPSArray(1).
        Func.ComponentMath.GetArcTowPs(originPt, radius, 360 - obj.EndAng, 360 - obj.StartAng, TempPSArray)
        ' This is the mean of the two converted angles. For example, StartAng 30 and EndAng 90
        ' give 330 and 270, so angle = (270 + 330) / 2 = 300.
        angle = (360 - obj.EndAng + 360 - obj.StartAng) * 0.5
        TempPoint = Func.ComponentMath.GetExtendPt(p1, angle, radius, originPt)
        ' Preserve keeps the two endpoints. The third slot receives the mid-arc point, and the
        ' rectangle is then taken over these three points.
        ReDim Preserve TempPSArray(2)
        TempPSArray(2) = TempPoint
        Func.LayerObjectClass.GetMbrValue(TempPSArray, mbr)
    End Sub

    '函数说明：获取组合型最小外接矩形
    Public Sub GetUnionBlockMbr(ByVal obj As UnionBlock, ByRef mbr As MBRVar)
        ' When the union has no children, the caller's mbr is returned untouched. Otherwise mbr is
        ' rebuilt from scratch out of the children alone.
        If obj.data Is Nothing Then Exit Sub

        If obj.data.Count = 0 Then Exit Sub

        ' Starting from an all-zero rectangle lets the first HebinMbr call copy the first child's
        ' box as it is.
        mbr = New MBRVar
        Dim tempmbr As New MBRVar

        Dim obj1 As GraphicsBlock
        ' Only polyline, arc and ellipse children contribute. Children of any other type,
        ' including nested unions, are skipped.
        For Each item As Object In obj.data
            obj1 = CType(item, GraphicsBlock)
            If TypeOf (obj1) Is PolyLineBlock Then
                Func.LayerObjectClass.GetMbrValue(obj1, tempmbr)
                HebinMbr(mbr, tempmbr)
            ElseIf TypeOf (obj1) Is ArcBlock Then
                GetArcMbr(CType(obj1, ArcBlock), tempmbr)
                HebinMbr(mbr, tempmbr)
            ElseIf TypeOf (obj1) Is EllipseBlock Then
                Func.LayerObjectClass.GetMbrValue(obj1, tempmbr)
                HebinMbr(mbr, tempmbr)
            End If
        Next

    End Sub


    '函数说明：合并外接矩形
    Public Sub HebinMbr(ByRef mbr As MBRVar, ByVal tempmbr As MBRVar)
        ' An all-zero rectangle counts as empty. An empty accumulator takes tempmbr whole, and an
        ' empty tempmbr changes nothing. Otherwise each side grows outward. For example, (XMin 0,
        ' YMin 0, XMax 10, YMax 5) merged with (-2, 3, 4, 8) gives (-2, 0, 10, 8). A real
        ' rectangle lying exactly at all zeros is treated as empty too.
        If mbr.XMax = 0 And mbr.YMax = 0 And mbr.XMin = 0 And mbr.YMin = 0 Then
            mbr = tempmbr
            Exit Sub
        ElseIf tempmbr.XMax = 0 And tempmbr.YMax = 0 And tempmbr.XMin = 0 And tempmbr.YMin = 0 Then
            Exit Sub
        End If
        If tempmbr.XMax > mbr.XMax Then mbr.XMax = tempmbr.XMax
        If tempmbr.YMax > mbr.YMax Then mbr.YMax = tempmbr.YMax
        If tempmbr.XMin < mbr.XMin Then mbr.XMin = tempmbr.XMin
        If tempmbr.YMin < mbr.YMin Then mbr.YMin = tempmbr.YMin
    End Sub

    '函数说明：设置颜色
    Public Function SetCptColor(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer

        Dim obj As GraphicsBlock = PubModule.CadObj.GetObjValue(fno, fid)
        If obj Is Nothing Then Return True
        ' The fno is mapped through GetFNO before the colour lookup. If the lookup finds no row,
        ' R, G and B keep their initial 0, which gives black.
        GetFnoColorRGB(Func.LayerObjectClass.GetFNO(fno), obj.PenCode, R, G, B)

        Me.curColor = Drawing.Color.FromArgb(255, R, G, B)


        ' The colour is applied before the cache check, so it takes effect whether or not the
        ' entry is already cached.
        PubModule.Cad3D.SetColor(Me.curColor)

        ' The key packs fid and floor together. For example, fid 12 on floor 3 gives 12003, so the
        ' same fid on different floors gets distinct keys while floorNum stays within 0 to 999.
        ' False is returned only after SetFid has registered a key that was not yet cached. A
        ' missing object or an existing cache entry returns True.
        If PubModule.Cad3D.IsCache(fno, fid * 1000 + Me.floorNum) = False Then
            PubModule.Cad3D.SetFid(fno, obj.PenCode, fid * 1000 + floorNum)
            Return False
        End If

        Return True
    End Function

    '函数说明：根据FNO及颜色编号获得相应的RGB值
    Public Sub GetFnoColorRGB(ByVal fno As Integer, ByVal pencode As Integer, ByRef R As Integer, ByRef G As Integer, ByRef B As Integer)
        '查询fno对应的信息，包括颜色
        Dim sql As String = "select * from prj_layer_pen where fno =? and id=?"
        ' The two parameters are added in the same order as the two ? placeholders: fno first,
        ' then the pen id.
        Dim pen_Set As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        g_db.SqlParameters.Add(pencode)
        ' On a failed query or an empty result, R, G and B are left exactly as the caller passed
        ' them. Only the first matching row is used.
        If g_db.QueryInterfacePara(sql, pen_Set, "查询fno颜色出错！") = False Then Exit Sub
        If pen_Set.Tables(0).Rows.Count = 0 Then Exit Sub
        R = pen_Set.Tables(0).Rows(0).Item("pencolorr")
        G = pen_Set.Tables(0).Rows(0).Item("pencolorg")
        B = pen_Set.Tables(0).Rows(0).Item("pencolorb")

        pen_Set.Dispose()
        pen_Set = Nothing
    End Sub


    ''' <summary>
    ''' Mirrors GetFnoColorRGB, but reads the brush foreground colour columns from the brush table.
    ''' </summary>
    Public Sub GetFnoBrushColorRGB(ByVal fno As Integer, ByVal pencode As Integer, ByRef R As Integer, ByRef G As Integer, ByRef B As Integer)
        '查询fno对应的信息，包括颜色
        Dim sql As String = "select * from prj_layer_brush where fno =? and id=?"
        Dim pen_Set As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fno)
        g_db.SqlParameters.Add(pencode)
        If g_db.QueryInterfacePara(sql, pen_Set, "查询fno颜色出错！") = False Then Exit Sub
        If pen_Set.Tables(0).Rows.Count = 0 Then Exit Sub
        R = pen_Set.Tables(0).Rows(0).Item("brushforecolorr")
        G = pen_Set.Tables(0).Rows(0).Item("brushforecolorg")
        B = pen_Set.Tables(0).Rows(0).Item("brushforecolorb")

        pen_Set.Dispose()
        pen_Set = Nothing
    End Sub

    '函数说明：判断传入参数是否为属性修改
    Public Function GetPorperParam(ByVal fno As Integer, ByVal fid As Integer, ByRef IsPoper As Integer, ByVal upHeight1 As String, ByVal upheight2 As String, ByVal downHeight As String) As Boolean
        ' Resolves the record's status to a parameter id, then asks Getlay_cpt_property for the
        ' property-modification flag through IsPoper. The point arguments are throwaway instances.
        ' The height strings are ByVal parameters here, so nothing written to them reaches this
        ' method's caller. Returns False if either lookup fails.
        Dim tempitemid As Integer
        Dim obj As New CadLib.GraphyRec
        PubModule.CadObj.GetRecByfid(fno, fid, obj)

        tempitemid = 0

        Dim style As Integer = 0
        Dim arrows As Integer = 0
        Dim extendtype As Integer = 0
        If Func.LayParamClass.Getlay_cpt_itemIds(obj.status, tempitemid, style, arrows, extendtype) = False Then Return False

        Dim id As Integer = tempitemid


        If Func.LayParamClass.Getlay_cpt_property(id, New PointDouble, upHeight1, New PointDouble, upheight2, downHeight, Nothing, IsPoper) = False Then Return False

        Return True
    End Function

    '函数说明：根据参数ID获得相应的图形参数信息
    Public Sub GetMapInfoById(ByVal pubId As Integer, ByRef size() As Integer)
        ' size is cleared first, so a failed query or an empty result hands the caller Nothing. On
        ' success it holds one entry per row, ordered by id.
        size = Nothing
        Dim g_strSql As String
        Dim mySqlDataAdapter As DataSet
        mySqlDataAdapter = Nothing
        g_strSql = "Select value from pub_cpt_item_param where pid =? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubId)

        If g_db.QueryInterfacePara(g_strSql, mySqlDataAdapter, "查询公共图形参数表不成功！") = False Then Exit Sub
        If mySqlDataAdapter.Tables(0).Rows.Count = 0 Then Exit Sub

        ReDim size(mySqlDataAdapter.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To mySqlDataAdapter.Tables(0).Rows.Count - 1
            ' Each value field is implicitly converted to Integer as it is stored.
            size(i) = mySqlDataAdapter.Tables(0).Rows(i).Item("value")
        Next

        mySqlDataAdapter.Dispose()
        mySqlDataAdapter = Nothing
    End Sub

    '函数说明：求造型对象上下标高、顶部两点
    Public Sub GetWallInfo(ByVal fno As Integer, ByVal fid As Integer, ByVal floorNo As Integer, ByRef Height1 As Double, ByRef Height2 As Double, ByRef height3 As Double, ByRef Ps1 As PointDouble, ByRef Ps2 As PointDouble)

        Dim str1 As String '字符串1
        Dim str2 As String '字符串2
        Dim str3 As String '字符串3
        Dim paramID As Integer '参数ID
        Dim isPoper As Integer '属性修改标志

        Dim obj As New CadLib.GraphyRec
        PubModule.CadObj.GetRecByfid(fno, fid, obj)
        isPoper = 0

        str1 = ""
        str2 = ""
        str3 = ""
        paramID = 0
        Dim style As Integer = 0
        Dim arrows As Integer = 0
        Dim extendtype As Integer = 0
        ' If either parameter lookup fails, the method exits before touching Height1, Height2 or
        ' height3, so they keep the caller's values. Ps1 and Ps2 are passed straight through to
        ' Getlay_cpt_property.
        If Func.LayParamClass.Getlay_cpt_itemIds(obj.status, paramID, style, arrows, extendtype) = False Then Exit Sub

        Dim id As Integer = paramID
        '根据参数ID获取力学属性、上标高1、挑尖始端、上标高2、挑尖末端、下标高
        If Func.LayParamClass.Getlay_cpt_property(id, Ps1, str1, Ps2, str2, str3, Nothing, isPoper) = False Then Exit Sub

        '如果是属性修改
        If isPoper = 1 Then
            ' When the property-modification flag is set, both top elevations come from the
            ' instance's top-elevation property and the bottom from its bottom-elevation property.
            ' This replaces whatever the parameter lookup returned.
            str1 = Func.DBOperationClass.GetInsProperPapram(obj.type, "楼层 顶标高(mm)")
            str2 = str1
            str3 = Func.DBOperationClass.GetInsProperPapram(obj.type, "楼层 底标高(mm)")
        End If

        ' Only the two top elevations accept this keyword, which becomes the height of floor
        ' floorNo. The bottom elevation is not substituted.
        If str1 = "取层高" Then str1 = Func.PaperClass.GetFloorHeight(floorNo)
        If str2 = "取层高" Then str2 = Func.PaperClass.GetFloorHeight(floorNo)
        ' An empty string becomes 0 through implicit conversion to text, so the conversions below
        ' yield 0 rather than failing.
        If str2 = "" Then str2 = 0
        If str1 = "" Then str1 = 0

        If str3 = "" Then str3 = 0

        ' Text that is not numeric falls back to 0. Fractional text is rounded by the Integer
        ' conversion, so "2850.6" becomes 2851.
        Try
            Height1 = CType(str1, Integer) '顶部标高
        Catch ex As Exception
            Height1 = 0
        End Try

        Try
            Height2 = CType(str2, Integer) '顶部标高
        Catch ex As Exception
            Height2 = 0
        End Try

        Try
            height3 = CType(str3, Integer) '底部标高
        Catch ex As Exception
            height3 = 0
        End Try
    End Sub


    '函数说明：获取墙体的宽度
    Protected Function GetWallPly(ByVal wallType As Integer) As Integer
        ' Returns the first size value recorded for the type's public parameter id, or 0 when no
        ' sizes exist.
        Dim ps() As Integer = Nothing
        Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(wallType), ps)

        If ps Is Nothing Then Return 0
        Return ps(0)
    End Function


    '函数说明：获取板的厚度
    Protected Function GetBordPly(ByVal boardtype As Integer) As Integer
        ' Uses the same lookup as GetWallPly: the first size entry of the board type's parameter
        ' set is taken as its thickness.
        Dim ps() As Integer = Nothing
        Func.MemoryProperDataClass.GetMapInfoSize(Func.MemoryProperDataClass.GetPubId(boardtype), ps)

        If ps Is Nothing Then Return 0
        Return ps(0)
    End Function

    '函数说明：根据参数获取板的上下标高,并验证参数的合理性
    Protected Sub GetBordInfo(ByVal fno As Integer, ByVal fid As Integer, ByRef upHeight As Integer)
        ' Delegates to GetBoardUDheight with the shared CadObj and curfloorHeight, so
        ' curfloorHeight must be set beforehand. The result comes back through upHeight.
        Func.MemoryProperDataClass.GetBoardUDheight(CadObj, fno, fid, curfloorHeight, upHeight, 0)
    End Sub

#Region "增加一些辅助函数"
    '函数说明：添加矩形
    Public Sub AddPolyLine3D(ByVal obj As PolyLineBlock, ByVal top As Double, ByVal bottom As Double)
        ' Splits the polyline into consecutive two-point segments and extrudes their union between
        ' bottom and top. For example, 4 points give 3 segments. No segment joins the last point
        ' back to the first unless the point list repeats it. Polylines with fewer than 3 points
        ' are ignored.
        Dim pts() As PointDouble = obj.ps
        Dim objs() As PolyLineBlock = Nothing

        If pts.Length < 3 Then Exit Sub

        For i As Integer = 0 To pts.Length - 2
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ' The array grows by one slot per segment, and the new segment goes into the last
                ' slot.
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = LineObj(pts(i), pts(i + 1))
        Next

        Dim obj2 As New CadLib.UnionBlock
        If objs Is Nothing Then Exit Sub
        For i As Integer = 0 To objs.Length - 1
            obj2.data.Add(objs(i))
        Next
        Cad3D.AddCustomOnY(obj2, top, bottom)
    End Sub

    '函数说明：添加三维点对象
    Public Sub Add3dPts(ByVal pts() As CadLib.PointDouble, ByVal top As Double, ByVal bottom As Double)
        ' Does the same as AddPolyLine3D, but works on a bare point array instead of a polyline
        ' object.
        If pts.Length < 3 Then Exit Sub
        Dim objs() As PolyLineBlock = Nothing

        For i As Integer = 0 To pts.Length - 2
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = LineObj(pts(i), pts(i + 1))
        Next

        Dim obj2 As New CadLib.UnionBlock
        If objs Is Nothing Then Exit Sub
        For i As Integer = 0 To objs.Length - 1
            obj2.data.Add(objs(i))
        Next
        Cad3D.AddCustomOnY(obj2, top, bottom)
    End Sub


    '函数说明：获取一段弧对象
    Public Function ArcObj(ByVal Origin As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As ArcBlock
        ' The angles are mirrored through 360 and swapped, and the rectangle is the full circle's
        ' square. For example, Start 30 and End 90 are stored as StartAng 270 and EndAng 330.
        ' GetArcMbr and GetArcPS undo this to recover 30 and 90.
        Dim obj As New ArcBlock
        obj.StartAng = 360 - EndAngle
        obj.EndAng = 360 - StartAngle
        obj.DblMbr.XMin = Origin.X - Radius
        obj.DblMbr.YMin = Origin.Y - Radius
        obj.DblMbr.XMax = Origin.X + Radius
        obj.DblMbr.YMax = Origin.Y + Radius
        Return obj
    End Function

    '函数说明：设置对象的两个顶点
    Public Function LineObj(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PolyLineBlock
        Dim obj As New PolyLineBlock
        ReDim obj.ps(1)
        obj.ps(0) = pt1
        obj.ps(1) = pt2
        Return obj
    End Function

    ''' <summary>
    ''' Assigning ps replaces the freshly sized array, so obj.ps refers to the caller's array
    ''' itself. A later change to either array is seen by both.
    ''' </summary>
    Public Function LineObj(ByVal ps() As PointDouble) As PolyLineBlock
        Dim obj As New PolyLineBlock
        ReDim obj.ps(ps.Length - 1)
        obj.ps = ps
        Return obj
    End Function

    '函数说明：获取将弧体分为N段，得到多段线的点，目前用于弧体的顶面的门用
    Public Sub GetArcPS(ByVal arc As ArcBlock, ByRef pts() As PointDouble)
        ' Produces 17 points, from the start angle to the end angle in 16 equal steps. For
        ' example, a 90-degree arc is sampled every 5.625 degrees. The stored angles are first
        ' converted back with the same 360 mirror that ArcObj applies.
        pts = Nothing

        Dim oStartAngle, oArcAngle As Double

        '获取起始点和终止点和半径
        Dim originPt As PointDouble
        originPt = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
        Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
        Dim startang As Double = 360 - arc.EndAng
        Dim endang As Double = 360 - arc.StartAng


        oStartAngle = startang
        oArcAngle = Func.ComponentMath.GetArcAngle(startang, endang)

        Dim i As Integer = 0
        Do While i <= 16
            Dim pt As PointDouble = Func.ComponentMath.GetExtendPt(originPt, oStartAngle + oArcAngle * i / 16, radius)
            If pts Is Nothing Then
                ReDim pts(0)
            Else
                ReDim Preserve pts(pts.Length())
            End If
            pts(pts.Length - 1) = pt
            i = i + 1
        Loop

    End Sub

    '函数说明：根据起始点顺时针绘制弧形：目前用于弧体的顶面的门用
    Public Function GetArcPS(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal originpt As PointDouble, ByRef pts() As PointDouble) As Boolean
        pts = Nothing
        Dim oRadius As Double
        Dim oStartAngle, oArcAngle As Double

        '起始点到圆心点的距离及终止点到圆心点的距离相差值大于5返回false
        If (Math.Abs(Func.ComponentMath.CalcDistance(pt1, originpt) - Func.ComponentMath.CalcDistance(pt2, originpt)) < 5) Then
            oRadius = Func.ComponentMath.CalcDistance(pt1, originpt)
        Else
            Return False
        End If

        '求角度
        Dim pt1Angle As Double = Func.ComponentMath.GetLineAngle(pt1, originpt)
        Dim pt2Angle As Double = Func.ComponentMath.GetLineAngle(pt2, originpt)
        Dim startang As Double, endang As Double
        ' The angles are ordered so that sampling always runs from the smaller line angle toward
        ' the larger one, whichever point came first.
        If pt1Angle > pt2Angle Then
            startang = pt2Angle : endang = pt1Angle
        Else
            startang = pt1Angle : endang = pt2Angle
        End If

        oStartAngle = startang
        oArcAngle = Func.ComponentMath.GetArcAngle(startang, endang)

        Dim i As Integer = 0
        Do While i <= 16
            Dim pt As PointDouble = Func.ComponentMath.GetExtendPt(originpt, oStartAngle + oArcAngle * i / 16, oRadius)
            If pts Is Nothing Then
                ReDim pts(0)
            Else
                ReDim Preserve pts(pts.Length())
            End If
            pts(pts.Length - 1) = pt
            i = i + 1
        Loop

        Return True
    End Function

    '函数说明：获取有序点
    Public Sub GetOrderPs(ByRef ps() As Double, ByVal id As Integer, ByVal order As Boolean)
        ' ps is a flat list of coordinate triples. Nothing happens for an empty list or a length
        ' that is not a multiple of 3.
        If ps Is Nothing Then Exit Sub
        If ps.Length = 0 Then Exit Sub
        If ps.Length Mod 3 <> 0 Then Exit Sub

        '获取点数组
        Dim pts(ps.Length / 3 - 1) As CadLib.PointDouble
        ' id chooses the two coordinates that form the plan: id 0 uses the 2nd and 3rd, id 1 uses
        ' the 1st and 3rd, and any other value uses the 1st and 2nd. With triples from Setps, id 1
        ' skips the height.
        If id = 0 Then
            For i As Integer = 0 To pts.Length - 1
                pts(i).X = ps(i * 3 + 1)
                pts(i).Y = ps(i * 3 + 2)
            Next
        ElseIf id = 1 Then
            For i As Integer = 0 To pts.Length - 1
                pts(i).X = ps(i * 3)
                pts(i).Y = ps(i * 3 + 2)
            Next
        Else
            For i As Integer = 0 To pts.Length - 1
                pts(i).X = ps(i * 3)
                pts(i).Y = ps(i * 3 + 1)
            Next
        End If


        ' If the winding of the projected points already matches order, ps is left untouched.
        ' Otherwise whole triples are reversed in place.
        If MathClass.GetPtsDirect(pts) = order Then Exit Sub

        Dim tempValue As Double
        ' The rounded bound covers every pair. With 4 points it swaps 0 with 3 and 1 with 2. With
        ' 5 points, 1.5 rounds to 2, so the pairs are 0 with 4, 1 with 3, and 2 with itself,
        ' leaving the middle triple unchanged. With 3 points, 0.5 rounds to 0, so only 0 and 2 are
        ' swapped.
        For i As Integer = 0 To pts.Length / 2 - 1
            tempValue = ps(i * 3)
            ps(i * 3) = ps(ps.Length - 3 * (i + 1))
            ps(ps.Length - 3 * (i + 1)) = tempValue

            tempValue = ps(i * 3 + 1)
            ps(i * 3 + 1) = ps(ps.Length - 3 * (i + 1) + 1)
            ps(ps.Length - 3 * (i + 1) + 1) = tempValue

            tempValue = ps(i * 3 + 2)
            ps(i * 3 + 2) = ps(ps.Length - 3 * (i + 1) + 2)
            ps(ps.Length - 3 * (i + 1) + 2) = tempValue
        Next

    End Sub

    '函数说明：增加点数组
    Public Sub AddPs(ByRef sets As Collection, ByRef ps As PointDouble(), ByVal direct As Boolean)
        ' Appends each point as two separate entries, X and then Y, in forward or reverse order.
        If direct Then
            For i As Integer = 0 To ps.Length - 1
                sets.Add(ps(i).X)
                sets.Add(ps(i).Y)
            Next
        Else
            For i As Integer = ps.Length - 1 To 0 Step -1
                sets.Add(ps(i).X)
                sets.Add(ps(i).Y)
            Next
        End If
    End Sub

    '函数说明：增加点数组
    Public Sub AddPs(ByRef sets As Collection, ByRef obj As ArcBlock, ByVal direct As Boolean)
        ' Walks the arc's stored angles, without the 360 mirror, in 10-degree steps on the ellipse
        ' in DblMbr. The exact final angle is then appended. For example, direct with StartAng 0
        ' and EndAng 25 adds points at 0, 10, 20 and 25. The step sign comes from comparing the
        ' two angles, so the walk never wraps past 360.
        Dim angle As Double
        Dim pt As PointDouble
        Dim ang As Double = 10
        If direct Then
            angle = obj.StartAng
            If obj.StartAng > obj.EndAng Then
                ang = -ang
                Do While angle > obj.EndAng
                    pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, angle)
                    sets.Add(pt.X)
                    sets.Add(pt.Y)
                    angle += ang
                Loop

            Else
                Do While angle < obj.EndAng
                    pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, angle)
                    sets.Add(pt.X)
                    sets.Add(pt.Y)
                    angle += ang
                Loop
            End If
            pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, obj.EndAng)
            sets.Add(pt.X)
            sets.Add(pt.Y)
        Else
            ' The reverse direction runs from EndAng back toward StartAng and finishes exactly on
            ' StartAng.
            angle = obj.EndAng
            If obj.StartAng < obj.EndAng Then
                '计算坐标点
                ang = -ang
                Do While angle > obj.StartAng
                    pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, angle)
                    sets.Add(pt.X)
                    sets.Add(pt.Y)
                    angle += ang
                Loop
            Else
                '计算坐标点
                Do While angle < obj.StartAng
                    pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, angle)
                    sets.Add(pt.X)
                    sets.Add(pt.Y)
                    angle += ang
                Loop
            End If
            pt = MathClass.GetEllipseAnglePTDbl(obj.DblMbr, obj.StartAng)
            sets.Add(pt.X)
            sets.Add(pt.Y)
        End If
    End Sub

    '函数说明：设置高程的点
    Public Sub Setps(ByVal pt As PointDouble, ByRef ps() As Double, ByVal height As Integer)
        ' Appends one triple laid out as X, height, Y. The elevation sits in the middle slot,
        ' which is why GetOrderPs with id 1 reads the 1st and 3rd values as the plan.
        If ps Is Nothing Then
            ReDim ps(2)
        Else
            ReDim Preserve ps(ps.Length + 2)
        End If
        ps(ps.Length - 3) = pt.X
        ps(ps.Length - 2) = height
        ps(ps.Length - 1) = pt.Y
    End Sub

    ''' <summary>
    ''' Builds the same segment union as AddPolyLine3D and returns it instead of extruding it.
    ''' unionobj is always replaced by a new union, which stays empty when there are fewer than 3
    ''' points.
    ''' </summary>
    Public Sub PolyToUnion(ByVal obj As PolyLineBlock, ByRef unionobj As UnionBlock)
        unionobj = New UnionBlock
        Dim pts() As PointDouble = obj.ps
        Dim objs() As PolyLineBlock = Nothing

        If pts.Length < 3 Then Exit Sub

        For i As Integer = 0 To pts.Length - 2
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = LineObj(pts(i), pts(i + 1))
        Next


        If objs Is Nothing Then Exit Sub
        For i As Integer = 0 To objs.Length - 1
            unionobj.data.Add(objs(i))
        Next

    End Sub

    ''' <summary>
    ''' Does the same as PolyToUnion, but starts from a bare point array.
    ''' </summary>
    Public Sub lineToUnion(ByVal ps() As CadLib.PointDouble, ByRef unionobj As UnionBlock)
        unionobj = New UnionBlock
        Dim objs() As PolyLineBlock = Nothing

        If ps.Length < 3 Then Exit Sub
        For i As Integer = 0 To ps.Length - 2
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            objs(objs.Length - 1) = LineObj(ps(i), ps(i + 1))
        Next

        If objs Is Nothing Then Exit Sub
        For i As Integer = 0 To objs.Length - 1
            unionobj.data.Add(objs(i))
        Next
    End Sub

#End Region

End Class
