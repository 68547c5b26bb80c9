' Computes, for the current wall, one QFGParam per non-wall linear element that crosses it: the
' height overlap, the length of overlap between the element's footprint and a wall side, and a
' thickness. For each such element it builds a plan area on the wall midline at the element's
' position. It gathers the lower crossing members, level area graphics and pole-wall pieces that
' overlap that area in plan and height, and resolves them through GetOverObjWithoutRepeat. Masonry
' and column pieces then add area times height overlap to CrossVol and PoleCrossVol. It reads
' instance state curEle, curGraphy, upheight, downHeight, m_doc and m_app, and writes the field
' ply.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' ctParams gains one entry per element whose footprint overlaps a wall side, and col3DCheckId
    ''' collects the ids of classified pieces, keyed by the id string. When Isultra is set, the
    ''' wall's lower bound is raised by PubModule.CGCondition before the height test.
    ''' </summary>
    Private Sub CalcSubCTTJ(colCrossCT As Collection, cutObj As CadLib.GraphicsBlock, ByRef ctParams As System.Collections.Generic.List(Of QFGParam),
                        colPoleWallOverObj As Collection, colGZZMYCParam As Collection, GirderBoardAreaParam As Collection, ByRef col3DCheckId As Collection, Optional Isultra As Boolean = False)
        ' A Nothing or empty collection adds nothing to ctParams.
        If colCrossCT Is Nothing OrElse colCrossCT.Count = 0 Then Exit Sub
        Dim width As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, curEle)
        Dim wallMidObj As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(curEle)
        Dim pst As New PointDouble
        ' Only the start point is kept; the end point goes into a throwaway PointDouble. pst later
        ' anchors GetMoveObj.
        wallMidObj.GetBegEndPoint(pst, New PointDouble)
        Dim wallGraphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(curEle)
        ' These hold the absolute heights of the element being processed, refilled each pass and
        ' reused by every inner height test below.
        Dim elemUpHeight As Integer
        Dim elemDownHeight As Integer

        For Each element As Element In colCrossCT
            If Not element.Location Is Nothing AndAlso TypeOf (element.Location) Is Autodesk.Revit.DB.LocationCurve AndAlso Not TypeOf (element) Is Autodesk.Revit.DB.Wall Then
                Dim high As Integer = 0
                ' The out arguments come in the order down, then up.
                Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, element, elemDownHeight, elemUpHeight)
                If Isultra Then
                    ' high receives the height overlap from IsCross and later becomes
                    ' param.Height.
                    If Not IsCross(upheight, downHeight + PubModule.CGCondition, elemUpHeight, elemDownHeight, high) Then
                        Continue For
                    End If
                Else
                    If Not IsCross(upheight, downHeight, elemUpHeight, elemDownHeight, high) Then
                        Continue For
                    End If
                End If
                Dim building As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, element)
                Dim componetObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(element)
                ' An element without a footprint area is skipped before any parameter is added.
                If componetObj Is Nothing Then Continue For
                Dim girderHeight As Integer = 0
                Dim colEdges As Collection = GetNotParallelEdges(element, False)
                Dim DownObj As CadLib.GraphicsBlock = Nothing
                Dim UpObj As CadLib.GraphicsBlock = Nothing
                ' girderHeight fills the same argument position that supplies downIntGirder for
                ' the other members in the inner loop, so the two are comparable.
                MemoryProperDataClass.GetGriderHeight(m_doc, element, girderHeight, 0, m_app)
                Dim colEntity As Collection = GetWallSideObj(curEle, False)
                Dim collEntity As Collection = GetWallSideObj(element, False)
                ' For an element parallel to the wall outline, its two non-parallel edges act as
                ' lower and upper lines; otherwise its two side lines do. Any count other than two
                ' leaves both lines as Nothing.
                If IsParallelObj(building, curGraphy) Then
                    '平行
                    If Not colEdges Is Nothing AndAlso colEdges.Count = 2 Then DownObj = colEdges(1)
                    If Not colEdges Is Nothing AndAlso colEdges.Count = 2 Then UpObj = colEdges(2)
                Else
                    If Not collEntity Is Nothing AndAlso collEntity.Count = 2 Then DownObj = collEntity(1)
                    If Not collEntity Is Nothing AndAlso collEntity.Count = 2 Then UpObj = collEntity(2)
                End If
                Dim outobjs() As CadLib.GraphicsBlock = Nothing
                ' The thickness comes from the first piece where the lower line overlaps the wall
                ' outline, falling back to the upper line. Because ply is a field, it keeps its
                ' earlier value, possibly from a previous element, when neither line overlaps.
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, DownObj, wallGraphy, outobjs)
                If outobjs Is Nothing Then
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, UpObj, wallGraphy, outobjs)
                End If
                If Not outobjs Is Nothing Then
                    Dim obj As CadLib.GraphicsBlock = Nothing
                    obj = outobjs(0)
                    ply = obj.CalcLen
                End If
                Dim Outobjs1() As CadLib.GraphicsBlock = Nothing
                Dim wallDown As CadLib.GraphicsBlock = Nothing
                Dim wallUp As CadLib.GraphicsBlock = Nothing
                ' A wall side that is a polyline is replaced by the result of GetIntOutWallObj1
                ' before the overlap test.
                If Not colEntity Is Nothing AndAlso colEntity.Count = 2 Then
                    wallDown = colEntity(1)
                    If TypeOf (wallDown) Is CadLib.PolyLineBlock Then
                        wallDown = GetIntOutWallObj1(curEle, wallDown)
                    End If
                End If

                If Not colEntity Is Nothing AndAlso colEntity.Count = 2 Then
                    wallUp = colEntity(2)
                    If TypeOf (wallUp) Is CadLib.PolyLineBlock Then
                        wallUp = GetIntOutWallObj1(curEle, wallUp)
                    End If
                End If
                ' The overlap length uses the lower wall side first and the upper side as a
                ' fallback. With no overlap, the element produces no parameter at all.
                GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallDown, componetObj, Outobjs1)
                If Outobjs1 Is Nothing Then
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, wallUp, componetObj, Outobjs1)
                End If
                Dim girderWallOverObj As CadLib.GraphicsBlock = Nothing
                If Not Outobjs1 Is Nothing Then girderWallOverObj = Outobjs1(0)
                If Not girderWallOverObj Is Nothing Then
                    Dim col3DGirder As Collection = Nothing
                    ' col3DGirder receives this element's pole-wall pieces, which are merged into
                    ' col3d only after the empty check further down.
                    GetPoleWallLengthByEntity(element, girderWallOverObj, colPoleWallOverObj, col3DGirder)
                    Dim param As New QFGParam
                    param.Height = high
                    param.Lenght = girderWallOverObj.CalcLen
                    param.Width = ply
                    ' The parameter is listed before its volumes are computed. When col3d later
                    ' turns out empty, the loop moves on before CrossVol and PoleCrossVol are
                    ' assigned.
                    ctParams.Add(param)
                    Dim ctArea As Double = 0
                    Dim ctpoleArea As Double = 0
                    ' The element's line is shifted by its distance to the wall midline so the
                    ' part crossing the midline can be taken. That part is then expanded by half
                    ' the wall thickness, e.g. 100 for a thickness of 200.
                    Dim towObjDist As Double = GetTowObjDist(building, wallMidObj)
                    Dim moveObj As CadLib.GraphicsBlock = GetMoveObj(building, towObjDist, pst)
                    Dim areaObj As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(GraphicsMathLib.LayerObjectClass.GetCrossPartObj(wallMidObj, moveObj), width / 2)
                    If Not areaObj Is Nothing Then
                        Dim col3d As New Collection
                        If Not colCrossCT Is Nothing AndAlso colCrossCT.Count <> 0 Then
                            For Each item As Element In colCrossCT
                                ' Other crossing members pass the same filter as the outer loop,
                                ' and the element itself is excluded by its integer id.
                                If Not item.Id.IntegerValue = element.Id.IntegerValue AndAlso Not item.Location Is Nothing AndAlso TypeOf (item.Location) Is Autodesk.Revit.DB.LocationCurve AndAlso Not TypeOf (item) Is Autodesk.Revit.DB.Wall Then
                                    Dim upIntValue As Integer = 0
                                    Dim downIntValue As Integer = 0
                                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, item, downIntValue, upIntValue)
                                    Dim crossValue As Integer = 0
                                    If IsCross(elemUpHeight, elemDownHeight, upIntValue, downIntValue, crossValue) Then
                                        '获取梁高
                                        Dim upIntGirde As Integer = 0
                                        Dim downIntGirder As Integer = 0
                                        Call MemoryProperDataClass.GetGriderHeight(m_doc, item, downIntGirder, upIntGirde, m_app)
                                        ' Only members lower than this element are collected, with
                                        ' ties broken by id. For equal heights 600 and ids 12 and
                                        ' 15, processing 15 keeps 12, while processing 12 skips
                                        ' 15, so the pair is counted once.
                                        If girderHeight < downIntGirder Then Continue For
                                        If girderHeight = downIntGirder Then If element.Id.IntegerValue <= item.Id.IntegerValue Then Continue For
                                        Call MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
                                        Dim girderObj As CadLib.GraphicsBlock = ConstructGirderAreaObj(item)
                                        ' A member counts only when its footprint overlaps the
                                        ' area around the midline in plan.
                                        If Not girderObj Is Nothing AndAlso IsOverGraphy1(areaObj, girderObj) Then
                                            Dim ObjItem As New OverObjClass
                                            ObjItem.obj = girderObj
                                            ObjItem.upHeight = upIntValue
                                            ObjItem.downHeight = downIntValue
                                            ObjItem.id = item.Id.IntegerValue
                                            col3d.Add(ObjItem)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' Level area graphics from both collections join when their height range
                        ' crosses the element's, tagged with their owning element's id.
                        If Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count > 0 Then
                            For Each item1 As LevelAreaGraphy In colGZZMYCParam
                                Dim crossValue As Integer = 0
                                If IsCross(elemUpHeight, elemDownHeight, item1.upheight, item1.downheight, crossValue) Then
                                    Dim objitem As New CptLib.OverObjClass
                                    objitem.obj = item1.AreaGraphy
                                    objitem.upHeight = item1.upheight
                                    objitem.downHeight = item1.downheight
                                    objitem.id = item1.Elem.Id.IntegerValue
                                    col3d.Add(objitem)
                                End If
                            Next
                        End If
                        If Not GirderBoardAreaParam Is Nothing AndAlso GirderBoardAreaParam.Count > 0 Then
                            For Each item1 As LevelAreaGraphy In GirderBoardAreaParam
                                Dim crossValue As Integer = 0
                                If IsCross(elemUpHeight, elemDownHeight, item1.upheight, item1.downheight, crossValue) Then
                                    Dim objitem As New CptLib.OverObjClass
                                    objitem.obj = item1.AreaGraphy
                                    objitem.upHeight = item1.upheight
                                    objitem.downHeight = item1.downheight
                                    objitem.id = item1.Elem.Id.IntegerValue
                                    col3d.Add(objitem)
                                End If
                            Next
                        End If
                        ' With no candidates, the parameter already in ctParams keeps its default
                        ' volumes.
                        If col3d.Count = 0 Then Continue For
                        If Not col3DGirder Is Nothing AndAlso col3DGirder.Count > 0 Then
                            For Each overcls As OverObjClass In col3DGirder
                                col3d.Add(overcls)
                            Next
                        End If
                        ' The owner entry describes the element's own piece: the midline area
                        ' together with the element's heights and id.
                        Dim ownerClass As New OverObjClass
                        ownerClass.obj = areaObj
                        ownerClass.upHeight = elemUpHeight
                        ownerClass.downHeight = elemDownHeight
                        ownerClass.id = element.Id.IntegerValue
                        ' Both name collections use each name as its own key, and how they are
                        ' applied is decided inside GetOverObjWithoutRepeat.
                        Dim colMaterial As New Collection
                        colMaterial.Add("钢筋混凝土", "钢筋混凝土")
                        colMaterial.Add("柱", "柱")
                        colMaterial.Add("幕墙", "幕墙")
                        colMaterial.Add("预制外墙", "预制外墙")
                        Dim clsMaterialLst As New Collection
                        clsMaterialLst.Add("普通砖墙", "普通砖墙")
                        clsMaterialLst.Add("烧结煤矸石普通砖墙", "烧结煤矸石普通砖墙")
                        clsMaterialLst.Add("烧结多孔砖墙", "烧结多孔砖墙")
                        clsMaterialLst.Add("混凝土实心砖墙", "混凝土实心砖墙")
                        clsMaterialLst.Add("蒸压灰砂砖墙", "蒸压灰砂砖墙")
                        clsMaterialLst.Add("蒸压粉煤灰砖墙", "蒸压粉煤灰砖墙")
                        Dim overWall As Collection = Nothing
                        GetOverObjWithoutRepeat(ownerClass, colMaterial, clsMaterialLst, col3d, overWall)
                        If Not overWall Is Nothing AndAlso overWall.Count > 0 Then
                            Dim valueint As Integer = overWall.Count
                            For i As Integer = 1 To valueint
                                Dim innerObj As CptLib.OverObjClass = overWall(i)
                                ' A piece with id 0 has no element to classify and is skipped.
                                If IsDBNull(innerObj.id) OrElse innerObj.id = 0 Then Continue For
                                Dim crossValue As Integer = 0
                                If IsCross(elemUpHeight, elemDownHeight, innerObj.upHeight, innerObj.downHeight, crossValue) Then
                                    ' The class comes from the element's "结构类别" parameter, and an
                                    ' empty name means the piece is neither counted nor recorded.
                                    Dim elemGName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(innerObj.id)), m_doc, "结构类别")
                                    If elemGName = "" Then Continue For
                                    If elemGName = "砌体墙" OrElse elemGName = "烧结多孔砖墙" OrElse elemGName = "混凝土实心砖墙" OrElse elemGName = "蒸压灰砂砖墙" OrElse elemGName = "蒸压粉煤灰砖墙" Then
                                        ' Volume is plan area times height overlap, so an area of
                                        ' 0.5 with an overlap of 300 adds 150.
                                        ctArea += innerObj.obj.CalcArea * crossValue
                                    ElseIf elemGName = "柱" Then
                                        ctpoleArea += innerObj.obj.CalcArea * crossValue
                                    End If
                                    ' Every piece with a non-empty class that passes the height
                                    ' test is recorded once, including classes that add no volume.
                                    If Not col3DCheckId.Contains(innerObj.id.ToString) Then
                                        col3DCheckId.Add(innerObj.id, innerObj.id.ToString)
                                    End If
                                End If
                            Next
                        End If
                        ' The totals are written to the parameter created for this element.
                        param.CrossVol = ctArea
                        param.PoleCrossVol = ctpoleArea
                    End If
                End If
            End If
        Next
    End Sub
End Class
