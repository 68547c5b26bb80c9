' Accumulates, into caller-owned running totals, the volume of walls, columns and other typed
' members that overlap a pole's vertical span, with one total per member category. Each method
' gathers the level areas around the pole, or around each entry of a parameter collection, and
' splits them into layers with OrderAreaGraphysByElevation. It then hands each layer, together
' with the footprint, to GetOverObjWithoutRepeat, which yields the overlapping pieces. For every
' piece whose height range IsCross confirms, the piece's plan area times thickness is added to the
' total chosen by the element's class name, and the element id is stored in col3DCheckId. These
' methods only ever add to the totals and to col3DCheckId, so calling several of them in turn
' keeps summing into the same values.
Imports Autodesk.Revit.DB
Imports CadLib
Imports System.Math

Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Adds the overlap volume to the six ByRef totals for a pole whose vertical range is read from
    ''' the document. When isUltra is set, only the part above the pole bottom plus ultraCondition
    ''' counts. twallParam is handed on to GetLevelAreaGraphyWithWall.
    ''' </summary>
    Private Sub GetGZZWallVolume(pole As Autodesk.Revit.DB.Element, poleAreaGraphy As CadLib.GraphicsBlock,
                                 colCrossYZZ As Collection, colCrossYZL As Collection, colCrossYZQ As Collection,
                                 colCrossTwall As Collection, isUltra As Boolean, ultraCondition As Double,
                                 ByRef twallParam As List(Of CptLib.OverObjClass), ByRef yzzVol As Double, ByRef yzlVol As Double,
                                 ByRef yzqVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection,
                                 ByRef yzbVol As Double, colCrossYZB As Collection, ByRef yzneqVol As Double)
        ' A single non-empty cross collection is enough to proceed. Nothing and an empty
        ' collection are treated alike, so a pole with no crossing members leaves every total and
        ' col3DCheckId unchanged.
        If (Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0) OrElse
            (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse
                (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) Then
            ' Both heights start at zero and are filled in by the ElevationLib call that follows.
            Dim poleUpHeight As Double = 0.0
            Dim poleDownHeight As Double = 0.0
            '获取杆的绝对上下高度
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, poleUpHeight, poleDownHeight)
            ' For ultra-height poles the counted range starts ultraCondition above the pole
            ' bottom. Example: bottom 0, top 5 and ultraCondition 3.6 give a range of 3.6 to 5.
            ' With a top of 3 the range would be empty, so the method exits before touching any
            ' total.
            If (isUltra = True) Then
                If (poleUpHeight <= poleDownHeight + ultraCondition) Then
                    Exit Sub
                Else
                    poleDownHeight = poleDownHeight + ultraCondition
                End If
            End If

            ' Class names passed to GetOverObjWithoutRepeat as the column-like set. Collection.Add
            ' uses each string as both item and key and throws on a repeated key, so each symbol
            ' may appear only once.
            Dim yzqCompare As New Collection
            yzqCompare.Add(GraphySymbol.TYZ, GraphySymbol.TYZ)
            yzqCompare.Add(GraphySymbol.TGJ, GraphySymbol.TGJ)
            yzqCompare.Add(GraphySymbol.TYS, GraphySymbol.TYS)
            yzqCompare.Add(GraphySymbol.TYZBJ, GraphySymbol.TYZBJ)
            yzqCompare.Add(GraphySymbol.TSY, GraphySymbol.TSY)
            yzqCompare.Add(GraphySymbol.TYHL, GraphySymbol.TYHL)

            ' Wall-like class names, passed separately from the column-like set above.
            Dim twallCompare As New Collection
            twallCompare.Add(GraphySymbol.TWALL, GraphySymbol.TWALL)
            twallCompare.Add(GraphySymbol.TJBZM, GraphySymbol.TJBZM)

            ' Collects the level areas around the pole footprint from the cross collections; the
            ' constant 1 and the Nothing argument are passed as given. The grouped result is a
            ' list of layers, and each layer is handled independently below.
            Dim levelAreaGraphys As List(Of LevelAreaGraphy) = GetLevelAreaGraphyWithWall(pole, 1, poleAreaGraphy, Nothing, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossTwall, twallParam, colCrossYZB)
            Dim areaGraphyList As List(Of List(Of LevelAreaGraphy)) = OrderAreaGraphysByElevation(levelAreaGraphys)
            If (Not areaGraphyList Is Nothing AndAlso areaGraphyList.Count > 0) Then
                '围杆的，用于排除重复体积中的杆本身占到的体积，所以，这个只有一个strObj
                '用于判断该strObj与其他层面中的要素是否存在偏差
                Dim overPole As New CptLib.OverObjClass
                ' overPole carries the pole footprint and the possibly raised bottom, so the
                ' intersection step works on the same vertical range that IsCross uses later.
                overPole.obj = poleAreaGraphy
                overPole.upHeight = poleUpHeight
                overPole.downHeight = poleDownHeight
                overPole.id = pole.Id.IntegerValue  '利用ID将strObj的所有相关构造柱/墙体一次性读取
                '将每层的要素筛选出来，并与上层的要素比较，得到新的集合，用于下次比较                    
                For Each layerObjs In areaGraphyList
                    ' Empty layers are skipped, so GetOverObjWithoutRepeat is never called with an
                    ' empty candidate list.
                    If (layerObjs.Count = 0) Then Continue For
                    Dim overThingsList As New List(Of CptLib.OverObjClass)   '用于获取排除临时线是的3D要素体积【一线两面剩余的体积】

                    ' Each layer item is copied into an OverObjClass holding its own area, heights
                    ' and element id, the form GetOverObjWithoutRepeat takes as candidates.
                    For Each layerObj In layerObjs
                        Dim isCrossOverThings As New CptLib.OverObjClass
                        isCrossOverThings.obj = layerObj.areaGraphy
                        isCrossOverThings.upHeight = layerObj.upheight
                        isCrossOverThings.downHeight = layerObj.downheight
                        isCrossOverThings.id = layerObj.elem.Id.IntegerValue
                        overThingsList.Add(isCrossOverThings)
                    Next
                    '3D要素的搭接部分必须要扣除
                    Dim overThings As List(Of CptLib.OverObjClass) = Nothing
                    '判断杆上面的构造柱/墙体/一线两面预留洞和3D要素（结构柱/墙体/剪力墙）之间是否相交, 此处获取的只有交集需要排除的
                    'overThings为杆和构造柱墙体相交叉后 -- 要素剩余的部分                            
                    GetOverObjWithoutRepeat(overPole, yzqCompare, twallCompare, overThingsList, overThings)
                    ' overThings stays Nothing unless GetOverObjWithoutRepeat assigns it, so both
                    ' Nothing and an empty list mean this layer adds nothing.
                    If (Not overThings Is Nothing AndAlso overThings.Count > 0) Then
                        For Each overThing As CptLib.OverObjClass In overThings
                            ' Pieces without an element id are skipped, because both the
                            ' class-name lookup and the col3DCheckId key depend on the id.
                            If IsDBNull(overThing.id) = True OrElse overThing.id = 0 Then
                                Continue For
                            End If
                            ' thickness is filled by IsCross and is only read when IsCross returns
                            ' True.
                            Dim thickness As Integer = 0

                            ' Only pieces whose height range crosses the pole range contribute
                            ' anything, including the id record below.
                            If (IsCross(poleUpHeight, poleDownHeight, overThing.upHeight, overThing.downHeight, thickness) = True) Then
                                ' The category comes from the element's class-name property in the
                                ' document, not from the cross collection it arrived in, so a
                                ' piece is summed by what the element is.
                                Dim typeName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overThing.id)), m_doc, "类名")
                                ' Walls and TJBZM share twallVol, and TGJ and TYS share yzqVol.
                                ' Any other class name adds to no total, yet its id is still
                                ' recorded below. Each addition is plan area times thickness; for
                                ' example, area 0.2 with thickness 600 adds 120.
                                If (typeName = GraphySymbol.TWALL OrElse typeName = GraphySymbol.TJBZM) Then
                                    twallVol = twallVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYZ) Then
                                    yzzVol = yzzVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYZBJ) Then
                                    yzlVol = yzlVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TGJ OrElse typeName = GraphySymbol.TYS) Then
                                    yzqVol = yzqVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TSY) Then
                                    yzbVol = yzbVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYHL) Then
                                    yzneqVol = yzneqVol + overThing.obj.CalcArea * thickness
                                End If
                                '主要是将墙体/结构柱/一线两面 的体积计入到3D实体导致的同墙体构造柱/一线两面单独重复计算的情况的【根据ID号】
                                If (col3DCheckId.Contains(overThing.id.ToString) = False) Then
                                    ' The id, as text, is the key. Checking Contains first avoids
                                    ' the exception Collection.Add raises on a duplicate key, so
                                    ' an element crossing several layers is recorded once, even
                                    ' though its volume is added each time.
                                    col3DCheckId.Add(overThing.id, overThing.id.ToString)
                                End If
                            End If
                        Next
                    End If
                Next
            End If '存在楼层面
        End If '存在点、构造柱、剪力墙和结构柱中的任意一个
    End Sub

    ''' <summary>
    ''' Same accumulation as the overload above, but the vertical range comes from abUpheight and
    ''' abDownheight as given, with no document lookup and no ultra-height trimming.
    ''' </summary>
    Private Sub GetGZZWallVolume(pole As Autodesk.Revit.DB.Element, poleAreaGraphy As CadLib.GraphicsBlock,
                                 abUpheight As Double, abDownheight As Double,
                                 colCrossYZZ As Collection, colCrossYZL As Collection, colCrossYZQ As Collection,
                                 colCrossTwall As Collection, ByRef twallParam As List(Of CptLib.OverObjClass), ByRef yzzVol As Double, ByRef yzlVol As Double,
                                 ByRef yzqVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection,
                                 ByRef yzbVol As Double, colCrossYZB As Collection, ByRef yzneqVol As Double)
        If (Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0) OrElse
            (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse
                (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) Then

            Dim yzqCompare As New Collection
            yzqCompare.Add(GraphySymbol.TYZ, GraphySymbol.TYZ)
            yzqCompare.Add(GraphySymbol.TGJ, GraphySymbol.TGJ)
            yzqCompare.Add(GraphySymbol.TYS, GraphySymbol.TYS)
            yzqCompare.Add(GraphySymbol.TYZBJ, GraphySymbol.TYZBJ)
            yzqCompare.Add(GraphySymbol.TSY, GraphySymbol.TSY)
            yzqCompare.Add(GraphySymbol.TYHL, GraphySymbol.TYHL)

            Dim twallCompare As New Collection
            twallCompare.Add(GraphySymbol.TWALL, GraphySymbol.TWALL)
            twallCompare.Add(GraphySymbol.TJBZM, GraphySymbol.TJBZM)

            ' The level areas are gathered from the pole footprint exactly as in the other
            ' overload. abUpheight and abDownheight are not passed here; they bound only overPole
            ' and the IsCross test.
            Dim levelAreaGraphys As List(Of LevelAreaGraphy) = GetLevelAreaGraphyWithWall(pole, 1, poleAreaGraphy, Nothing, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossTwall, twallParam, colCrossYZB)
            Dim areaGraphyList As List(Of List(Of LevelAreaGraphy)) = OrderAreaGraphysByElevation(levelAreaGraphys)
            If (Not areaGraphyList Is Nothing AndAlso areaGraphyList.Count > 0) Then
                '围杆的，用于排除重复体积中的杆本身占到的体积，所以，这个只有一个strObj
                '用于判断该strObj与其他层面中的要素是否存在偏差
                Dim overPole As New CptLib.OverObjClass
                overPole.obj = poleAreaGraphy
                ' The supplied heights replace the pole's own, so the caller decides which span
                ' counts.
                overPole.upHeight = abUpheight
                overPole.downHeight = abDownheight
                overPole.id = pole.Id.IntegerValue  '利用ID将strObj的所有相关构造柱/墙体一次性读取
                '将每层的要素筛选出来，并与上层的要素比较，得到新的集合，用于下次比较                    
                For Each layerObjs In areaGraphyList
                    If (layerObjs.Count = 0) Then Continue For
                    Dim overThingsList As New List(Of CptLib.OverObjClass)   '用于获取排除临时线是的3D要素体积【一线两面剩余的体积】

                    For Each layerObj In layerObjs
                        Dim isCrossOverThings As New CptLib.OverObjClass
                        isCrossOverThings.obj = layerObj.areaGraphy
                        isCrossOverThings.upHeight = layerObj.upheight
                        isCrossOverThings.downHeight = layerObj.downheight
                        isCrossOverThings.id = layerObj.elem.Id.IntegerValue
                        overThingsList.Add(isCrossOverThings)
                    Next
                    '3D要素的搭接部分必须要扣除
                    Dim overThings As List(Of CptLib.OverObjClass) = Nothing
                    '判断杆上面的构造柱/墙体/一线两面预留洞和3D要素（结构柱/墙体/剪力墙）之间是否相交, 此处获取的只有交集需要排除的
                    'overThings为杆和构造柱墙体相交叉后 -- 要素剩余的部分                            
                    GetOverObjWithoutRepeat(overPole, yzqCompare, twallCompare, overThingsList, overThings)
                    If (Not overThings Is Nothing AndAlso overThings.Count > 0) Then
                        For Each overThing As CptLib.OverObjClass In overThings
                            If IsDBNull(overThing.id) = True OrElse overThing.id = 0 Then
                                Continue For
                            End If
                            Dim thickness As Integer = 0

                            ' The overlap test uses the supplied range, so a piece outside
                            ' abDownheight to abUpheight adds nothing, even when it lies within
                            ' the pole footprint.
                            If (IsCross(abUpheight, abDownheight, overThing.upHeight, overThing.downHeight, thickness) = True) Then
                                Dim typeName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overThing.id)), m_doc, "类名")
                                If (typeName = GraphySymbol.TWALL OrElse typeName = GraphySymbol.TJBZM) Then
                                    twallVol = twallVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYZ) Then
                                    yzzVol = yzzVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYZBJ) Then
                                    yzlVol = yzlVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TGJ OrElse typeName = GraphySymbol.TYS) Then
                                    yzqVol = yzqVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TSY) Then
                                    yzbVol = yzbVol + overThing.obj.CalcArea * thickness
                                ElseIf (typeName = GraphySymbol.TYHL) Then
                                    yzneqVol = yzneqVol + overThing.obj.CalcArea * thickness
                                End If
                                '主要是将墙体/结构柱/一线两面 的体积计入到3D实体导致的同墙体构造柱/一线两面单独重复计算的情况的【根据ID号】
                                If (col3DCheckId.Contains(overThing.id.ToString) = False) Then
                                    ' col3DCheckId is shared with the other methods, so an id
                                    ' already recorded by any of them is not added again.
                                    col3DCheckId.Add(overThing.id, overThing.id.ToString)
                                End If
                            End If
                        Next
                    End If
                Next
            End If '存在楼层面
        End If '存在点、构造柱、剪力墙和结构柱中的任意一个
    End Sub

    ''' <summary>
    ''' Runs the same overlap summing once per entry of colGZZMYCParam. Each entry supplies its own
    ''' footprint and height range, while the pole supplies only the id on overPole. The totals and
    ''' col3DCheckId gather across all entries.
    ''' </summary>
    Private Sub GetGZZMYCWallVolume(pole As Autodesk.Revit.DB.Element, colGZZMYCParam As Collection,
                                    colCrossYZZ As Collection, colCrossYZL As Collection, colCrossYZQ As Collection,
                                    colCrossTwall As Collection, isUltra As Boolean, ultraCondition As Double,
                                    ByRef twallParam As List(Of CptLib.OverObjClass), ByRef yzzVol As Double, ByRef yzlVol As Double,
                                    ByRef yzqVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection,
                                    ByRef yzbVol As Double, colCrossYZB As Collection, ByRef yzneqVol As Double)
        If (Not colCrossTwall Is Nothing AndAlso colCrossTwall.Count <> 0) OrElse
            (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse
                (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) Then
            ' Each entry is assigned from Object to a LevelAreaGraphy variable, so every entry
            ' must be convertible to LevelAreaGraphy.
            For Each gzzMYCParamObj In colGZZMYCParam
                Dim myc As LevelAreaGraphy = gzzMYCParamObj
                Dim mycUpheight As Double = myc.upheight
                Dim mycDownheight As Double = myc.downheight
                Dim mycAreaGraphy As GraphicsBlock = myc.areaGraphy
                If (isUltra = True) Then
                    ' Ultra trimming here is measured from downHeight, not from the entry's own
                    ' bottom. Example with downHeight 0 and ultraCondition 3.6: an entry spanning
                    ' 0 to 3 is skipped, one spanning 2.8 to 6 is clipped to 3.6 to 6, and one
                    ' spanning 4 to 6 is kept as is.
                    If (mycUpheight <= downHeight + ultraCondition) Then      '超高杆的，如果比基准面还低，不拉通，继续下一次循环
                        Continue For
                    Else
                        If (mycDownheight <= downHeight + ultraCondition) Then    '超高杆的，上端可以高的，下端必须低，则下端改为上端一致
                            mycDownheight = downHeight + ultraCondition
                        End If
                    End If
                End If
                ' The comparison sets are rebuilt for every entry. They hold the same names as in
                ' the other methods; only the order of adding differs.
                Dim yzqCompare As New Collection
                yzqCompare.Add(GraphySymbol.TYZ, GraphySymbol.TYZ)
                yzqCompare.Add(GraphySymbol.TYZBJ, GraphySymbol.TYZBJ)
                yzqCompare.Add(GraphySymbol.TGJ, GraphySymbol.TGJ)
                yzqCompare.Add(GraphySymbol.TYS, GraphySymbol.TYS)
                yzqCompare.Add(GraphySymbol.TSY, GraphySymbol.TSY)
                yzqCompare.Add(GraphySymbol.TYHL, GraphySymbol.TYHL)

                Dim twallCompare As New Collection
                twallCompare.Add(GraphySymbol.TWALL, GraphySymbol.TWALL)
                twallCompare.Add(GraphySymbol.TJBZM, GraphySymbol.TJBZM)

                ' Unlike the pole-based methods, this call also passes the entry's heights, after
                ' any clipping, to GetLevelAreaGraphyWithWall.
                Dim levelAreaGraphys As List(Of LevelAreaGraphy) = GetLevelAreaGraphyWithWall(pole, 1, mycAreaGraphy, mycUpheight, mycDownheight, Nothing, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossTwall, twallParam, colCrossYZB)
                Dim areaGraphyList As List(Of List(Of LevelAreaGraphy)) = OrderAreaGraphysByElevation(levelAreaGraphys)
                If (Not areaGraphyList Is Nothing AndAlso areaGraphyList.Count > 0) Then
                    '围杆的，用于排除重复体积中的杆本身占到的体积，所以，这个只有一个strObj
                    '用于判断该strObj与其他层面中的要素是否存在偏差
                    Dim overPole As New CptLib.OverObjClass
                    overPole.obj = mycAreaGraphy
                    overPole.upHeight = mycUpheight
                    overPole.downHeight = mycDownheight
                    ' The pole id, not an entry id, identifies overPole, so every entry is
                    ' intersected under the same owner id.
                    overPole.id = pole.Id.IntegerValue  '利用ID将strObj的所有相关构造柱/墙体一次性读取
                    '将每层的要素筛选出来，并与上层的要素比较，得到新的集合，用于下次比较                    
                    For Each layerObjs In areaGraphyList
                        If (layerObjs.Count = 0) Then Continue For
                        Dim overThingsList As New List(Of CptLib.OverObjClass)   '用于获取排除临时线是的3D要素体积【一线两面剩余的体积】

                        For Each layerObj In layerObjs
                            Dim isCrossOverThings As New CptLib.OverObjClass
                            isCrossOverThings.obj = layerObj.areaGraphy
                            isCrossOverThings.upHeight = layerObj.upheight
                            isCrossOverThings.downHeight = layerObj.downheight
                            isCrossOverThings.id = layerObj.elem.Id.IntegerValue
                            overThingsList.Add(isCrossOverThings)
                        Next
                        '3D要素的搭接部分必须要扣除
                        Dim overThings As List(Of CptLib.OverObjClass) = Nothing
                        '判断杆上面的构造柱/墙体/一线两面预留洞和3D要素（结构柱/墙体/剪力墙）之间是否相交, 此处获取的只有交集需要排除的
                        'overThings为杆和构造柱墙体相交叉后 -- 要素剩余的部分                            
                        GetOverObjWithoutRepeat(overPole, yzqCompare, twallCompare, overThingsList, overThings)
                        If (Not overThings Is Nothing AndAlso overThings.Count > 0) Then
                            For Each overThing As CptLib.OverObjClass In overThings
                                If IsDBNull(overThing.id) = True OrElse overThing.id = 0 Then
                                    Continue For
                                End If
                                Dim thickness As Integer = 0

                                ' The tested range is the entry's range after clipping, so the
                                ' clipping above limits which pieces count.
                                If (IsCross(mycUpheight, mycDownheight, overThing.upHeight, overThing.downHeight, thickness) = True) Then
                                    Dim typeName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overThing.id)), m_doc, "类名")
                                    If (typeName = GraphySymbol.TWALL OrElse typeName = GraphySymbol.TJBZM) Then
                                        twallVol = twallVol + overThing.obj.CalcArea * thickness
                                    ElseIf (typeName = GraphySymbol.TYZ) Then
                                        yzzVol = yzzVol + overThing.obj.CalcArea * thickness
                                    ElseIf (typeName = GraphySymbol.TYZBJ) Then
                                        yzlVol = yzlVol + overThing.obj.CalcArea * thickness
                                    ElseIf (typeName = GraphySymbol.TGJ OrElse typeName = GraphySymbol.TYS) Then
                                        yzqVol = yzqVol + overThing.obj.CalcArea * thickness
                                    ElseIf (typeName = GraphySymbol.TSY) Then
                                        yzbVol = yzbVol + overThing.obj.CalcArea * thickness
                                    ElseIf (typeName = GraphySymbol.TYHL) Then
                                        yzneqVol = yzneqVol + overThing.obj.CalcArea * thickness
                                    End If
                                    '主要是将墙体/结构柱/一线两面 的体积计入到3D实体导致的同墙体构造柱/一线两面单独重复计算的情况的【根据ID号】
                                    If (col3DCheckId.Contains(overThing.id.ToString) = False) Then
                                        ' Ids collected here join those from the pole-based
                                        ' methods in the same col3DCheckId.
                                        col3DCheckId.Add(overThing.id, overThing.id.ToString)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If '存在楼层面
            Next
        End If '存在点、构造柱、剪力墙和结构柱中的任意一个
    End Sub

End Class
