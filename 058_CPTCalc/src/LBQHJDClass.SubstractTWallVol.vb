' Computes how much pole and wall volume falls inside one girder's elevation band so it can be
' deducted, accumulating it into the ByRef totals poleVol and tWallVol. It reads the band's
' absolute top and bottom, then gathers crossing poles (priority 1), crossing parallel girders
' held in the class field colGirder (priority 2) and crossing walls that sit under this girder
' (priority 3) as OverObjClass records, which are also appended to objParam. The records are
' grouped by elevation, filtered against the girder region with GetOverObjWithoutRepeat, and each
' surviving overlap adds plan area times overlap height to the matching total. The ids of deducted
' elements go into col3DCheckId, and their area graphics are appended to poleobjs.
Imports Autodesk.Revit.DB
Imports CADLib
Imports GeometryLib
Imports GeometryLib.LineClass
Imports GeometryLib.PointClass
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports ElevationLib
Imports CptLib
Imports CptLib.BaseGraphy
Imports CptLib.CommonTools

Partial Public Class LBQHJDClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 扣减立柱、砖墙体积、实心墙体积
    ''' </summary>
    ''' <param name="girderElem"></param>
    ''' <param name="GriderMidLine"></param>
    ''' <param name="girderAreaGraphy">梁的区域图元，存在编码标识本身</param>
    ''' <param name="colCrossPole">遍历高过本区域的立柱集合</param>
    ''' <param name="colCrossTWall">遍历高过本区域的墙集合</param>
    ''' <param name="poleVol"></param>
    ''' <param name="tWallVol"></param>
    ''' <param name="poleobjs"></param>
    ''' <param name="objParam">遍历区域内的图元集合与高度，是遍历过程中计算得的，还需要增加其他图元</param>
    ''' <param name="col3DCheckId">区域内全扣会被扣除，多个区域只需核算一次</param>
    Private Sub SubstractTWallVol(girderElem As Element,
                                    ByVal GriderMidLine As GraphicsBlock, ByVal girderAreaGraphy As GraphicsBlock,
                       colCrossPole As Microsoft.VisualBasic.Collection, ByVal colCrossTWall As Microsoft.VisualBasic.Collection, ByRef poleVol As Double, ByRef tWallVol As Double, ByRef poleobjs() As GraphicsBlock,
                                   ByRef objParam As Microsoft.VisualBasic.Collection, col3DCheckId As Microsoft.VisualBasic.Collection)
        ' Work is done only when at least one pole or one wall was passed in; otherwise every
        ' ByRef argument is left untouched.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0 OrElse colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count <> 0 Then
            '区域的绝对标高
            Dim MaxZ As Double
            Dim MinZ As Double
            Dim ca As Integer = 0
            Dim cb As Integer = 0
            ' The fourth argument receives the band bottom and the fifth the band top, so cb
            ' becomes MinZ and ca becomes MaxZ.
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, cb, ca)
            MaxZ = CInt(ca)
            MinZ = CInt(cb)
            '梁的绝对标高
            Dim gMaxZ As Double
            Dim gMinZ As Double
            Dim gca As Integer = 0
            Dim gcb As Integer = 0
            ' gMaxZ is later passed to IsAnGirder as the girder measure when each wall is matched
            ' against this girder's midline.
            MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, gcb, gca, m_app)
            gMaxZ = CInt(gca)
            gMinZ = CInt(gcb)

            ' objs holds every candidate for the elevation grouping, while objParam receives the
            ' same records for the caller.
            Dim objs As New List(Of OverObjClass)
            '立柱绝对标高
            If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
                For Each pole As Element In colCrossPole
                    Dim PoleMaxz As Double
                    Dim PoleMinz As Double
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, PoleMaxz, PoleMinz)
                    Dim temp As Integer = 0
                    ' The fifth argument of IsCross receives the overlap height; here it is
                    ' discarded, and a pole that shares no height with the band is skipped.
                    If (IsCross(CInt(PoleMaxz), CInt(PoleMinz), CInt(MaxZ), CInt(MinZ), temp)) Then
                        Dim areaobj As GraphicsBlock = Nothing
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, areaobj)
                        If areaobj IsNot Nothing Then
                            Dim oobj As New CptLib.OverObjClass
                            oobj.obj = areaobj
                            oobj.id = pole.Id.IntegerValue
                            oobj.upHeight = CInt(PoleMaxz)
                            oobj.downHeight = CInt(PoleMinz)
                            ' Priority marks the kind of element so the final loop knows which
                            ' total to add to: 1 is a pole, 2 a girder, 3 a wall.
                            oobj.priority = 1
                            objParam.Add(oobj)
                            objs.Add(oobj)
                        End If
                    End If
                Next
            End If
            '其他梁，暂只处理平行梁
            Dim otherGriders As New Microsoft.VisualBasic.Collection
            '平行梁遮挡本梁的构件
            If colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
                ' colGirder is a class field rather than a parameter, so it must be filled before
                ' this method runs; the current girder is skipped by id comparison.
                For Each otherGrider As Element In colGirder
                    If otherGrider.Id.IntegerValue <> girderElem.Id.IntegerValue Then
                        Dim GriderMaxz As Integer = 0
                        Dim GriderMinz As Integer = 0
                        Dim otherMidLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, otherGrider)
                        If otherMidLine IsNot Nothing Then
                            ' When GetGirderXS returns 1 (within 0.0001), the girder's top and
                            ' bottom come straight from its absolute level heights; otherwise they
                            ' are rebuilt from its bounding box.
                            If Math.Abs(GriderClass.GetGirderXS(otherMidLine, otherGrider) - 1.0#) < 0.0001 Then    '悬空梁的立面绝对高程等于标高，其顶面高程就是绝对高程
                                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, otherGrider, GriderMinz, GriderMaxz)
                            Else
                                ' The bounding box is taken in the girder's owner view, and its Z
                                ' values are in feet, so they are multiplied by 304.8 to get
                                ' millimetres.
                                Dim b As BoundingBoxXYZ = otherGrider.get_BoundingBox(CType(m_doc.GetElement(otherGrider.OwnerViewId), View))
                                Dim MaxGZ As Double = b.Max.Z * 304.8
                                Dim MinGZ As Double = b.Min.Z * 304.8
                                Dim AritdimaticAbsGZ As Double = (MaxGZ + MinGZ) / 2
                                Dim otherg As Integer = 0
                                MemoryProperDataClass.GetGriderHeight(m_doc, otherGrider, otherg, 0, m_app)
                                ' The band is centred on the box midpoint and spans the girder
                                ' height; e.g. Max.Z 1.0 ft and Min.Z 0.5 ft give a midpoint of
                                ' 228.6, and a height of 300 gives 379 and 79.
                                GriderMaxz = CInt(AritdimaticAbsGZ + otherg / 2)
                                GriderMinz = CInt(AritdimaticAbsGZ - otherg / 2)
                                ' Shifting by MaxZ minus the computed top puts the girder's top at
                                ' the region top while keeping its height; with MaxZ 3000 the
                                ' example becomes 3000 and 2700.
                                Dim D_Value As Double = MaxZ - GriderMaxz
                                GriderMaxz = CInt(GriderMaxz + D_Value)
                                GriderMinz = CInt(GriderMinz + D_Value)
                            End If
                            ' Only girders whose band overlaps the region are kept; they are not
                            ' yet deducted and wait in otherGriders for the wall pass.
                            If IsCross(CInt(MaxZ), CInt(MinZ), GriderMaxz, GriderMinz, 0) Then
                                Dim girderMiddleLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, otherGrider)
                                If girderMiddleLine IsNot Nothing Then
                                    Dim girderply As Integer = 0
                                    Dim girderHeight As Double = 0
                                    ' Here the girder height goes to the fifth argument and is
                                    ' used as the girder's width when its midline is widened into
                                    ' an area.
                                    MemoryProperDataClass.GetGriderHeight(m_doc, otherGrider, 0,
                                                                          girderHeight, m_app)
                                    girderply = CInt(girderHeight)
                                    ' GetAreaObj gets half the width, which suggests an offset to
                                    ' each side of the midline.
                                    Dim girderAreaobj As GraphicsBlock = GetAreaObj(girderMiddleLine, CInt(girderply / 2))
                                    If girderAreaobj IsNot Nothing Then
                                        Dim oobj As New CptLib.OverObjClass
                                        oobj.obj = girderAreaobj
                                        oobj.id = otherGrider.Id.IntegerValue
                                        oobj.upHeight = GriderMaxz
                                        oobj.downHeight = GriderMinz
                                        ' This record joins objs only when a parallel wall below
                                        ' claims it in the wall loop.
                                        oobj.priority = 2

                                        Dim ggGirder As New GirderLineAndArea
                                        ggGirder.AreaObj = girderAreaobj
                                        ggGirder.lineObj = otherMidLine
                                        ggGirder.ply = girderply
                                        ggGirder.OverObjClass = oobj
                                        ' Midline, area, width and the prepared record are kept
                                        ' together so the wall pass can test parallelism and reuse
                                        ' the same record.
                                        otherGriders.Add(ggGirder)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            '砖墙绝对标高
            If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count > 0 Then
                For Each Walle As Element In colCrossTWall
                    Dim WallMaxz As Double
                    Dim WallMinz As Double
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, Walle, WallMaxz, WallMinz)
                    ' Walls with no shared height with the region are ignored before any geometry
                    ' is read.
                    If (IsCross(CInt(MaxZ), CInt(MinZ), CInt(WallMaxz), CInt(WallMinz), 0)) Then
                        Dim wallMid As GraphicsBlock = Nothing
                        wallMid = GetWallMidlineObj(Walle)
                        If wallMid IsNot Nothing Then
                            ' Wall thickness comes from the wall type, rounded to an integer by
                            ' CInt.
                            Dim wallply As Integer = CInt(MemoryProperDataClass.GetWallPlyByType(m_doc, Walle))
                            ' Only a wall that IsAnGirder matches to this girder's midline is
                            ' deducted.
                            If IsAnGirder(wallMid, wallply, GriderMidLine, CInt(gMaxZ)) Then
                                '还需要过滤这个墙体的地方是否已经有梁扣过，梁存在相同高程
                                If otherGriders.Count <> 0 Then
                                    ' For each parallel other girder that the wall does not match,
                                    ' that girder's record is added; the same record is added
                                    ' again for every wall that qualifies.
                                    For Each otherGirder As GirderLineAndArea In otherGriders
                                        If LayerObjectClass.IsParallelObj(otherGirder.lineObj, wallMid) Then
                                            If Not IsAnGirder(wallMid, wallply, otherGirder.lineObj, CInt(otherGirder.ply)) Then
                                                objParam.Add(otherGirder.OverObjClass)
                                                objs.Add(otherGirder.OverObjClass)
                                            End If
                                        End If
                                    Next
                                End If
                                ' The wall's full plan area, not its midline, is what gets
                                ' multiplied by height later.
                                Dim wallAreaObj As GraphicsBlock = GetWallGraphy(Walle)
                                Dim osObj As New CptLib.OverObjClass
                                osObj.obj = wallAreaObj
                                osObj.id = Walle.Id.IntegerValue
                                osObj.upHeight = CInt(WallMaxz)
                                osObj.downHeight = CInt(WallMinz)
                                osObj.priority = 3
                                objParam.Add(osObj)
                                objs.Add(osObj)
                            End If
                        End If
                    End If
                Next
            End If
            '处理上下叠加
            Dim objOrders As List(Of List(Of OverObjClass)) = OrderAreaGraphysByElevation(objs)

            '梁区域
            Dim girderAreaOverObj As New CptLib.OverObjClass
            ' The girder region record carries the band heights and curEle's id, and serves as the
            ' reference for filtering each stack.
            girderAreaOverObj.obj = girderAreaGraphy
            girderAreaOverObj.upHeight = CInt(MaxZ)
            girderAreaOverObj.downHeight = CInt(MinZ)
            girderAreaOverObj.id = curEle.Id.IntegerValue
            If objOrders IsNot Nothing AndAlso objOrders.Count > 0 Then
                For Each onetower As List(Of CptLib.OverObjClass) In objOrders
                    Dim newe As List(Of CptLib.OverObjClass) = Nothing
                    '获得梁下面可以扣的构件
                    GetOverObjWithoutRepeat(girderAreaOverObj, onetower, newe)
                    ' GetOverObjWithoutRepeat may leave newe as Nothing or empty, in which case
                    ' the stack adds nothing.
                    If (newe IsNot Nothing AndAlso newe.Count > 0) Then
                        For Each areaobj As CptLib.OverObjClass In newe
                            ' Records with id 0 are not deducted.
                            If Not IsDBNull(areaobj.id) AndAlso areaobj.id <> 0 Then
                                Dim tempHeight As Integer = 0
                                ' tempHeight receives the overlap height, e.g. a band 2700 to 3000
                                ' and a pole 0 to 2850 overlap by 150, so the pole adds area times
                                ' 150.
                                If (IsCross(CInt(MaxZ), CInt(MinZ), areaobj.upHeight, areaobj.downHeight, tempHeight)) Then
                                    ' Priority 2 girder records add no volume here, but they are
                                    ' still recorded in col3DCheckId and poleobjs below.
                                    If areaobj.priority = 1 Then
                                        poleVol += (areaobj.obj).CalcArea() * tempHeight
                                    ElseIf areaobj.priority = 3 Then
                                        tWallVol += (areaobj.obj).CalcArea() * tempHeight
                                    End If
                                    ' Collection.Add throws on a duplicate key, so the id string
                                    ' is checked first; this lets several regions share one check
                                    ' collection.
                                    If (Not col3DCheckId.Contains(CStr(areaobj.id))) Then
                                        col3DCheckId.Add(areaobj.id, CStr(areaobj.id))
                                    End If
                                    ' poleobjs grows by one slot per deducted record: Nothing
                                    ' becomes length 1, length n becomes n plus 1, and the new
                                    ' last slot takes the area graphic.
                                    If poleobjs Is Nothing Then
                                        ReDim poleobjs(0)
                                    Else
                                        ReDim Preserve poleobjs(poleobjs.Length)
                                    End If
                                    poleobjs(poleobjs.Length - 1) = areaobj.obj
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub
End Class
