' Works out wall quantities from a Revit element. Calc is the entry point: it checks the element's
' class, resets the area and volume totals, collects the elements that intersect the wall and
' finds its top and bottom heights. It then either hands non-wall types to CalcNonWallTypeWall or
' passes control to one class-specific routine. The two edge helpers break a wall's plan outline
' into separate segments. One keeps the segments that are not parallel to a reference line, and
' the other keeps the ones that are.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports ProjectXmlAndImge
Imports RevitLib
Imports RevitLib.DataLib
Imports RevitTranCxSolid

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the outline segments that are not parallel to wallMidObj. Any area type other than
    ''' PolyLineBlock or UnionBlock gives an empty collection.
    ''' </summary>
    Public Function GetNotParallelEdges1(ByVal wallMidObj As GraphicsBlock, ByVal wallAreaObj As GraphicsBlock) As Collection
        Dim curEdges As Collection = New Collection
        If TypeOf wallAreaObj Is PolyLineBlock Then
            Dim plObj As PolyLineBlock = wallAreaObj
            Dim oneEdge As GraphicsBlock = Nothing
            ' The last pass joins ps(Length-2) back to ps(0), so ps(Length-1) is never read. For
            ' example, with five points the edges are p0-p1, p1-p2, p2-p3 and p3-p0. With fewer
            ' than two points the loop does not run.
            For i As Integer = 0 To plObj.ps.Length - 2
                If i < plObj.ps.Length - 2 Then
                    oneEdge = GraphicsMathLib.LayerObjectClass.ConstructGraphy(plObj.ps(i), plObj.ps(i + 1))
                Else
                    oneEdge = GraphicsMathLib.LayerObjectClass.ConstructGraphy(plObj.ps(i), plObj.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(oneEdge, wallMidObj) <> True Then
                    curEdges.Add(oneEdge)
                End If
            Next
        ElseIf TypeOf wallAreaObj Is UnionBlock Then
            Dim uObj As UnionBlock = wallAreaObj
            For Each obj As GraphicsBlock In uObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(obj, wallMidObj) <> True Then
                    curEdges.Add(obj)
                End If
            Next
        End If
        Return curEdges
    End Function

    ''' <summary>
    ''' This mirrors GetNotParallelEdges1 but keeps the parallel segments. It tests them against the
    ''' element's own component line rather than a line passed in, so the result is the wall's long
    ''' sides.
    ''' </summary>
    Public Function GetWallSideObj1(ByVal wall As Element, ByVal CurGraphy As GraphicsBlock, ByVal IsDeco As Boolean) As Collection
        Dim DataObj As GraphicsBlock = Nothing
        Dim height As Integer = 0

        GetGriderHeight(m_doc, wall, 0, height, m_app)
        ' The outline is taken at half of the height reported for the wall. Integer / 2 gives a
        ' Double, so odd heights are not truncated.
        DataObj = GetAreaObj(CurGraphy, height / 2)
        ' Returns Nothing, not an empty collection, when there is no area outline or the outline
        ' type is not supported. Callers must check for Nothing.
        If DataObj Is Nothing Then Return Nothing
        Dim dr As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wall)
        If TypeOf DataObj Is PolyLineBlock Then
            Dim plObj As PolyLineBlock = DataObj
            Dim curEdges As Collection = New Collection
            Dim oneEdge As GraphicsBlock = Nothing
            For i As Integer = 0 To plObj.ps.Length - 2
                If i < plObj.ps.Length - 2 Then
                    oneEdge = GraphicsMathLib.LayerObjectClass.ConstructGraphy(plObj.ps(i), plObj.ps(i + 1))
                Else
                    oneEdge = GraphicsMathLib.LayerObjectClass.ConstructGraphy(plObj.ps(i), plObj.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(oneEdge, dr) Then
                    curEdges.Add(oneEdge)
                End If
            Next
            Return curEdges
        ElseIf TypeOf DataObj Is UnionBlock Then
            Dim plObj As UnionBlock = DataObj
            Dim curEdges As Collection = New Collection
            For Each b As GraphicsBlock In plObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(b, dr) Then
                    curEdges.Add(b)
                End If
            Next
            Return curEdges
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Sub Calc()
        If ClassifyError(curEle, curValue.cptClass) Then
            Exit Sub
        End If

        ' These totals are cleared first because IsRectangularWall fills them in further down for
        ' this element.
        polygonWallArea = 0
        polygonWallVol = 0

        '-----------------------------------------------
        '取得构件公式内的位置关系
        SetPosValue(True)
        '-----------------------------------------------

        '====================================================================================================
        '是否该构件的相交圈内有其他的构件图元，重新进行计算
        InitIntersectComponent()
        ' Intersecting elements must be gathered before the heights and the per-class routines
        ' run, since those depend on them.
        GetAllWallInterElems(curEle.Document, curEle)
        '====================================================================================================

        Dim cptClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, m_doc, FangGuanConst.ShapeParam)
        If cptClass IsNot Nothing AndAlso cptClass.Length <> 0 Then
            ply = DistinguishWallPly(curEle, cptClass)
            '==============================================================================
            Dim m_sld As Solid = Nothing
            ' For s_WELINE the solid is never read, so upheight and downHeight keep whatever
            ' values they already held.
            If curValue.cptClass <> DefaultWJMBZ.s_WELINE Then
                Call GetFilledRegionHJD(colHJD, False)
                m_sld = GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
                ' If the Fine-detail union gives no solid, a single Medium-detail solid is tried
                ' instead.
                If m_sld Is Nothing Then m_sld = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
                ' When there is no solid or its volume is below PRECISION, the heights come from
                ' the class rules instead of the geometry.
                If m_sld Is Nothing OrElse m_sld.Volume < PRECISION Then
                    Call DistinguishWallUpDownheight(cptClass, upheight, downHeight)
                Else
                    Dim bbxyz As BoundingBoxXYZ = m_sld.GetBoundingBox
                    ' Revit works in feet, and multiplying by 304.8 gives millimetres. For
                    ' example, Max.Z = 3 with origin Z = 0 gives 914.4.
                    upheight = (bbxyz.Max.Z + bbxyz.Transform.Origin.Z) * 304.8
                    downHeight = (bbxyz.Min.Z + bbxyz.Transform.Origin.Z) * 304.8
                End If
            End If
            height = upheight - downHeight
            zcDownHeight = DistinguishWallSupportPoint(cptClass, colFloor, colMtj)
            '==============================================================================
            Dim jg As Judgement = New Judgement
            ' An element that matches none of these wall kinds is handled as a non-wall component
            ' and skips the class dispatch below.
            If Not IsRevitWallType(curEle) AndAlso Not jg.IsYZWall(m_doc, curEle) AndAlso Not jg.IsQWall(m_doc, curEle) AndAlso
                Not jg.IsTWall(m_doc, curEle) AndAlso Not jg.IsLB(m_doc, curEle) AndAlso Not jg.IsLG(m_doc, curEle) AndAlso
                Not jg.IsZJC(m_doc, curEle) AndAlso Not jg.IsMWall(m_doc, curEle) AndAlso Not jg.IsJBQ(m_doc, curEle) Then
                '不是有效墙则计算其它非墙类型不同体属构件
                CalcNonWallTypeWall()
                Exit Sub
            End If
            If curValue.cptClass <> DefaultWJMBZ.s_WELINE Then
                isRectWall = IsRectangularWall(m_doc, curEle, polygonWallArea, polygonWallVol)
            End If
        Else
            ' Without a class name no quantities are calculated.
            Exit Sub
        End If

        '=====================================================================================================
        Dim strKey As String
        strKey = "扣减构配件"   '扣减构配件
        GetConditionValue(strKey, DedMcmPRECISION, DedMcmPRECISIONQD)

        '是否按照主体构件的结构空间高度计算模板用量，还是按构件表面积计算模板用量
        isWallAmountByHeight = IsMajorComponentMouldAmountByBraceHeight(curEle.Document, curEle)

        ' Each class runs its own routine. A class that is not listed falls through with no
        ' calculation.
        Select Case curValue.cptClass
            Case DefaultWJMBZ.s_JLQ, DefaultWJMBZ.s_NSQ, DefaultWJMBZ.s_TQKJLQ '"剪力墙" "内隔墙"  '303 '柱梁板相交处要处理
                '设置为计算对象，并设置相应的标准值在表格中原位置显示
                If curValue.cptClass = DefaultWJMBZ.s_JLQ Then
                    InitOutWallLineData(m_doc, curEle)
                End If
                CalcTQ()
            Case DefaultWJMBZ.s_JZQ, DefaultWJMBZ.s_TLQ
                CalcQQ()
            Case DefaultWJMBZ.s_JBQ '"墙粉刷"
                CalcJBQ()
            Case DefaultWJMBZ.s_CZ '"柱子"
                CalcZJJ()
            Case DefaultWJMBZ.s_BJD
                '计算吊顶
                CalcTLB()
            Case DefaultWJMBZ.s_WELINE '"围墙栏杆"
                CalcLG()
            Case DefaultWJMBZ.s_MQJC '"窻墙洞侧面积"
                CalcMQ()
            Case DefaultWJMBZ.s_DXLXQ '"地下连续墙"
                CalcDXLXQ()
            Case DefaultWJMBZ.s_YZQ, DefaultWJMBZ.s_YZQ1, DefaultWJMBZ.s_YZQ2 '"夹墙"
                CalcYZQ()
            Case Else
                Exit Select
        End Select
    End Sub


End Class
