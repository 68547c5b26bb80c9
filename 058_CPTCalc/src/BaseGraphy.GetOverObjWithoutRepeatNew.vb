' Splits the plan area of curOverObj into the closed regions that CloseClassNew finds among its
' outline and those of the objects in ObjParam. For each region whose interior point lies inside
' curOverObj, it gives every height band to one overlapping object and returns the results as
' OverObjClass entries that reuse that object's id. All three overloads follow the same path:
' GetHeight builds the descending cut heights, the outlines are drawn into a
' GraphicsBlockDataClass, duplicates are removed, regions are extracted and each region is tested
' through its interior point. The eight-argument overload also draws holes, skips objects whose
' hole covers the point, and ranks five name collections instead of two.
Imports CadLib.PubModule
Imports CadLib.CADOperator
Imports CadLib.CADSystem
Imports CadLib.CADFileData
Imports CadLib.CADEnums
Imports CadLib.CADSysRecord
Imports GraphicsMathLib.GraphicsMath
Imports GraphicsMathLib.PubClass
Imports System.Math
Imports GraphicsMathLib
Imports ConvertComponent.CCommon
Imports CptLib
Imports CptLib.CptDocument
Imports CommonLib
Imports RevitLib.RevitDBOClass
Imports RevitLib
Imports RevitLib.RevitOperator
Imports CadLib.PubClass
Imports CptLib.PubModule
Imports CptLib.BaseClass.BaseGraphy
Imports Computational
Imports RevitLib.RevitPubClass
Imports CadLib.CADOverlay
Imports CptLib.Angui.Angui
Imports Autodesk.Revit.DB
Imports GraphicsMathLib.PubModule
Imports LockClass
Imports CptLib.Tb.TbClass
Imports CptLib.BaseClass.BaseGroovePage
Imports VBA = Microsoft.VisualBasic

