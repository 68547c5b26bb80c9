' Manages layers and geometry in a CadCore drawing. It clears and queries layers, splits composite
' layer numbers into a higher and a lower part, tests whether a point lies inside a polyline,
' ellipse or union shape, and turns shapes into GDI+ GraphicsPath objects for those tests.
' Class-name lookups run a parameterised query through the shared g_db object and return layer
' numbers. GetNeedLQPt picks a neighbouring element at a shared endpoint by turning angle and uses
' GetTangentSlope for arcs. PsTransToUnion builds a UnionBlock from a collection of UserPoint
' entries. OldPsExtendNewPs offsets the edges of a union, using the path from UnionTransPath to
' choose which side of each corner to work on.
Option Strict Off
Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System
Imports CadLib
Imports CadLib.MathLib
Imports System.Math

Partial Public Class LayerObjectClass

    ''' <summary>
    ''' Deletes each object on layer fno that GetObjValue resolves; an id whose value comes back
    ''' Nothing is left alone, and a missing or empty id list ends the method at once.
    ''' </summary>
    Public Shared Sub ClearLayer(ByVal fno As Int32, ByVal CadObj As CadCore)
        Dim fids() As Int32 = Nothing
        ' fids starts as Nothing so the checks below can tell a missing list from an empty one,
        ' although both simply end the method.
        CadObj.GetAllObjs(fno, fids)
        If fids Is Nothing Then
            Exit Sub
        ElseIf fids.Length = 0 Then
            Exit Sub
        End If
        Dim graphy As GraphicsBlock
        For i As Int32 = 0 To fids.Length - 1
            graphy = CadObj.GetObjValue(fno, fids(i))
            If graphy Is Nothing Then
                Continue For
            End If
            ' The loop walks the id array taken before any deletion, so removing objects does not
            ' change which ids are visited.
            CadObj.DeleteObject(fno, fids(i))
        Next

    End Sub


    ''' <summary>
    ''' 指定地址库中，是否还有用户数据
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="fno"></param>
    ''' <param name="paperid"></param>
    ''' <param name="cadobj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsReIns(ByVal type As Integer, ByVal fno As Int32, ByVal paperid As Int32, ByVal cadobj As CadCore) As Boolean

        '直接查询缓存
        Dim real_fno As Integer
        ' GetRealFno combines paperid and fno into the layer number the cache is keyed by; the
        ' lookup then asks for ids whose field 2 equals type, and any match gives True while
        ' Nothing or an empty array gives False.
        real_fno = cadobj.GetRealFno(paperid, fno)

        Dim fids() As Integer = Nothing
        cadobj.GetFidsByField(real_fno, fids, 2, type)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 获取点类对象所在的层号
    ''' </summary>
    ''' <param name="className">点类名称</param>
    ''' <returns>返回被查询到的第一个层号，若不存在返回0</returns>
    ''' <remarks></remarks>
    Public Shared Function GetfnoByClassName(ByVal className As String) As Int32
        Dim ds As DataSet = Nothing
        Dim fno As Int32
        ' The query joins class rows to layer rows on b.id = a.pid, filters on typename through
        ' the single ? placeholder and sorts by fno. The first row is therefore the lowest layer
        ' number: rows 7 and 3 come back as 3, 7 and the function returns 3.
        Dim sql As String = "select a.fno " & _
            " from pub_class_fno a ,pub_cpt_class b where b.typename=? and b.id=a.pid order by a.fno"
        ' SqlParameters is shared state on g_db, so it is cleared first; otherwise values left
        ' from an earlier query would be bound ahead of className.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        ' A failed query and an empty result both return 0, so a caller cannot tell either case
        ' from a layer numbered 0.
        If g_db.QueryInterfacePara(sql, ds, "") = False Then
            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        fno = CInt(ds.Tables(0).Rows(0).Item(0))
        Return fno
    End Function

    ''' <summary>
    ''' 获取需要操作的层号
    ''' </summary>
    ''' <param name="className">点类名称</param>
    ''' <param name="fnos">层号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetfnoByClassName(ByVal className As String, ByRef fnos() As Int32) As Boolean
        ' fnos is reset before anything else, so every False return hands the caller Nothing
        ' rather than an array from an earlier call.
        fnos = Nothing
        Dim ds As DataSet = Nothing
        Dim fno As Int32
        Dim sql As String = "select a.fno " & _
           " from pub_class_fno a ,pub_cpt_class b where b.typename=? and b.id=a.pid order by a.fno"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(className)
        If g_db.QueryInterfacePara(sql, ds, "") = False Then
            Return False
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        ' The array is sized to the row count and filled in query order, so it is ascending by
        ' fno; the variable fno serves here only as the row index.
        ReDim fnos(ds.Tables(0).Rows.Count - 1)
        For fno = 0 To ds.Tables(0).Rows.Count - 1
            fnos(fno) = CInt(ds.Tables(0).Rows(fno).Item(0))
        Next
        Return True
    End Function


    ''' <summary>
    ''' 确定点是否在对象内部
    ''' </summary>
    ''' <param name="obj">对象</param>
    ''' <param name="pt">点</param>
    ''' <returns>返回True,在对象内部，False反之</returns>
    ''' <remarks></remarks>
    Public Shared Function IsVisible(ByVal obj As CadLib.GraphicsBlock, ByVal pt As CadLib.PointDouble) As Boolean
        ' Dispatches on runtime type; the CType calls make the compiler pick the typed overloads
        ' below. Any other type, ArcBlock included, is reported as not containing the point.
        If TypeOf obj Is PolyLineBlock Then
            Return IsVisible(CType(obj, CadLib.PolyLineBlock), pt)
        ElseIf TypeOf obj Is EllipseBlock Then
            Return IsVisible(CType(obj, CadLib.EllipseBlock), pt)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Return IsVisible(CType(obj, CadLib.UnionBlock), pt)
        End If
        Return False
    End Function

    ''' <summary>
    ''' 确定点是否在多段线内部
    ''' </summary>
    ''' <param name="polyObj">多段线</param>
    ''' <param name="pt">点</param>
    ''' <returns>返回True,在多段线内部，False反之</returns>
    ''' <remarks></remarks>
    Public Shared Function IsVisible(ByVal polyObj As CadLib.PolyLineBlock, ByVal pt As CadLib.PointDouble) As Boolean
        Dim grapyPath As Drawing2D.GraphicsPath
        grapyPath = New Drawing2D.GraphicsPath
        Dim ps() As Point = Nothing
        ' The double-precision vertices are converted into the Point array AddLines takes.
        ' GraphicsPath.IsVisible tests the filled interior, and for filling an open figure is
        ' treated as closed, so the last vertex joins back to the first.
        PsDblToPs(polyObj.ps, ps)
        grapyPath.AddLines(ps)
        Dim bvalue As Boolean = grapyPath.IsVisible(PointDblToPoint(pt))
        ' The result is saved before Dispose releases the path's GDI+ resources.
        grapyPath.Dispose()
        grapyPath = Nothing
        Return bvalue
    End Function
    ''' <summary>
    '''  确定点是否在联合实体内部
    ''' </summary>
    ''' <param name="union">联合实体</param>
    ''' <param name="pt">点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsVisible(ByVal union As CadLib.UnionBlock, ByVal pt As CadLib.PointDouble) As Boolean
        Dim grapyPath As Drawing2D.GraphicsPath = Nothing
        ' UnionTransPath may leave the path Nothing, which counts as the point being outside.
        UnionTransPath(union, grapyPath)
        If grapyPath Is Nothing Then
            Return False
        End If
        Dim bvalue As Boolean = grapyPath.IsVisible(PointDblToPoint(pt))
        grapyPath.Dispose()
        grapyPath = Nothing
        Return bvalue
    End Function

    ''' <summary>
    ''' 确定点是否在椭圆内部
    ''' </summary>
    ''' <param name="ellip">椭圆</param>
    ''' <param name="pt">点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsVisible(ByVal ellip As CadLib.EllipseBlock, ByVal pt As CadLib.PointDouble) As Boolean
        Dim grapyPath As Drawing2D.GraphicsPath
        grapyPath = New Drawing2D.GraphicsPath
        Dim rect As RectangleF
        rect = New RectangleF
        ' The ellipse is the one inscribed in the object's bounding rectangle; the Double bounds
        ' are narrowed to the Single fields of RectangleF.
        rect.X = ellip.DblMbr.XMin
        rect.Y = ellip.DblMbr.YMin
        rect.Width = ellip.DblMbr.XMax - ellip.DblMbr.XMin
        ' Both extents are used, so the shape is tested as a true ellipse.
        rect.Height = ellip.DblMbr.YMax - ellip.DblMbr.YMin
        grapyPath.AddEllipse(rect)
        Dim bvalue As Boolean = grapyPath.IsVisible(PointDblToPoint(pt))
        grapyPath.Dispose()
        grapyPath = Nothing
        Return bvalue
    End Function
    ''' <summary>
    ''' 获取串联层号
    ''' </summary>
    ''' <param name="fno">主层号</param>
    ''' <param name="Mfno">从层号</param>
    ''' <returns>返回串联层号</returns>
    ''' <remarks></remarks>
    Public Shared Function Swalefno(ByVal fno As Int32, ByVal Mfno As Int32) As Int32
        ' Keeps the part of fno at and above 100000 and replaces the lower part with Mfno.
        ' Example: fno 1200035 and Mfno 12 give 12 * 100000 + 12 = 1200012. The \ operator
        ' truncates toward zero.
        Return (fno \ 100000) * 100000 + Mfno
    End Function
    ''' <summary>
    ''' 获取图幅号
    ''' </summary>
    ''' <param name="fno">图层号</param>
    ''' <returns>返回图幅号</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPaperIdByFno(ByVal fno As Int32) As Int32
        ' Integer division drops the lower five digits: 1200035 gives 12. For negative input it
        ' truncates toward zero, so -1200035 gives -12.
        Return fno \ 100000
    End Function
    ''' <summary>
    ''' 获取逻辑层号
    ''' </summary>
    ''' <param name="fno">层号</param>
    ''' <returns>返回逻辑层号</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFNO(ByVal fno As Int32) As Int32
        ' VB Mod keeps the sign of the dividend, so a negative remainder is shifted up by 100000.
        ' Example: -1200035 Mod 100000 is -35, giving 99965; 1200035 gives 35. A negative multiple
        ' of 100000, such as -200000, gives a remainder of 0 and so returns 100000.
        If fno < 0 Then
            fno = fno Mod 100000
            fno = 100000 + fno
            Return fno
        Else
            Return fno Mod 100000
        End If
    End Function
    ''' <summary>
    ''' 获取指定类型数据串的fid集合
    ''' </summary>
    ''' <param name="cno">图幅id</param>
    ''' <param name="CadObj">Cad实例对象</param>
    ''' <param name="type">指定类型</param>
    ''' <param name="fids">返回的fid集合</param>
    ''' <remarks></remarks>
    Public Shared Sub GetFidsByType(ByVal cno As Int32, ByVal CadObj As CadLib.CadCore, ByVal type As Int32, ByRef fids() As Int32)
        ' Matches are appended to the array the caller passes in; a caller that passes Nothing
        ' gets only this call's matches. A layer with no objects returns with fids untouched.
        Dim tempfid() As Int32 = Nothing
        CadObj.GetAllObjs(cno, tempfid)
        If tempfid Is Nothing OrElse tempfid.Length < 1 Then
            Return
        End If
        Dim rec As CadLib.GraphyRec = New CadLib.GraphyRec()
        For i As Int32 = 0 To tempfid.Length - 1
            CadObj.GetRecByfid(cno, tempfid(i), rec)
            If rec.type = type Then
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ' ReDim Preserve to the current length adds exactly one slot: an array of
                    ' length 3 becomes length 4, and the new id goes into index 3.
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = tempfid(i)

            End If
        Next

    End Sub
    ''' <summary>
    ''' 获取相同点号点的个数
    ''' </summary>
    ''' <param name="CadObj">Cad实例对象</param>
    ''' <param name="graphy">要素指针</param>
    ''' <param name="fno">串联层号</param>
    ''' <param name="cpt">点</param>
    ''' <returns>返回个数</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPtCountByMbr(ByVal CadObj As CadLib.CadCore, ByVal graphy As CadLib.GraphicsBlock, ByVal fno As Int32, ByVal cpt As CadLib.PointDouble) As Int32
        Dim fids() As Int32 = Nothing
        ' Candidates are the ids returned for graphy's bounding rectangle on layer fno, so graphy
        ' itself is counted too if it is among them and ends at cpt. Unions and ellipses are
        ' skipped because only their begin and end points are compared.
        CadObj.GetLayerObj(fno, graphy.DblMbr.XMin, graphy.DblMbr.YMin, graphy.DblMbr.XMax, graphy.DblMbr.YMax, fids, True)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return 0
        End If
        Dim ptcount As Int32 = 0
        ' These two point objects are reused for every candidate; GetBegEndPoint refills them on
        ' each pass.
        Dim tempbegpt As PointDouble = New PointDouble()
        Dim tempendpt As PointDouble = New PointDouble()
        Dim tempgraphy As CadLib.GraphicsBlock = Nothing
        For i As Int32 = 0 To fids.Length - 1
            tempgraphy = CadObj.GetObjValue(fno, fids(i))
            If (tempgraphy Is Nothing) Then
                Continue For
            End If
            If TypeOf (tempgraphy) Is CadLib.UnionBlock Then
                Continue For
            End If
            If TypeOf (tempgraphy) Is CadLib.EllipseBlock Then
                Continue For
            End If
            tempgraphy.GetBegEndPoint(tempbegpt, tempendpt)
            ' ElseIf means an element whose begin and end both lie on cpt, such as a closed line,
            ' adds only one to the count.
            If IsSamePoint(tempbegpt, cpt) Then
                ptcount = ptcount + 1
            ElseIf IsSamePoint(tempendpt, cpt) Then
                ptcount = ptcount + 1
            Else
                Continue For
            End If
        Next
        Return ptcount
    End Function

    ''' <summary>
    ''' 求点在线性要素中需要求匹配的节点
    ''' </summary>
    ''' <param name="CadObj">图幅id</param>
    ''' <param name="graphy">观测线性要素</param>
    ''' <param name="fno">要素层号</param>
    ''' <param name="pt">节点</param>
    ''' <param name="IsS">true是求顺时针其他要素点，False,是逆时针其他要素点</param>
    ''' <returns>返回点坐标</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNeedLQPt(ByVal CadObj As CadLib.CadCore, ByVal graphy As CadLib.GraphicsBlock, ByVal fno As Int32, ByVal pt As CadLib.PointDouble, ByVal IsS As Boolean) As CadLib.PointDouble
        ' Only polylines and arcs are handled; Nothing, or any other type, returns Nothing.
        If graphy Is Nothing Then
            Return Nothing
        End If
        If TypeOf graphy Is CadLib.PolyLineBlock OrElse TypeOf graphy Is CadLib.ArcBlock Then
            Dim fid As Int32 = 0

            Dim bpt As CadLib.PointDouble
            Dim epy As CadLib.PointDouble
            Dim tempbpt As CadLib.PointDouble = New CadLib.PointDouble
            Dim tempept As CadLib.PointDouble = New CadLib.PointDouble
            Dim tempbptsize As Double
            Dim tempeptsize As Double
            Dim tempgraphy As CadLib.GraphicsBlock
            Dim fids() As Int32 = Nothing
            Dim bEndPtNow() As CadLib.PointDouble
            Dim TempAngle As Int32 = 0
            Dim subAngle As Int32 = 0
            bpt = New CadLib.PointDouble
            epy = New CadLib.PointDouble
            ReDim bEndPtNow(1)
            TempAngle = 0
            graphy.GetBegEndPoint(bpt, epy)
            ' Orients graphy so that bEndPtNow(0) is the endpoint at pt and bEndPtNow(1) is the
            ' far end; if the begin point does not match pt, the end point is taken as the shared
            ' one without checking.
            If IsSamePoint(bpt, pt) Then
                bEndPtNow(0) = bpt
                bEndPtNow(1) = epy
            Else
                bEndPtNow(0) = epy
                bEndPtNow(1) = bpt
            End If
            If TypeOf graphy Is CadLib.PolyLineBlock Then
                ' TempAngle is the direction of graphy at pt: for a line, from the far end toward
                ' pt; for an arc, the tangent at pt. Storing it in Int32 rounds it to whole
                ' degrees, and candidates are later compared with = at that precision.
                TempAngle = GetLineAngle(bEndPtNow(1), bEndPtNow(0))
            ElseIf TypeOf graphy Is CadLib.ArcBlock Then
                ' Arc angles reach GetTangentSlope as 360 minus EndAng and 360 minus StartAng, in
                ' that order. The same conversion appears wherever ArcBlock angles feed geometry
                ' in this class, so changing it in one place alone makes the methods disagree.
                TempAngle = GetTangentSlope(bEndPtNow(0), GetOriginPtByMbr(graphy.DblMbr), GetRadiusByMbr(graphy.DblMbr), 360 - CType(graphy, ArcBlock).EndAng, 360 - CType(graphy, ArcBlock).StartAng, (CType(graphy, ArcBlock).EndAng + CType(graphy, ArcBlock).StartAng) / 2)
            End If
            Dim mbr As MBRVar
            mbr = New MBRVar
            ' The search window is the rectangle spanned by pt and graphy's far end; only objects
            ' returned for that rectangle are considered as neighbours.
            GetMbrValue(bEndPtNow, mbr)
            CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
            If fids Is Nothing OrElse fids.Length = 0 Then
                Return Nothing
            End If
            ' bptcount holds the smallest turning angle found so far; Int32.MaxValue means nothing
            ' has matched yet and is checked after the loop.
            Dim bptcount As Int32 = Int32.MaxValue
            Dim bEndPtNext() As CadLib.PointDouble
            ReDim bEndPtNext(1)
            Dim NextAngle As Int32
            For i As Int32 = 0 To fids.Length - 1
                tempgraphy = CadObj.GetObjValue(fno, fids(i))
                If (tempgraphy Is Nothing) Then
                    Continue For
                End If
                ' Each candidate is oriented as graphy was, so bEndPtNext(0) is the end at pt;
                ' candidates touching pt at neither end are skipped.
                tempgraphy.GetBegEndPoint(tempbpt, tempept)
                If IsSamePoint(tempbpt, pt) Then
                    bEndPtNext(0) = tempbpt
                    bEndPtNext(1) = tempept
                ElseIf IsSamePoint(tempept, pt) Then
                    bEndPtNext(0) = tempept
                    bEndPtNext(1) = tempbpt
                Else
                    Continue For
                End If
                If TypeOf tempgraphy Is CadLib.PolyLineBlock Then
                    NextAngle = GetLineAngle(bEndPtNext(1), bEndPtNext(0))
                ElseIf TypeOf tempgraphy Is CadLib.ArcBlock Then
                    NextAngle = GetTangentSlope(bEndPtNext(0), GetOriginPtByMbr(tempgraphy.DblMbr), GetRadiusByMbr(tempgraphy.DblMbr), 360 - CType(tempgraphy, ArcBlock).EndAng, 360 - CType(tempgraphy, ArcBlock).StartAng, (CType(tempgraphy, ArcBlock).StartAng + CType(tempgraphy, ArcBlock).EndAng) / 2)
                Else
                    Continue For
                End If
                ' Skips graphy itself, and any copy of it: same far end and same direction at pt.
                If IsSamePoint(bEndPtNext(1), bEndPtNow(1)) AndAlso NextAngle = TempAngle Then
                    Continue For
                End If
                subAngle = 0
                ' IsS measures the turn from graphy to the candidate one way, otherwise the other
                ' way, wrapped into 0 to 359. Example: TempAngle 30 and NextAngle 300 give 270
                ' when IsS is True and 90 when it is False. The strict < keeps the first candidate
                ' on ties.
                If IsS Then
                    subAngle = NextAngle - TempAngle
                    If subAngle < 0 Then
                        subAngle = subAngle + 360
                    End If
                    If subAngle < bptcount Then
                        bptcount = subAngle
                        fid = fids(i)

                    Else
                        Continue For
                    End If
                Else
                    subAngle = TempAngle - NextAngle
                    If subAngle < 0 Then
                        subAngle = subAngle + 360
                    End If
                    If subAngle < bptcount Then
                        bptcount = subAngle
                        fid = fids(i)

                    Else
                        Continue For
                    End If
                End If
            Next
            If bptcount = Int32.MaxValue Then
                Return Nothing
            End If
            Dim lqPt1 As CadLib.PointDouble
            Dim lqPt2 As CadLib.PointDouble
            ' The chosen fid is read from layers fno + 1 and fno + 2. From each, the begin point
            ' is taken when graphy begins at pt and the end point otherwise; graphy's orientation
            ' decides this, not the chosen candidate's.
            If IsSamePoint(bpt, pt) Then
                tempgraphy = CadObj.GetObjValue(fno + 1, fid)
                tempgraphy.GetBegEndPoint(tempbpt, tempept)
                lqPt1 = tempbpt
                tempgraphy = CadObj.GetObjValue(fno + 2, fid)
                tempgraphy.GetBegEndPoint(tempbpt, tempept)
                lqPt2 = tempbpt
            Else
                tempgraphy = CadObj.GetObjValue(fno + 1, fid)
                tempgraphy.GetBegEndPoint(tempbpt, tempept)
                lqPt1 = tempept
                tempgraphy = CadObj.GetObjValue(fno + 2, fid)
                tempgraphy.GetBegEndPoint(tempbpt, tempept)
                lqPt2 = tempept
            End If
            ' Both points are measured from graphy's far end. Above 180 degrees the farther one is
            ' returned, otherwise the nearer. Example: distances 5 and 8 with a turn of 200 return
            ' lqPt2; with a turn of 90 they return lqPt1. Equal distances return lqPt2 in both
            ' branches.
            tempbptsize = CalcDistance(bEndPtNow(1), lqPt1)
            tempeptsize = CalcDistance(bEndPtNow(1), lqPt2)
            If bptcount > 180 Then
                If tempbptsize > tempeptsize Then
                    Return lqPt1
                Else
                    Return lqPt2
                End If
            Else
                If tempbptsize < tempeptsize Then
                    Return lqPt1
                Else
                    Return lqPt2
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 求弧段端点切线
    ''' </summary>
    ''' <param name="TanPt">端点切点</param>
    ''' <param name="OriginPt">圆心</param>
    ''' <param name="Radius">半径</param>
    ''' <param name="StartAngle">起始角</param>
    ''' <param name="EndAngle">终止角</param>
    ''' <param name="midAngel"></param>
    ''' <returns>返回角度</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTangentSlope(ByVal TanPt As PointDouble, ByVal OriginPt As PointDouble, ByVal Radius As Double, _
    ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal midAngel As Double) As Double

        Dim TempAngle As Double

        ' Starts from the direction of the radius from the centre to TanPt. A tangent is
        ' perpendicular to it, so 90 is subtracted or added below.
        TempAngle = GetLineAngle(OriginPt, TanPt)

        Dim FPt As PointDouble, EPt As PointDouble
        FPt = GetExtendPt(OriginPt, StartAngle, Radius)
        EPt = GetExtendPt(OriginPt, EndAngle, Radius)

        ' Only the point at StartAngle gets -90; any other TanPt gets +90. Example: with the
        ' centre at the origin and TanPt at angle 0 equal to FPt, 0 - 90 = -90, which wraps to
        ' 270.
        If IsSamePoint(TanPt, FPt) Then
            TempAngle = TempAngle - 90
        Else
            TempAngle = TempAngle + 90
        End If



        ' One correction in each direction, so the result stays within 0 to 360 only while
        ' GetLineAngle returns a value within one turn; exactly 360 passes both checks unchanged.
        If TempAngle < 0 Then
            TempAngle = TempAngle + 360
        End If

        If TempAngle > 360 Then
            TempAngle = TempAngle - 360
        End If

        Return TempAngle
    End Function

    ''' <summary>
    ''' 定义生成联合实体
    ''' </summary>
    ''' <param name="CadObj">Cad实例对象</param>
    ''' <param name="ps">链表</param>
    '''<param name="Union">返回透明面</param>
    ''' <remarks></remarks>
    Public Shared Sub PsTransToUnion(ByVal CadObj As CadLib.CadCore, ByVal ps As Collection, ByRef Union As CadLib.UnionBlock)
        ' Union is always replaced with a new block, so a Nothing collection returns an empty
        ' union rather than leaving the caller's old one.
        Union = New CadLib.UnionBlock
        Dim tempgragh As CadLib.GraphicsBlock
        Dim tempps() As CadLib.PointDouble
        tempps = Nothing
        tempgragh = Nothing
        If ps Is Nothing Then
            Exit Sub
        End If
        Dim SPt As PointDouble
        Dim SPtang As Double
        Dim EPt As PointDouble
        Dim EPtAng As Double
        Dim CetPt As PointDouble
        ' The Collection is 1-based, so starting at 2 pairs each entry with the one before it. The
        ' object named by entry n's fno and fid decides the kind of segment: a polyline gives a
        ' straight segment, and any other type gives an arc on that object's circle. Every item
        ' must be a UserPoint for the casts to succeed.
        For n As Int32 = 2 To ps.Count
            tempgragh = CadObj.GetObjValue(CType(ps(n), UserPoint).fno, (CType(ps(n), UserPoint).fid))
            If tempgragh Is Nothing Then
                Continue For
            ElseIf TypeOf (tempgragh) Is PolyLineBlock Then
                Union.data.Add(CType(ConstructGraphy(CType(ps(n - 1), UserPoint).Pt, CType(ps(n), UserPoint).Pt), CadLib.PolyLineBlock))
                If tempps Is Nothing Then
                    ReDim tempps(1)
                Else
                    ' Grows by two slots per segment, from length 2 to 4 and so on, holding both
                    ' endpoints. Shared points are stored twice, which is harmless because tempps
                    ' only feeds the bounding box set after the loop.
                    ReDim Preserve tempps(tempps.Length + 1)
                End If
                tempps(tempps.Length - 2) = CType(ps(n - 1), UserPoint).Pt
                tempps(tempps.Length - 1) = CType(ps(n), UserPoint).Pt
            Else
                SPtang = 0
                EPtAng = 0
                ' Centre and radius come from the source object's bounding rectangle.
                ' GetBegEndPtAngle turns the two collection points into start and end angles, so
                ' the new arc covers only the stretch between them.
                CetPt = GetOriginPtByMbr(tempgragh.DblMbr)
                SPt = CType(ps(n - 1), UserPoint).Pt
                EPt = CType(ps(n), UserPoint).Pt

                GetBegEndPtAngle(SPt, EPt, tempgragh, SPtang, EPtAng)
                Union.data.Add(CType(ConstructGraphy(CetPt, GetRadiusByMbr(tempgragh.DblMbr), SPtang, EPtAng), CadLib.ArcBlock))
                If tempps Is Nothing Then
                    ReDim tempps(1)
                Else
                    ReDim Preserve tempps(tempps.Length + 1)
                End If
                tempps(tempps.Length - 2) = CType(ps(n - 1), UserPoint).Pt
                tempps(tempps.Length - 1) = CType(ps(n), UserPoint).Pt
            End If
        Next
        SetDblMbr(tempps, Union.DblMbr)

    End Sub


    ''' <summary>
    ''' 删除临时层多余要素
    ''' </summary>
    ''' <param name="CadObj">Cad实例对象</param>
    ''' <param name="fnos">逻辑层号</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteTempObj(ByVal CadObj As CadLib.CadCore, ByVal fnos() As Int32)
        If fnos Is Nothing Then
            Exit Sub
        ElseIf fnos.Length = 0 Then
            Exit Sub
        End If
        Dim fids() As Int32 = Nothing
        ' Ids come only from the first layer; each id is then deleted from every layer in fnos.
        ' Example: layers {a, b, c} and ids {5, 9} make six DeleteObject calls.
        CadObj.GetAllObjs(fnos(0), fids)
        If fids Is Nothing Then
            Exit Sub
        End If
        Dim i, j As Int32
        For i = 0 To fids.Length - 1
            For j = 0 To fnos.Length - 1
                CadObj.DeleteObject(fnos(j), fids(i))
            Next
        Next

    End Sub

    ''' <summary>
    ''' 由老透明面向外扩放生成新的透明面
    ''' </summary>
    ''' <param name="OldUnion">老透明面</param>
    ''' <param name="NewUnion">新透明面</param>
    ''' <param name="Length">缩放距离</param>
    ''' <remarks></remarks>
    Public Shared Sub OldPsExtendNewPs(ByVal OldUnion As CadLib.UnionBlock, ByRef NewUnion As CadLib.UnionBlock, ByVal Length As Int32)
        ' NewUnion is Nothing after every early exit, so callers can test it to see whether
        ' anything was built.
        NewUnion = Nothing
        If OldUnion Is Nothing Then
            Exit Sub
        ElseIf OldUnion.data Is Nothing Then
            Exit Sub
        ElseIf OldUnion.data.Count = 0 Then
            Exit Sub
        End If
        Dim Path As Drawing2D.GraphicsPath = Nothing
        ' The old outline becomes a path used only as an inside test for corner bisectors; it is
        ' disposed once all edges are processed.
        UnionTransPath(OldUnion, Path)
        If Path Is Nothing Then
            Exit Sub
        End If

        NewUnion = New CadLib.UnionBlock

        Dim GA As CadLib.GraphicsBlock = Nothing
        Dim GB As CadLib.GraphicsBlock = Nothing
        Dim EndPtA As PointDouble
        EndPtA = New PointDouble
        Dim StartPtA As PointDouble
        StartPtA = New PointDouble
        Dim EndPtB As PointDouble
        EndPtB = New PointDouble
        Dim StartPtB As PointDouble
        StartPtB = New PointDouble
        Dim ValuePtA As New PointDouble
        Dim ValuePtB As New PointDouble

        ' Union data is indexed from 1. Each element GA is compared with every other element GB
        ' sharing an endpoint: a neighbour at GA's start sets ValuePtA, and a neighbour at GA's
        ' end sets ValuePtB, the two ends of the new edge.
        For i As Int32 = 1 To OldUnion.data.Count
            GA = OldUnion.data.Item(i)
            GA.GetBegEndPoint(StartPtA, EndPtA)
            For m As Int32 = 1 To OldUnion.data.Count
                If i = m Then
                    Continue For
                End If
                GB = OldUnion.data.Item(m)
                GB.GetBegEndPoint(StartPtB, EndPtB)
                If IsSamePoint(StartPtB, StartPtA) Or IsSamePoint(EndPtB, StartPtA) Or _
                       IsSamePoint(StartPtB, EndPtA) Or IsSamePoint(EndPtB, EndPtA) Then
                    If (IsSamePoint(StartPtB, StartPtA) Or IsSamePoint(EndPtB, StartPtA)) Then
                        Dim OtherPt As PointDouble = Nothing
                        If TypeOf GA Is PolyLineBlock AndAlso TypeOf GB Is PolyLineBlock Then
                            If IsSamePoint(StartPtB, StartPtA) Then
                                OtherPt = EndPtB
                            Else
                                OtherPt = StartPtB
                            End If
                            ' TowLineAngle is the angle at the shared corner between GA and the
                            ' neighbouring line. The test point sits 100 units from the corner
                            ' along GA's direction turned by half that angle, which is the corner
                            ' bisector.
                            Dim TowLineAngle As Double = GetTowLinesAngle(EndPtA, OtherPt, StartPtA)
                            Dim testPt As PointDouble = Nothing
                            testPt = GetExtendPt(StartPtA, GetLineAngle(EndPtA, StartPtA) + TowLineAngle / 2, 100)
                            ' The offset helper takes the same Length for both lines in both
                            ' calls; whether the bisector point lies inside the old outline only
                            ' swaps the order of the two lines, which decides the side on which
                            ' the corner point is placed.
                            If Path.IsVisible(PointDblToPoint(testPt)) Then
                                GetLineLineIntOutPt(OtherPt, Length, EndPtA, Length, StartPtA, ValuePtA)
                            Else
                                GetLineLineIntOutPt(EndPtA, Length, OtherPt, Length, StartPtA, ValuePtA)
                            End If
                        ElseIf TypeOf GA Is PolyLineBlock AndAlso TypeOf GB Is ArcBlock Then
                            ' For an arc neighbour, the tangent at the shared point gives OtherPt
                            ' 1000 units along it, so the bisector test treats the arc as that
                            ' straight line.
                            Dim CdAngle As Double = GetTangentSlope(StartPtA, GetOriginPtByMbr(GB.DblMbr), GetRadiusByMbr(GB.DblMbr), 360 - CType(GB, ArcBlock).EndAng, 360 - CType(GB, ArcBlock).StartAng, (CType(GB, ArcBlock).EndAng + CType(GB, ArcBlock).StartAng) / 2)
                            OtherPt = GetExtendPt(StartPtA, CdAngle, 1000)

                            Dim TowLineAngle As Double = GetTowLinesAngle(EndPtA, OtherPt, StartPtA)
                            Dim testPt As PointDouble = Nothing
                            testPt = GetExtendPt(StartPtA, GetLineAngle(EndPtA, StartPtA) + TowLineAngle / 2, 100)
                            If Path.IsVisible(PointDblToPoint(testPt)) Then
                                GetArcLineIntOutPt(GetOriginPtByMbr(GB.DblMbr), GetRadiusByMbr(GB.DblMbr), 360 - CType(GB, ArcBlock).EndAng, 360 - CType(GB, ArcBlock).StartAng, Length, EndPtA, Length, StartPtA, ValuePtA)
                            Else
                                GetLineArcIntOutPt(EndPtA, Length, GetOriginPtByMbr(GB.DblMbr), GetRadiusByMbr(GB.DblMbr), 360 - CType(GB, ArcBlock).EndAng, 360 - CType(GB, ArcBlock).StartAng, Length, StartPtA, ValuePtA)
                            End If
                        ElseIf TypeOf GA Is ArcBlock AndAlso TypeOf GB Is PolyLineBlock Then

                        End If
                    Else
                        Dim OtherPt As PointDouble = Nothing
                        If TypeOf GA Is PolyLineBlock AndAlso TypeOf GB Is PolyLineBlock Then
                            If IsSamePoint(StartPtB, EndPtA) Then
                                OtherPt = EndPtB
                            Else
                                OtherPt = StartPtB
                            End If
                            ' The same corner test at GA's end point, with the roles of start and
                            ' end swapped and the result going to ValuePtB.
                            Dim TowLineAngle As Double = GetTowLinesAngle(StartPtA, OtherPt, EndPtA)
                            Dim testPt As PointDouble = Nothing
                            testPt = GetExtendPt(EndPtA, GetLineAngle(StartPtA, EndPtA) + TowLineAngle / 2, 100)
                            If Path.IsVisible(PointDblToPoint(testPt)) Then
                                GetLineLineIntOutPt(OtherPt, Length, StartPtA, Length, EndPtA, ValuePtB)
                            Else
                                GetLineLineIntOutPt(StartPtA, Length, OtherPt, Length, EndPtA, ValuePtB)
                            End If
                        ElseIf TypeOf GA Is PolyLineBlock AndAlso TypeOf GB Is ArcBlock Then

                        ElseIf TypeOf GA Is ArcBlock AndAlso TypeOf GB Is PolyLineBlock Then

                        End If
                    End If
                End If
            Next
            ' A line edge becomes a two-point polyline from ValuePtA to ValuePtB. An arc edge
            ' keeps its angles, and its bounding box is rebuilt as centre plus or minus radius, so
            ' arcs keep their original circle and are not offset.
            If TypeOf GA Is PolyLineBlock Then
                Dim cGra As New CadLib.PolyLineBlock
                ReDim cGra.ps(1)
                cGra.ps(0) = ValuePtA
                cGra.ps(1) = ValuePtB
                NewUnion.data.Add(cGra)
            Else
                Dim Arc As ArcBlock = New ArcBlock
                Arc.StartAng = CType(GA, ArcBlock).StartAng
                Arc.EndAng = CType(GA, ArcBlock).EndAng
                Dim pt As PointDouble = GetOriginPtByMbr(GA.DblMbr)
                Dim Radius As Double = GetRadiusByMbr(GA.DblMbr)
                Arc.DblMbr.XMin = pt.X - Radius
                Arc.DblMbr.YMin = pt.Y - Radius
                Arc.DblMbr.XMax = pt.X + Radius
                Arc.DblMbr.YMax = pt.Y + Radius
                NewUnion.data.Add(CType(Arc, CadLib.GraphicsBlock))
            End If
        Next
        Path.Dispose()
        Path = Nothing


    End Sub


    ''' <summary>
    ''' 要素转换成路径
    ''' </summary>
    ''' <param name="Graphy">要素</param>
    ''' <param name="path">返回路径</param>
    ''' <remarks></remarks>
    Public Shared Sub GraphyTransPath(ByVal Graphy As CadLib.GraphicsBlock, ByRef path As Drawing2D.GraphicsPath)
        ' path is reset first, so Nothing input and every shape type not handled below return
        ' Nothing.
        path = Nothing
        If Graphy Is Nothing Then
            Exit Sub
        ElseIf TypeOf Graphy Is CadLib.PolyLineBlock Then
            LineTransPath(Graphy, path)
        ElseIf TypeOf Graphy Is CadLib.EllipseBlock Then
            ElliTransPath(Graphy, path)
        ElseIf TypeOf Graphy Is CadLib.UnionBlock Then
            UnionTransPath(Graphy, path)
        ElseIf TypeOf Graphy Is CadLib.ArcBlock Then
            Dim EndAngle As Double = 360 - CType(Graphy, CadLib.ArcBlock).EndAng
            Dim StartAngle As Double = 360 - CType(Graphy, CadLib.ArcBlock).StartAng
            ' After the 360-minus conversion only spans over 359 degrees are turned into paths, as
            ' a full circle over the bounding box. Example: StartAng 0 and EndAng 360 give 360 and
            ' 0, a difference of 360, so a circle is drawn; StartAng 10 and EndAng 200 give a
            ' difference of 190 and leave path Nothing.
            If Abs(StartAngle - EndAngle) > 359 Then
                path = New Drawing2D.GraphicsPath
                Dim Rect As RectangleF
                Rect.X = CType(Graphy, CadLib.ArcBlock).DblMbr.XMin
                Rect.Y = CType(Graphy, CadLib.ArcBlock).DblMbr.YMin
                Rect.Width = Graphy.DblMbr.XMax - Graphy.DblMbr.XMin
                Rect.Height = Graphy.DblMbr.YMax - Graphy.DblMbr.YMin
                path.AddArc(Rect, 0, 360)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 线要素转换成路径
    ''' </summary>
    ''' <param name="LineObj">线要素</param>
    ''' <param name="path">返回路径</param>
    ''' <remarks></remarks>
    Public Shared Sub LineTransPath(ByVal LineObj As CadLib.PolyLineBlock, ByRef path As Drawing2D.GraphicsPath)
        ' Only closed polylines, whose first and last points match under IsSamePoint, produce a
        ' path; an open line leaves path Nothing. A path that is returned is owned by the caller.
        path = Nothing
        If LineObj Is Nothing Then
            Exit Sub
        ElseIf IsSamePoint(LineObj.ps(0), LineObj.ps(LineObj.ps.Length - 1)) = False Then
            Exit Sub
        End If
        path = New Drawing2D.GraphicsPath
        Dim iPoints() As Point = Nothing

        PsDblToPs(LineObj.ps, iPoints)
        path.AddLines(iPoints)
    End Sub
    ''' <summary>
    ''' 椭圆要素转换成路径
    ''' </summary>
    ''' <param name="EllipObj">椭圆要素</param>
    ''' <param name="Path">返回路径</param>
    ''' <remarks></remarks>
    Public Shared Sub ElliTransPath(ByVal EllipObj As CadLib.EllipseBlock, ByRef Path As Drawing2D.GraphicsPath)
        ' Reset first so that a Nothing ellipse returns Nothing rather than a path from an earlier
        ' call.
        Path = Nothing
        If EllipObj Is Nothing Then
            Exit Sub
        End If
        Path = New Drawing2D.GraphicsPath
        Dim Rect As RectangleF
        Rect.X = EllipObj.DblMbr.XMin
        Rect.Y = EllipObj.DblMbr.YMin
        Rect.Width = EllipObj.DblMbr.XMax - EllipObj.DblMbr.XMin
        Rect.Height = EllipObj.DblMbr.YMax - EllipObj.DblMbr.YMin
        ' As in the ellipse containment test, both extents are used, so a true ellipse is
        ' produced. The caller owns the path and must dispose it.
        Path.AddArc(Rect, 0, 360)
    End Sub

End Class
