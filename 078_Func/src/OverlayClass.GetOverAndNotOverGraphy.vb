' Computes overlay results between two area shapes by cutting each shape's boundary against the
' other and rebuilding closed regions from the pieces. Each routine turns the shape being tested
' against into a GraphicsPath and gets bounding rectangles from GetMbrByAreaObj. It then asks
' GetOverLineArc or GetNotOverLineArc for the polyline and arc pieces on one side of that path.
' The region routines draw those pieces on a scratch layer numbered by CadObj.GetRealFno, let
' CloseClass trace the closed loops there, and turn each loop into a UnionBlock. They then delete
' the layer again while holding CadObj.threadLock. Most remaining routines only merge line and arc
' results into one GraphicsBlock array, lines first, or clear a layer's objects.
Imports System.Drawing.Drawing2D
Imports CadLib
Imports SqlDB

Partial Public Class OverlayClass
    ''' <summary>
    ''' 获取相交时的交错图形
    ''' 注意：相交只能是两个面相交，其他形式不能交错
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="Obj1"></param>
    ''' <param name="Obj2"></param>
    ''' <param name="UnionObjs"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetOverGraphy1(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                                     ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
        ' UnionObjs is reset first, so every early exit below hands the caller Nothing rather than
        ' whatever array was passed in.
        UnionObjs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub

        '将圆转为1/2弧段组成的面
        If TypeOf (Obj1) Is EllipseBlock Then
            ' An ellipse is replaced by a UnionBlock of two arcs, 0 to 180 and 180 to 360, built
            ' from the centre and radius derived from its bounding rectangle, so the later steps
            ' work on arcs instead of an EllipseBlock.
            Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            Dim arcs(1) As ArcBlock
            arcs(0) = LayerObjectClass.ConstructGraphy(pt, r, 0, 180)
            arcs(1) = LayerObjectClass.ConstructGraphy(pt, r, 180, 360)
            Obj1 = LayerObjectClass.ConstructGraphy(Nothing, arcs)
        End If
        ' Same conversion for Obj2; after these two blocks neither argument is an EllipseBlock.
        If TypeOf (Obj2) Is EllipseBlock Then
            Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
            Dim r As Double = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
            Dim arcs(1) As ArcBlock
            arcs(0) = LayerObjectClass.ConstructGraphy(pt, r, 0, 180)
            arcs(1) = LayerObjectClass.ConstructGraphy(pt, r, 180, 360)
            Obj2 = LayerObjectClass.ConstructGraphy(Nothing, arcs)
        End If
        '求出两个面域相交后的部分，即过河
        Dim p1 As GraphicsPath = Nothing
        ' Each shape needs a path because the other shape's pieces are tested against it; if
        ' either conversion gives Nothing, the routine stops with UnionObjs still Nothing.
        LayerObjectClass.GraphyTransPath(Obj1, p1)
        If p1 Is Nothing Then Exit Sub
        Dim p2 As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p2)
        If p2 Is Nothing Then Exit Sub

        '将Obj1在Obj2中的部分求出来
        Dim OverLines1() As PolyLineBlock = Nothing
        Dim OverLines2() As PolyLineBlock = Nothing
        Dim OverArcs1() As ArcBlock = Nothing
        Dim OverArcs2() As ArcBlock = Nothing
        Dim MBRArray1 As Collection = Nothing
        ' GetMbrByAreaObj returns the overall rectangle and fills a Collection, and both are
        ' passed to GetOverLineArc together with the other shape's pair.
        Dim mbr1 As MBRDoubleVar = GetMbrByAreaObj(Obj1, MBRArray1)
        Dim MBRArray2 As Collection = Nothing
        Dim mbr2 As MBRDoubleVar = GetMbrByAreaObj(Obj2, MBRArray2)
        ' With the flag True this call yields Obj1's lines and arcs lying in p2; the next call
        ' swaps the roles to get Obj2's pieces in p1. The four arrays together make up the
        ' boundary of the shared area.
        GetOverLineArc(Obj1, mbr1, MBRArray1, Obj2, mbr2, MBRArray2, p2, OverLines1, OverArcs1, True)
        '将Obj2在Obj1中的部分求出来
        GetOverLineArc(Obj2, mbr2, MBRArray2, Obj1, mbr1, MBRArray1, p1, OverLines2, OverArcs2, True)

        '释放内存
        p1.Dispose()
        p1 = Nothing
        p2.Dispose()
        p2 = Nothing
        ' When no piece of either boundary lies in the other shape, the shapes are either apart or
        ' one holds the other whole. The cheap rectangle test runs first, and IsFullContain then
        ' confirms it.
        If OverLines1 Is Nothing AndAlso OverLines2 Is Nothing AndAlso _
            OverArcs1 Is Nothing AndAlso OverArcs2 Is Nothing Then
            ' When Obj2 holds Obj1, the overlap is Obj1 itself, returned as a one-element array.
            ' If neither rectangle holds the other, UnionObjs stays Nothing.
            If mbr2.FullContain(mbr1) Then
                '如果小面Mbr包含于大面中，一定是孔洞的部分，那么取大面即为目标面
                If LayerObjectClass.IsFullContain(Obj2, Obj1) Then
                    If TypeOf (Obj1) Is UnionBlock Then
                        ReDim UnionObjs(0)
                        UnionObjs(0) = Obj1
                    ElseIf TypeOf (Obj1) Is EllipseBlock Then
                        Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim arc1 As ArcBlock = LayerObjectClass.ConstructGraphy(pt, r, 0, 180)
                        Dim arc2 As ArcBlock = LayerObjectClass.ConstructGraphy(pt, r, 180, 360)
                        Dim arcs(1) As ArcBlock
                        arcs(0) = arc1
                        arcs(1) = arc2
                        Dim Union1 As UnionBlock = LayerObjectClass.ConstructGraphy(Nothing, arcs)
                        ReDim UnionObjs(0)
                        UnionObjs(0) = Union1
                    Else
                        ' A plain polyline becomes a union of its consecutive segments: n points
                        ' give n-1 segments, so a closed square stored as 5 points yields 4
                        ' segments at indices 0 to 3.
                        Dim tmplines(CType(Obj1, PolyLineBlock).ps.Length - 2) As PolyLineBlock
                        Dim i As Integer
                        For i = 0 To (CType(Obj1, PolyLineBlock).ps.Length - 2)
                            tmplines(i) = LayerObjectClass.ConstructGraphy(CType(Obj1, PolyLineBlock).ps(i), CType(Obj1, PolyLineBlock).ps(i + 1))
                        Next
                        Dim UnionObj As UnionBlock = LayerObjectClass.ConstructGraphy(tmplines, Nothing)
                        ' If the union cannot be built, the routine exits with UnionObjs still
                        ' Nothing.
                        If UnionObj Is Nothing Then Exit Sub
                        ReDim UnionObjs(0)
                        UnionObjs(0) = UnionObj
                    End If
                End If
            ElseIf mbr1.FullContain(mbr2) Then
                '如果小面Mbr包含于大面中，一定是孔洞的部分，那么取大面即为目标面
                If LayerObjectClass.IsFullContain(Obj1, Obj2) Then
                    ' Mirror case: Obj1 holds Obj2, so the result is built from Obj2.
                    If TypeOf (Obj2) Is UnionBlock Then
                        ReDim UnionObjs(0)
                        UnionObjs(0) = Obj2
                    ElseIf TypeOf (Obj2) Is EllipseBlock Then
                        Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
                        Dim arc1 As ArcBlock = LayerObjectClass.ConstructGraphy(pt, r, 0, 180)
                        Dim arc2 As ArcBlock = LayerObjectClass.ConstructGraphy(pt, r, 180, 360)
                        Dim arcs((2 - 1)) As ArcBlock
                        arcs(0) = arc1
                        arcs(1) = arc2
                        Dim Union1 As UnionBlock = LayerObjectClass.ConstructGraphy(Nothing, arcs)
                        ReDim UnionObjs(0)
                        UnionObjs(0) = Union1
                    Else
                        Dim tmplines(CType(Obj2, PolyLineBlock).ps.Length - 1) As PolyLineBlock
                        Dim i As Integer
                        For i = 0 To (CType(Obj2, PolyLineBlock).ps.Length - 2)
                            tmplines(i) = LayerObjectClass.ConstructGraphy(CType(Obj2, PolyLineBlock).ps(i), CType(Obj2, PolyLineBlock).ps(i + 1))
                        Next
                        Dim UnionObj As UnionBlock = LayerObjectClass.ConstructGraphy(tmplines, Nothing)
                        If UnionObj Is Nothing Then Exit Sub
                        ReDim UnionObjs(0)
                        UnionObjs(0) = LayerObjectClass.ConstructGraphy(tmplines, Nothing)
                    End If
                End If
            End If
            ' Nothing has been drawn on this path, so there is no scratch layer to remove.
            Exit Sub
        End If

        '切线工具一定是相交时最大的那个面，所以Obj1应在Obj2里面
        Dim fno As Integer = CadObj.GetRealFno(1, 99)
        Call CadObj.DelLayer(fno)
        Dim datapub As New GirderBreakClass
        datapub.fno = fno
        ' UpdataPrj_Layer_set is called again after the final DelLayer, so the layer settings are
        ' refreshed both after creation and after removal.
        Call datapub.UpdataPrj_Layer_set()
        Dim aa As String = g_db.m_cn.ConnectionString
        ' The folder for InitLayer is cut from the database connection string: the text after the
        ' first '=' up to the last '\', with '\' added back, so "Data Source=C:\proj\db.mdb" gives
        ' "C:\proj\". If there is no '\' after the '=', the computed length is negative and
        ' Substring throws.
        aa = aa.Substring(aa.IndexOf("="c) + 1, aa.LastIndexOf("\"c) - aa.IndexOf("="c) - 1) & "\"
        Call datapub.InitLayer(CadObj, "临时图层", aa)
        ' All four piece arrays, lines and arcs of both shapes, go onto the one layer, so the loop
        ' search sees them as a single network.
        Call datapub.DrawObj(CadObj, fno, OverLines1, OverArcs1, OverLines2, OverArcs2)

        '对过河线的立交进行切割，然后将过河线作为目标面，进行切割
        Dim pCloses As New CloseClass
        Dim CloseArray() As Collection = Nothing
        ' CalParamNotCheck prepares the layer before GetAllClose returns each closed loop as a
        ' Collection; GetNotOverGraphy uses CalParam at this step instead.
        Call pCloses.CalParamNotCheck(CadObj, fno)
        Call pCloses.GetAllClose(CadObj, fno, CloseArray)
        If Not CloseArray Is Nothing Then
            Dim i As Integer
            For i = 0 To CloseArray.Length - 1
                Dim tmpUnion As UnionBlock = Nothing
                ' Each loop becomes one UnionBlock appended with ReDim Preserve, so the result
                ' length equals the number of loops found.
                Call pCloses.UnionPsToUnion(CadObj, CloseArray(i), tmpUnion)
                If UnionObjs Is Nothing Then
                    ReDim UnionObjs(0)
                Else
                    ReDim Preserve UnionObjs(UnionObjs.Length)
                End If
                UnionObjs(UnionObjs.Length - 1) = tmpUnion
            Next
        End If
        pCloses = Nothing
        ' The layer is deleted and the settings refreshed while holding CadObj.threadLock. Any
        ' exception is shown in a message box and does not reach the caller.
        Try
            SyncLock CadObj.threadLock
                Call CadObj.DelLayer(fno)
                Call datapub.UpdataPrj_Layer_set()
            End SyncLock
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            datapub = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' 获取非互相相交的面域
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="Obj1"></param>
    ''' <param name="Obj2"></param>
    ''' <param name="UnionObjs"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetNotOverGraphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                       ByVal Obj2 As GraphicsBlock, ByRef UnionObjs() As UnionBlock)
        ' The result starts as Nothing, which is what callers get when either shape is missing or
        ' no closed loop is found.
        UnionObjs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim OverObjs() As GraphicsBlock = Nothing
        Dim UnOverObjs() As GraphicsBlock = Nothing
        ' The first call gets its arguments swapped, so its path comes from Obj1 and Obj2's pieces
        ' are tested with GetOverLineArc and flag False. The second call tests Obj1's pieces
        ' against Obj2's path through GetNotOverLineArc.
        Call GetNotOverObj1Line(CadObj, Obj2, Obj1, OverObjs)
        Call GetOverNotObj1Line(CadObj, Obj1, Obj2, UnOverObjs)
        Dim fno As Integer = CadObj.GetRealFno(1, 99)
        ' The scratch layer is emptied before drawing; this call passes False as a second
        ' argument, unlike the one-argument DelLayer calls used for cleanup.
        Call CadObj.DelLayer(fno, False)
        Dim datapub As New GirderBreakClass
        Dim aa As String = g_db.m_cn.ConnectionString
        aa = aa.Substring(aa.IndexOf("="c) + 1, aa.LastIndexOf("\"c) - aa.IndexOf("="c) - 1) & "\"
        Call datapub.InitLayer(CadObj, "临时图层", aa)
        ' Both piece sets go onto the same layer number, so the loop search treats them as one
        ' network.
        Call datapub.DrawObj(CadObj, fno, OverObjs)
        Call datapub.DrawObj(CadObj, fno, UnOverObjs)
        '对过河线的立交进行切割，然后将过河线作为目标面，进行切割
        Dim pCloses As New CloseClass
        Dim CloseArray() As Collection = Nothing
        ' This routine uses CalParam rather than CalParamNotCheck, and it converts loops with
        ' LayerObjectClass.PsTransToUnion rather than CloseClass.UnionPsToUnion.
        Call pCloses.CalParam(CadObj, fno)
        Call pCloses.GetAllClose(CadObj, fno, CloseArray)
        ' With no closed loops the layer is still removed before returning, and UnionObjs stays
        ' Nothing.
        If CloseArray Is Nothing Then
            SyncLock CadObj.threadLock
                Try
                    Call CadObj.DelLayer(fno)
                    Call datapub.UpdataPrj_Layer_set()
                Catch ex As Exception
                    MsgBox(ex.Message)
                Finally
                    datapub = Nothing
                End Try
            End SyncLock
            Exit Sub
        End If
        Dim i As Integer
        ' One UnionBlock is appended per loop, in the order GetAllClose returned them.
        For i = 0 To CloseArray.Length - 1
            Dim tmpUnion As UnionBlock = Nothing
            Call LayerObjectClass.PsTransToUnion(CadObj, CloseArray(i), tmpUnion)
            If UnionObjs Is Nothing Then
                ReDim UnionObjs(0)
            Else
                ReDim Preserve UnionObjs(UnionObjs.Length)
            End If
            UnionObjs(UnionObjs.Length - 1) = tmpUnion
        Next
        pCloses = Nothing
        ' Cleanup matches the empty-result branch: delete the layer, refresh the layer settings,
        ' and show any exception in a message box.
        SyncLock CadObj.threadLock
            Try
                Call CadObj.DelLayer(fno)
                Call datapub.UpdataPrj_Layer_set()
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                datapub = Nothing
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' 获取Obj1在Obj2外的图形和Obj1不在Obj2中的图形
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="Obj1"></param>
    ''' <param name="Obj2"></param>
    ''' <param name="OverObjs"></param>
    ''' <param name="UnOverObjs"></param>
    ''' <remarks></remarks>
    Public Shared Sub FGLineObj1Graphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                      ByVal Obj2 As GraphicsBlock, ByRef OverObjs() As GraphicsBlock, ByRef UnOverObjs() As GraphicsBlock)
        ' Both outputs are reset first, so a missing shape or a path that cannot be built returns
        ' two Nothing arrays.
        OverObjs = Nothing
        UnOverObjs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        ' Only Obj2 needs a path, since only Obj1's pieces are tested against it.
        Dim p As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p)
        If p Is Nothing Then Exit Sub

        Dim Lines() As PolyLineBlock = Nothing
        Dim Arcs() As ArcBlock = Nothing
        Dim MBRArray1 As Collection = Nothing
        Dim mbr1 As MBRDoubleVar = GetMbrByAreaObj(Obj1, MBRArray1)
        Dim MBRArray2 As Collection = Nothing
        Dim mbr2 As MBRDoubleVar = GetMbrByAreaObj(Obj2, MBRArray2)
        ' The same path is searched twice. GetOverLineArc with False fills OverObjs, then
        ' GetNotOverLineArc with True fills UnOverObjs, and each appends lines before arcs.
        GetOverLineArc(Obj1, mbr1, MBRArray1, Obj2, mbr2, MBRArray2, p, Lines, Arcs, False)
        Dim i As Integer
        If Lines IsNot Nothing Then
            For i = 0 To Lines.Length - 1
                If OverObjs Is Nothing Then
                    ReDim OverObjs(0)
                Else
                    ReDim Preserve OverObjs(OverObjs.Length)
                End If
                OverObjs(OverObjs.Length - 1) = Lines(i)
            Next
        End If
        If Arcs IsNot Nothing Then
            For i = 0 To Arcs.Length - 1
                If OverObjs Is Nothing Then
                    ReDim OverObjs(0)
                Else
                    ReDim Preserve OverObjs(OverObjs.Length)
                End If
                OverObjs(OverObjs.Length - 1) = Arcs(i)
            Next
        End If
        ' Lines and Arcs are reused as outputs of this second search, so the first results must
        ' already be copied into OverObjs above.
        GetNotOverLineArc(Obj1, Obj2, p, Lines, Arcs, True)
        If Lines IsNot Nothing Then
            For i = 0 To Lines.Length - 1
                If UnOverObjs Is Nothing Then
                    ReDim UnOverObjs(0)
                Else
                    ReDim Preserve UnOverObjs(UnOverObjs.Length)
                End If
                UnOverObjs(UnOverObjs.Length - 1) = Lines(i)
            Next
        End If
        If Arcs IsNot Nothing Then
            For i = 0 To Arcs.Length - 1
                If UnOverObjs Is Nothing Then
                    ReDim UnOverObjs(0)
                Else
                    ReDim Preserve UnOverObjs(UnOverObjs.Length)
                End If
                UnOverObjs(UnOverObjs.Length - 1) = Arcs(i)
            Next
        End If
        ' The path is kept until both searches are finished and only then disposed.
        p.Dispose()
        p = Nothing
    End Sub

    ''' <summary>
    ''' 获取LineObj不包含于Objs中的图形
    ''' </summary>
    ''' <param name="LineObj"></param>
    ''' <param name="Objs"></param>
    ''' <param name="NotObjs"></param>
    ''' <remarks></remarks>
    Public Shared Sub NotOverObjs(ByVal LineObj As GraphicsBlock, ByVal Objs() As GraphicsBlock, _
                             ByRef NotObjs() As GraphicsBlock)
        ' Only a PolyLineBlock is handled; any other LineObj, or Nothing, leaves NotObjs as it was
        ' passed in.
        If LineObj Is Nothing Then Exit Sub
        If TypeOf (LineObj) Is PolyLineBlock Then
            Dim pt1 As PointDouble, pt2 As PointDouble
            LineObj.GetBegEndPoint(pt1, pt2)
            ' With no objects to compare against, the whole line is the result, returned as a
            ' one-element array.
            If Objs Is Nothing Then
                ReDim NotObjs(0)
                NotObjs(0) = LineObj
                Exit Sub
            End If

            '此处调用合并曲面多段线函数
            Dim Ps() As PointDouble = Nothing
            Dim i As Integer
            ' Each object adds its begin and end points as a pair. ReDim Ps(1) makes two slots and
            ' each later ReDim Preserve adds two, so object k lands at indices 2k and 2k+1, and
            ' three objects give six points.
            For i = 0 To Objs.Length - 1
                Dim tmpObj As GraphicsBlock = Objs(i)
                If Ps Is Nothing Then
                    ReDim Ps(1)
                Else
                    ReDim Preserve Ps(Ps.Length + 1)
                End If
                tmpObj.GetBegEndPoint(Ps(Ps.Length - 2), Ps(Ps.Length - 1))
            Next

            ' LineObj's own end points go last; with three objects they land at indices 6 and 7.
            ReDim Preserve Ps(Ps.Length + 1)
            Ps(Ps.Length - 2) = pt1
            Ps(Ps.Length - 1) = pt2
            '判别是横的多段线合并还是竖着的多段线合并，如果判断第一段和最后一断是横的，就向X轴靠拢
            If Math.Abs(pt1.X - pt2.X) < 1 Then
                Call ComponentMath.MinPointToX(Ps)
            Else
                Call ComponentMath.MinPointToY(Ps)
            End If

        End If
    End Sub
   
    ''' <summary>
    ''' Collects Obj1's lines and arcs that GetOverLineArc returns with flag True against Obj2's
    ''' path, the call GetOverGraphy1 uses for Obj1's part inside Obj2, into one array with lines
    ''' before arcs. Objs is Nothing when either shape is missing, the path fails or nothing is
    ''' found.
    ''' </summary>
    Public Shared Sub GetOverObj1Graphy(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                      ByVal Obj2 As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        Objs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim p As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p)
        If p Is Nothing Then Exit Sub

        Dim Overlines() As PolyLineBlock = Nothing
        Dim Overarcs() As ArcBlock = Nothing
        Dim MBRArray1 As Collection = Nothing
        Dim mbr1 As MBRDoubleVar = GetMbrByAreaObj(Obj1, MBRArray1)
        Dim MBRArray2 As Collection = Nothing
        Dim mbr2 As MBRDoubleVar = GetMbrByAreaObj(Obj2, MBRArray2)
        ' The path is disposed right after the search, because the copying below works only on the
        ' returned arrays.
        GetOverLineArc(Obj1, mbr1, MBRArray1, Obj2, mbr2, MBRArray2, p, Overlines, Overarcs, True)
        p.Dispose()
        p = Nothing
        Dim i As Integer
        If Overlines IsNot Nothing Then
            For i = 0 To Overlines.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = Overlines(i)
            Next
        End If
        If Overarcs IsNot Nothing Then
            For i = 0 To Overarcs.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = Overarcs(i)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Follows the same flow as GetOverObj1Graphy but passes False to GetOverLineArc.
    ''' GetNotOverGraphy calls it with the shapes swapped, so there the path comes from its first
    ''' shape.
    ''' </summary>
    Public Shared Sub GetNotOverObj1Line(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                         ByVal Obj2 As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        Objs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim p As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p)
        If p Is Nothing Then Exit Sub

        Dim NotOverLines() As PolyLineBlock = Nothing
        Dim NotOverArcs() As ArcBlock = Nothing
        Dim MBRArray1 As Collection = Nothing
        Dim mbr1 As MBRDoubleVar = GetMbrByAreaObj(Obj1, MBRArray1)
        Dim MBRArray2 As Collection = Nothing
        Dim mbr2 As MBRDoubleVar = GetMbrByAreaObj(Obj2, MBRArray2)
        GetOverLineArc(Obj1, mbr1, MBRArray1, Obj2, mbr2, MBRArray2, p, NotOverLines, NotOverArcs, False)
        p.Dispose()
        p = Nothing
        Dim i As Integer
        If NotOverLines IsNot Nothing Then
            For i = 0 To NotOverLines.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverLines(i)
            Next
        End If
        If NotOverArcs IsNot Nothing Then
            For i = 0 To NotOverArcs.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverArcs(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses GetNotOverLineArc with flag True against Obj2's path and needs no bounding rectangles.
    ''' Results are merged lines first, then arcs, and Objs is Nothing when nothing comes back.
    ''' </summary>
    Public Shared Sub GetNotOverObjLine(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                     ByVal Obj2 As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        Objs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim p As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p)
        If p Is Nothing Then Exit Sub

        Dim NotOverLines() As PolyLineBlock = Nothing
        Dim NotOverArcs() As ArcBlock = Nothing
        GetNotOverLineArc(Obj1, Obj2, p, NotOverLines, NotOverArcs, True)
        p.Dispose()
        p = Nothing
        Dim i As Integer
        If NotOverLines IsNot Nothing Then
            For i = 0 To NotOverLines.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverLines(i)
            Next
        End If
        If NotOverArcs IsNot Nothing Then
            For i = 0 To NotOverArcs.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverArcs(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 获取过河段落
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="Obj1"></param>
    ''' <param name="Obj2">附加目标</param>
    ''' <param name="Objs">返回对象</param>
    ''' <remarks></remarks>
    Public Shared Sub GetOverNotObj1Line(ByVal CadObj As CadCore, ByVal Obj1 As GraphicsBlock, _
                        ByVal Obj2 As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        ' Differs from GetNotOverObjLine only in passing False to GetNotOverLineArc;
        ' GetNotOverGraphy uses it for Obj1's pieces against Obj2.
        Objs = Nothing
        If Obj1 Is Nothing Or Obj2 Is Nothing Then Exit Sub
        Dim p As GraphicsPath = Nothing
        LayerObjectClass.GraphyTransPath(Obj2, p)
        If p Is Nothing Then Exit Sub

        Dim NotOverLines() As PolyLineBlock = Nothing
        Dim NotOverArcs() As ArcBlock = Nothing

        GetNotOverLineArc(Obj1, Obj2, p, NotOverLines, NotOverArcs, False)
        p.Dispose()
        p = Nothing
        Dim i As Integer
        If NotOverLines IsNot Nothing Then
            For i = 0 To NotOverLines.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverLines(i)
            Next
        End If
        If NotOverArcs IsNot Nothing Then
            For i = 0 To NotOverArcs.Length - 1
                If Objs Is Nothing Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = NotOverArcs(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 删除目标图层中的所有对象
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="fno"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteTempDrawing(ByVal CadObj As CadCore, ByVal fno As Integer)
        ' Only the objects are removed, one id at a time; the layer itself stays, unlike with the
        ' DelLayer calls in the region routines. A Nothing or empty list ends the routine without
        ' deleting anything.
        Dim Objs() As Integer = Nothing
        CadObj.GetAllObjs(fno, Objs)
        If Objs IsNot Nothing Then
            If Objs.Length = 0 Then
                Exit Sub
            End If
            Dim i As Integer
            For i = 0 To Objs.Length - 1
                CadObj.DeleteObject(fno, Objs(i))
            Next
        End If
    End Sub

End Class