Partial Public Class BaseGraphy
    ''' <summary>
    ''' 获取所有重叠构建（直接引用原来的id，不进行新增构建，可能产生面积偏差）
    ''' </summary>
    Public Sub GetOverObjWithoutRepeatNew(ByVal curOverObj As OverObjClass,
     ByVal colClassname1 As VBA.Collection, ByVal colClassname2 As VBA.Collection, ByVal ObjParam As VBA.Collection, ByRef reObjParam As VBA.Collection)

        ' With no other objects there is nothing to overlap, so reObjParam is left untouched, not
        ' even reset to an empty collection; callers must not rely on it being assigned.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If

        ' The returned heights are distinct and sorted from highest to lowest; each pair of
        ' neighbours forms one band that is assigned separately below.
        Dim LevelHeight As Double() = GetHeight(curOverObj, ObjParam)

        ''将房间、楼板、核心筒基体绘制到临时图上
        Dim TmpGBD As New GraphicsMathLib.GraphicsBlockDataClass
        ' The current object and every candidate go into one temporary drawing, so the regions
        ' found later are the pieces formed where their outlines cut each other.
        Call TmpGBD.DrawObj(curOverObj.obj, curOverObj.ID)

        ' VBA.Collection is 1-based, hence the loop from 1 to Count.
        For i = 1 To ObjParam.Count
            Dim obj = DirectCast(ObjParam(i), OverObjClass)
            Call TmpGBD.DrawObj(obj.obj, obj.ID)
        Next
        ' reObjParam is only created after the early exit above; from here on every region appends
        ' to the same collection.
        reObjParam = New VBA.Collection

        Dim CloseClassNew As New GraphicsMathLib.CloseClassNew
        Dim reCloseObj() As VBA.Collection = Nothing

        ' Duplicates are removed before SetData, because Tkeylist and BlockInfoDic are handed to
        ' CloseClassNew in the state they have after this call.
        Call TmpGBD.DelSameObj()
        Call CloseClassNew.SetData(TmpGBD.Tkeylist, TmpGBD.BlockInfoDic)
        Call CloseClassNew.GetAllClose(reCloseObj)

        ' No closed region means no overlap to report, and reObjParam stays empty.
        If reCloseObj Is Nothing Then
            Return
        End If

        ''获取所有交集
        For i As Integer = 0 To reCloseObj.Length - 1
            ' ubkID starts at 0 (Nothing for Integer) and is scoped to the region, so its value
            ' carries from one band to the next until a crossing room overwrites it.
            Dim ubkData As CadLib.UnionBlock = Nothing
            Dim ubkID As Integer = Nothing

            ' The raw pieces of region i are joined into one UnionBlock, which becomes the obj of
            ' every entry produced for this region.
            Call CloseClassNew.UnionPsToUnion(reCloseObj(i), ubkData)

            ' A single interior point stands for the whole region in all the containment tests
            ' that follow.
            Dim pIntpt = LayerObjectClass.GetUnionIntPt(ubkData)


            ''先判断闭合区域是否可见
            If Not LayerObjectClass.IsVisible(curOverObj.obj, pIntpt) Then
                ' Regions outside curOverObj are skipped, so every returned piece lies within the
                ' current object's outline.
                Continue For
            End If
            ''重叠的房间 ''只考虑最上面的


            ''先找出所有的核心筒
            Dim overRoom As OverObjClass() = Nothing

            ' overRoom collects the candidates that cover this region; its indexes, not room ids,
            ' later key the band map.
            For j = 1 To ObjParam.Count
                Dim roomobj As OverObjClass = ObjParam(j)

                ' A candidate counts only when the region's interior point lies in it, it fully
                ' contains the region, and IsOverGraphy1 reports an overlap; all three checks must
                ' pass.
                If LayerObjectClass.IsVisible(roomobj.obj, pIntpt) AndAlso
                    LayerObjectClass.IsFullContain(roomobj.obj, ubkData) AndAlso
                    GraphicsMathLib.OverlayClass.IsOverGraphy1(roomobj.obj, ubkData) Then


                    ' The array grows by one slot per match so the new room always lands at the
                    ' last index.
                    If overRoom Is Nothing Then ReDim overRoom(0) Else ReDim Preserve overRoom(overRoom.Length)
                    overRoom(overRoom.Length - 1) = ObjParam(j)
                End If
            Next
            ' A region inside curOverObj that no candidate covers produces no entries.
            If overRoom Is Nothing Then Continue For

            ''下面处理所有的房间的匹对关系
            Dim HouseToClassName As New Dictionary(Of Integer, List(Of OverObjClass))


            ''不重叠
            For j As Integer = 0 To LevelHeight.Count - 2
                ' Heights are stored into Integer variables, so fractional heights are rounded
                ' here, and these rounded values are used both for IsCross and for the stored band
                ' limits.
                Dim iUpHeight As Integer = LevelHeight(j)
                Dim iDownHeight As Integer = LevelHeight(j + 1)

                ''与核心筒交集还未处理
                Dim Cross As Boolean = False
                ''存在相交的楼板 这里做一个优先级
                Dim priority As Integer = Integer.MaxValue '''设置一个最大优先级
                Dim valueindex As Integer = -1 ''代表没有碰到对象
                ' Rooms are scanned in overRoom order; when several qualify equally, that order
                ' decides the pick.
                For k As Integer = 0 To overRoom.Length - 1
                    Dim roomobj = overRoom(k)
                    Dim iCrossHeight As Double = 0.0
                    ' A room takes part only when IsCross reports an intersection with a positive
                    ' height, so a room that merely touches the band at one height is ignored.
                    If IsCross(iUpHeight, iDownHeight, roomobj.upHeight, roomobj.downHeight, iCrossHeight) AndAlso iCrossHeight > 0 Then
                        Cross = True
                        ' The room name is read from the Revit element whose id is stored on the
                        ' object, and it is matched against the class-name collections.
                        Dim ratype As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(roomobj.id)), m_doc, BuiltInParameter.ROOM_NAME)

                        If ratype.Length > 0 Then

                            ' VBA.Collection.Contains tests keys, so the names must be added to
                            ' colClassname1 and colClassname2 as keys. A colClassname1 match ends
                            ' the scan at once and wins the band outright.
                            If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(ratype) Then
                                ubkID = roomobj.id
                                valueindex = k
                                Exit For
                            ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(ratype) Then
                                ' Only the first colClassname2 room is taken with Continue For. A
                                ' later colClassname2 room finds priority already 2 and falls
                                ' through to the height checks below, like an unlisted room.
                                If priority > 2 Then
                                    ubkID = roomobj.id
                                    valueindex = k
                                    priority = 2
                                    Continue For
                                End If
                            End If
                        End If

                        ' A room reaching this point replaces the current pick when it extends
                        ' above or below the band, even if an earlier room was chosen through
                        ' colClassname2. Otherwise it is taken only when nothing has been picked
                        ' yet.
                        If roomobj.upHeight > iUpHeight Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                        If roomobj.downHeight < iDownHeight Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                        If valueindex = -1 Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                    End If
                Next
                ' When rooms cross the band, a room has always been picked, and the band is
                ' stored under that room's key with its ubkID.
                If Cross Then
                    ' Bands run from top to bottom, so a room picked for neighbouring bands meets
                    ' an entry whose downHeight equals this band's top.
                    If HouseToClassName.ContainsKey(valueindex) Then
                        ''同一个Id的高程自动合并掉
                        Dim lstobj = HouseToClassName(valueindex)
                        Dim bjia = False
                        ' Merging edits the stored entry in place. Example: bands 30–20 and 20–10
                        ' both pick overRoom index 0, and the entry 30–20 becomes 30–10 instead of
                        ' adding a second entry.
                        For k As Integer = 0 To lstobj.Count - 1
                            ''这里对已存在的高程进行修改 再添加 逻辑应该简洁些 改成单个的添加
                            If lstobj(k).downHeight = iUpHeight Then
                                lstobj(k).downHeight = iDownHeight
                                bjia = True
                                Exit For
                            End If
                        Next

                        ' A pick that is not adjacent to an earlier band of the same room, such as
                        ' 30–20 and 10–5, becomes a separate entry in the same list.
                        If Not bjia Then
                            Dim newobj As New OverObjClass
                            newobj.obj = ubkData
                            newobj.ID = ubkID
                            newobj.upHeight = iUpHeight
                            newobj.downHeight = iDownHeight
                            lstobj.Add(newobj)
                        End If
                    Else
                        ' The first band for this room index starts a new list, and the entry
                        ' carries the region's geometry with the picked room's id.
                        Dim close As New List(Of OverObjClass)
                        Dim newobj As New OverObjClass
                        newobj.obj = ubkData
                        newobj.ID = ubkID
                        newobj.upHeight = iUpHeight
                        newobj.downHeight = iDownHeight
                        close.Add(newobj)
                        HouseToClassName.Add(valueindex, close)
                    End If
                End If
            Next

            ' Each region's map is flushed into reObjParam before the next region, so entries from
            ' different regions are never merged with each other.
            For Each lstOver As List(Of OverObjClass) In HouseToClassName.Values
                For Each obj As OverObjClass In lstOver
                    reObjParam.Add(obj)
                Next
            Next
        Next


    End Sub

    ''' <summary>
    ''' Same region and band assignment as the two-name overload, but with holes taken into account
    ''' and five ranked name collections, where a lower number wins.
    ''' </summary>
    Public Sub GetOverObjWithoutRepeatNew(ByVal curOverObj As OverObjClass, ByVal colClassname1 As VBA.Collection,
      ByVal colClassname2 As VBA.Collection, ByVal colClassname3 As VBA.Collection,
        ByVal colClassname4 As VBA.Collection, ByVal colClassname5 As VBA.Collection, ByVal ObjParam As VBA.Collection, ByRef reObjParam As VBA.Collection)
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If
        Dim LevelHeight As Double() = GetHeight(curOverObj, ObjParam)
        ' Called before drawing, with fixed arguments 1 and 99.
        Call GraphicsMathLib.PubModule.CadObj.GetRealFno(1, 99)

        ''将房间、楼板、核心筒基体绘制到临时图上
        Dim TmpGBD As New GraphicsMathLib.GraphicsBlockDataClass
        Call TmpGBD.DrawObj(curOverObj.obj, curOverObj.ID)

        ' Holes are drawn with id 0 so their outlines also cut the regions, which lets a region
        ' inside a hole be told apart from the rest of the object.
        For i = 1 To ObjParam.Count
            Dim obj = DirectCast(ObjParam(i), OverObjClass)
            Call TmpGBD.DrawObj(obj.obj, obj.ID)
            If obj.holes IsNot Nothing AndAlso obj.holes.Length > 0 Then
                For Each hole As CadLib.GraphicsBlock In obj.holes
                    TmpGBD.DrawObj(hole, 0)
                Next
            End If
        Next
        reObjParam = New VBA.Collection

        Dim CloseClassNew As New GraphicsMathLib.CloseClassNew
        Dim reCloseObj() As VBA.Collection = Nothing

        Call TmpGBD.DelSameObj()
        Call CloseClassNew.SetData(TmpGBD.Tkeylist, TmpGBD.BlockInfoDic)
        Call CloseClassNew.GetAllClose(reCloseObj)

        If reCloseObj Is Nothing Then
            Return
        End If

        ''获取所有交集
        For i As Integer = 0 To reCloseObj.Length - 1
            Dim ubkData As CadLib.UnionBlock = Nothing

            Call CloseClassNew.UnionPsToUnion(reCloseObj(i), ubkData)

            Dim pIntpt = LayerObjectClass.GetUnionIntPt(ubkData)


            ''先判断闭合区域是否可见
            If Not LayerObjectClass.IsVisible(curOverObj.obj, pIntpt) Then
                Continue For
            End If
            ''重叠的房间 ''只考虑最上面的


            ''先找出所有的核心筒
            Dim overRoom As OverObjClass() = Nothing

            For j = 1 To ObjParam.Count
                Dim roomobj As OverObjClass = ObjParam(j)

                ' Unlike the other overloads, the overlap test here also accepts a region that
                ' IsSamegjGraphy reports as the same shape as the room.
                If LayerObjectClass.IsVisible(roomobj.obj, pIntpt) AndAlso
                    LayerObjectClass.IsFullContain(roomobj.obj, ubkData) Then


                    If LayerObjectClass.IsSamegjGraphy(roomobj.obj, DirectCast(ubkData, CadLib.GraphicsBlock)) OrElse
                    GraphicsMathLib.OverlayClass.IsOverGraphy1(roomobj.obj, ubkData) Then
                        ''根据需求 开洞部分不统计到指定构建自己的面积中 不扣除。
                        Dim isholes As Boolean = False
                        ' If the region's interior point falls in any hole of this room, the room
                        ' is left out for the region, so the opening is not counted in that room's
                        ' area.
                        If roomobj.holes IsNot Nothing AndAlso roomobj.holes.Length > 0 Then

                            For Each hole As CadLib.GraphicsBlock In roomobj.holes
                                If LayerObjectClass.IsVisible(hole, pIntpt) Then
                                    isholes = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not isholes Then
                            If overRoom Is Nothing Then ReDim overRoom(0) Else ReDim Preserve overRoom(overRoom.Length)
                            overRoom(overRoom.Length - 1) = ObjParam(j)
                        End If

                    End If

                End If
            Next
            If overRoom Is Nothing Then Continue For

            ''下面处理所有的房间的匹对关系
            Dim HouseToClassName As New Dictionary(Of Integer, List(Of OverObjClass))


            ''不重叠
            For j As Integer = 0 To LevelHeight.Count - 2
                Dim iUpHeight As Integer = LevelHeight(j)
                Dim iDownHeight As Integer = LevelHeight(j + 1)

                ''与核心筒交集还未处理
                Dim Cross As Boolean = False
                ''存在相交的楼板 这里做一个优先级
                Dim priority As Integer = Integer.MaxValue '''设置一个最大优先级
                Dim valueindex As Integer = -1 ''代表没有碰到对象
                ' id1 is reset to 0 for every band; 0 means no room picked yet, so the fallback
                ' below only fires once per band.
                Dim id1 As Integer = 0
                For k As Integer = 0 To overRoom.Length - 1
                    Dim roomobj = overRoom(k)
                    Dim iCrossHeight As Double = 0.0
                    If IsCross(iUpHeight, iDownHeight, roomobj.upHeight, roomobj.downHeight, iCrossHeight) AndAlso iCrossHeight > 0 Then
                        Cross = True
                        Dim ratype As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(roomobj.id)), m_doc, BuiltInParameter.ROOM_NAME)

                        If ratype.Length > 0 Then
                            ' Matches are checked from colClassname1 to colClassname5, and each
                            ' later level is taken only when it beats the current priority.
                            ' Example: unlisted room A is picked first by the fallback with
                            ' priority still at its maximum, then room B in colClassname3 sets
                            ' priority 3 and replaces A.
                            If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(ratype) Then
                                id1 = roomobj.id
                                priority = 1
                                valueindex = k
                                Exit For
                            ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(ratype) AndAlso priority > 2 Then
                                id1 = roomobj.id
                                priority = 2
                                valueindex = k
                            ElseIf colClassname3 IsNot Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(ratype) AndAlso priority > 3 Then
                                id1 = roomobj.id
                                priority = 3
                                valueindex = k
                            ElseIf colClassname4 IsNot Nothing AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(ratype) AndAlso priority > 4 Then
                                id1 = roomobj.id
                                priority = 4
                                valueindex = k
                            ElseIf colClassname5 IsNot Nothing AndAlso colClassname5.Count > 0 AndAlso colClassname5.Contains(ratype) AndAlso priority > 5 Then
                                id1 = roomobj.id
                                priority = 5
                                valueindex = k
                            End If
                        End If
                        ' Unlisted rooms never replace an earlier pick here, unlike the two-name
                        ' overloads, where the rooms' height extents can override it.
                        If id1 = 0 Then
                            id1 = roomobj.id
                            valueindex = k
                        End If
                    End If
                Next
                ' A band where no room was picked is dropped here rather than stored under
                ' key -1.
                If Cross AndAlso valueindex <> -1 Then
                    ' The merging is the same as in the two-name overload: an entry whose bottom
                    ' equals this band's top is extended downward.
                    If HouseToClassName.ContainsKey(valueindex) Then
                        ''同一个Id的高程自动合并掉
                        Dim lstobj = HouseToClassName(valueindex)
                        Dim bjia = False
                        For k As Integer = 0 To lstobj.Count - 1
                            ''这里对已存在的高程进行修改 再添加 逻辑应该简洁些 改成单个的添加
                            If lstobj(k).downHeight = iUpHeight Then
                                lstobj(k).downHeight = iDownHeight
                                bjia = True
                                Exit For
                            End If
                        Next

                        If Not bjia Then
                            Dim newobj As New OverObjClass
                            newobj.obj = ubkData
                            newobj.ID = id1
                            newobj.upHeight = iUpHeight
                            newobj.downHeight = iDownHeight
                            lstobj.Add(newobj)
                        End If
                    Else
                        Dim close As New List(Of OverObjClass)
                        Dim newobj As New OverObjClass
                        newobj.obj = ubkData
                        newobj.ID = id1
                        newobj.upHeight = iUpHeight
                        newobj.downHeight = iDownHeight
                        close.Add(newobj)
                        HouseToClassName.Add(valueindex, close)
                    End If
                End If
            Next

            ' Entries for all picked room indexes of this region are appended, and the order
            ' follows the dictionary's insertion order.
            For Each lstOver As List(Of OverObjClass) In HouseToClassName.Values
                For Each obj As OverObjClass In lstOver
                    reObjParam.Add(obj)
                Next
            Next
        Next


    End Sub

    ''' <summary>
    ''' 高度绘制空间  需要注意的是如果 有的楼层没有相同层高相同房间信息的则计算不到
    ''' </summary>
    Function GetHeight(ByVal curOverObj As OverObjClass, ByVal colLevelGraphy As VBA.Collection) As Double()
        ' The list starts with curOverObj's own top and bottom, so it is never Nothing inside the
        ' loop and always contains both limits.
        Dim LevelHeight As Double() = Nothing
        ReDim LevelHeight(1)
        LevelHeight(0) = curOverObj.upHeight
        LevelHeight(1) = curOverObj.downHeight

        ' Each object adds its upHeight and downHeight only when they lie within curOverObj's
        ' range and are not already listed.
        For Each stairObj As OverObjClass In colLevelGraphy
            If LevelHeight Is Nothing Then
                ReDim LevelHeight(1)
                LevelHeight(0) = stairObj.upHeight
                LevelHeight(1) = stairObj.downHeight
            Else
                Dim bhasupl = False
                Dim bhasdownl = False
                ' A height above curOverObj's top or below its bottom is treated as already
                ' present, so it never becomes a cut height. Heights exactly at either limit are
                ' found in the list instead.
                If stairObj.upHeight > curOverObj.upHeight OrElse stairObj.upHeight < curOverObj.downHeight Then
                    bhasupl = True
                End If

                If stairObj.downHeight > curOverObj.upHeight OrElse stairObj.downHeight < curOverObj.downHeight Then
                    bhasdownl = True
                End If
                ' The scan stops as soon as both heights are known, and only exact equality counts
                ' as a match.
                For Each iCuttingH In LevelHeight
                    If bhasupl Then
                        If bhasdownl Then Exit For
                    End If
                    If iCuttingH = stairObj.upHeight Then
                        bhasupl = True
                    End If
                    If iCuttingH = stairObj.downHeight Then
                        bhasdownl = True
                    End If
                Next

                ' Example: current 30–0, objects 20–10 and 40–5 add 20, 10 and 5; 40 lies outside
                ' the range and is skipped.
                If Not bhasupl Then
                    ReDim Preserve LevelHeight(LevelHeight.Length)
                    LevelHeight(LevelHeight.Length - 1) = stairObj.upHeight
                End If

                If Not bhasdownl Then
                    ReDim Preserve LevelHeight(LevelHeight.Length)
                    LevelHeight(LevelHeight.Length - 1) = stairObj.downHeight
                End If
            End If
        Next
        ' This pass removes repeats by exact value while keeping the first occurrence; the
        ' ArrayList only tracks values already seen.
        Dim ialist As New ArrayList
        Dim reLevelHeight As Double() = Nothing
        If LevelHeight IsNot Nothing Then
            For i = 0 To LevelHeight.Length - 1
                If ialist.Contains(LevelHeight(i)) = False Then
                    ialist.Add(LevelHeight(i))
                    If reLevelHeight Is Nothing Then
                        ReDim reLevelHeight(0)
                    Else
                        ReDim Preserve reLevelHeight(reLevelHeight.Length)
                    End If
                    reLevelHeight(reLevelHeight.Length - 1) = LevelHeight(i)
                End If
            Next
        End If
        LevelHeight = reLevelHeight

        ''从高到低排序
        If LevelHeight IsNot Nothing Then

            ' A simple exchange sort puts the values in descending order. The example above gives
            ' 30, 20, 10, 5, 0, which the callers read as bands 30–20, 20–10, 10–5 and 5–0.
            For i As Integer = 0 To LevelHeight.Length - 2
                For j As Integer = i + 1 To LevelHeight.Length - 1
                    Dim dmp As Double = 0
                    If LevelHeight(i) < LevelHeight(j) Then
                        dmp = LevelHeight(i)
                        LevelHeight(i) = LevelHeight(j)
                        LevelHeight(j) = dmp
                    End If
                Next
            Next
        End If
        ' If curOverObj's top equals its bottom and no other height is added, a single value is
        ' returned, and callers then find no band to process.
        Return LevelHeight
    End Function


    ''' <summary>
    ''' 获取所有重叠构建（直接引用原来的id，不进行新增构建，可能产生面积偏差）
    ''' </summary>
    Public Sub GetOverObjWithoutRepeatNew(ByVal curOverObj As OverObjClass,
     ByVal colClassname1 As VBA.Collection, ByVal colClassname2 As VBA.Collection, ByVal ObjParam As List(Of OverObjClass), ByRef reObjParam As List(Of OverObjClass))

        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Return
        End If

        ' This overload takes typed lists instead of VBA collections and otherwise repeats the
        ' two-name logic, including the band picking and merging rules.
        Dim LevelHeight As Double() = GetHeight(curOverObj, ObjParam)

        ''将房间、楼板、核心筒基体绘制到临时图上
        Dim TmpGBD As New GraphicsMathLib.GraphicsBlockDataClass
        Call TmpGBD.DrawObj(curOverObj.obj, curOverObj.ID)

        ' Holes are not drawn here, so openings are neither separated nor excluded in this
        ' overload.
        For Each obj As OverObjClass In ObjParam
            Call TmpGBD.DrawObj(obj.obj, obj.ID)
        Next

        reObjParam = New List(Of OverObjClass)

        Dim CloseClassNew As New GraphicsMathLib.CloseClassNew
        Dim reCloseObj() As VBA.Collection = Nothing

        Call TmpGBD.DelSameObj()
        Call CloseClassNew.SetData(TmpGBD.Tkeylist, TmpGBD.BlockInfoDic)
        Call CloseClassNew.GetAllClose(reCloseObj)

        If reCloseObj Is Nothing Then
            Return
        End If

        ''获取所有交集
        For i As Integer = 0 To reCloseObj.Length - 1
            Dim ubkData As CadLib.UnionBlock = Nothing
            Dim ubkID As Integer = Nothing

            Call CloseClassNew.UnionPsToUnion(reCloseObj(i), ubkData)

            Dim pIntpt = LayerObjectClass.GetUnionIntPt(ubkData)

            ''先判断闭合区域是否可见
            If Not LayerObjectClass.IsVisible(curOverObj.obj, pIntpt) Then
                Continue For
            End If
            ''重叠的房间 ''只考虑最上面的


            ''先找出所有的核心筒
            Dim overRoom As OverObjClass() = Nothing

            ' Candidates are tested in list order, which also fixes their index in overRoom and so
            ' the dictionary keys below.
            For Each roomobj As OverObjClass In ObjParam
                If LayerObjectClass.IsVisible(roomobj.obj, pIntpt) AndAlso
                    LayerObjectClass.IsFullContain(roomobj.obj, ubkData) AndAlso
                    GraphicsMathLib.OverlayClass.IsOverGraphy1(roomobj.obj, ubkData) Then


                    If overRoom Is Nothing Then ReDim overRoom(0) Else ReDim Preserve overRoom(overRoom.Length)
                    overRoom(overRoom.Length - 1) = roomobj
                End If
            Next
            If overRoom Is Nothing Then Continue For

            ''下面处理所有的房间的匹对关系
            Dim HouseToClassName As New Dictionary(Of Integer, List(Of OverObjClass))


            ''不重叠
            For j As Integer = 0 To LevelHeight.Count - 2
                ' As in the other overloads, Integer storage rounds fractional heights before they
                ' are compared and stored.
                Dim iUpHeight As Integer = LevelHeight(j)
                Dim iDownHeight As Integer = LevelHeight(j + 1)

                ''与核心筒交集还未处理
                Dim Cross As Boolean = False
                ''存在相交的楼板 这里做一个优先级
                Dim priority As Integer = Integer.MaxValue '''设置一个最大优先级
                Dim valueindex As Integer = -1 ''代表没有碰到对象
                ' Band picking matches the first overload: a colClassname1 room wins at once, the
                ' first colClassname2 room is held, and later rooms that extend beyond the band
                ' replace the pick.
                For k As Integer = 0 To overRoom.Length - 1
                    Dim roomobj = overRoom(k)
                    Dim iCrossHeight As Double = 0.0
                    If IsCross(iUpHeight, iDownHeight, roomobj.upHeight, roomobj.downHeight, iCrossHeight) AndAlso iCrossHeight > 0 Then
                        Cross = True
                        Dim ratype As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(roomobj.id)), m_doc, BuiltInParameter.ROOM_NAME)

                        If ratype.Length > 0 Then

                            If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(ratype) Then
                                ubkID = roomobj.id
                                valueindex = k
                                Exit For
                            ElseIf colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(ratype) Then
                                If priority > 2 Then
                                    ubkID = roomobj.id
                                    valueindex = k
                                    priority = 2
                                    Continue For
                                End If
                            End If
                        End If

                        If roomobj.upHeight > iUpHeight Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                        If roomobj.downHeight < iDownHeight Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                        If valueindex = -1 Then
                            ubkID = roomobj.id
                            valueindex = k
                        End If
                    End If
                Next
                ' Whenever Cross is set, some room has been picked, so valueindex is a valid
                ' overRoom index here.
                If Cross Then
                    If HouseToClassName.ContainsKey(valueindex) Then
                        ''同一个Id的高程自动合并掉
                        Dim lstobj = HouseToClassName(valueindex)
                        Dim bjia = False
                        For k As Integer = 0 To lstobj.Count - 1
                            ''这里对已存在的高程进行修改 再添加 逻辑应该简洁些 改成单个的添加
                            If lstobj(k).downHeight = iUpHeight Then
                                lstobj(k).downHeight = iDownHeight
                                bjia = True
                                Exit For
                            End If
                        Next

                        If Not bjia Then
                            Dim newobj As New OverObjClass
                            newobj.obj = ubkData
                            newobj.ID = ubkID
                            newobj.upHeight = iUpHeight
                            newobj.downHeight = iDownHeight
                            lstobj.Add(newobj)
                        End If
                    Else
                        Dim close As New List(Of OverObjClass)
                        Dim newobj As New OverObjClass
                        newobj.obj = ubkData
                        newobj.ID = ubkID
                        newobj.upHeight = iUpHeight
                        newobj.downHeight = iDownHeight
                        close.Add(newobj)
                        HouseToClassName.Add(valueindex, close)
                    End If
                End If
            Next

            ' Results of every visible region are appended to the same List that was created once
            ' before the region loop.
            For Each lstOver As List(Of OverObjClass) In HouseToClassName.Values
                For Each obj As OverObjClass In lstOver
                    reObjParam.Add(obj)
                Next
            Next
        Next


    End Sub

End Class
